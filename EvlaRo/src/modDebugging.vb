#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region  'Option Statements

#Region " Imports Statements "

Imports GalvoTra

#End Region  'Imports Statements

#Region " modDebugging "

Public Module modDebugging

    ''' <summary>  This creates the title string Information about the error.  </summary>
    ''' <param name="strComponent">              Name of The Component where the Error occured</param>
    ''' <param name="strPROCEDURE">              Prodedure name where error occured.
    '''                                          that Called this function.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeTitle(ByVal strComponent As String, ByVal strPROCEDURE As String) As String

        Dim strTemp As String

        ' Example: "Orders" and "Save" give "Orders [Save]". The & operator treats Nothing as an
        ' empty string, so a missing name leaves an empty part.
        strTemp = strComponent & " [" & strPROCEDURE & "]"

        Return strTemp

    End Function  'MakeTitle

    ''' <summary>  This prints the debug message to the immediate window with Error Number
    '''            if Please.  </summary>
    ''' <param name="objCurrentMethod">          The class object method </param>
    ''' <param name="lngErrNo">                  [Optional] default = 0.  The Error Numberor Id.
    '''                                          Very often these values come from the ex.number </param>
    ''' <param name="strErrDescription">         A short Description Of whet happened.
    '''                                          This is siplit from Developers edit</param>
    ''' <remarks></remarks>
    Public Sub PrintDebugMessage(ByVal objCurrentMethod As System.Reflection.MethodBase,
                                 ByVal lngErrNo As Long, ByVal strErrDescription As String)

#If DEBUG Then
        ' This body is compiled only in DEBUG builds, so in release builds this sub does nothing.
        Dim strMen As New System.Text.StringBuilder
        Dim BaseClassName As String = ""
        Dim eBaseProcedureName As String = ""

        With strMen
            BaseClassName = objCurrentMethod.DeclaringType.Name
            ' Enum.Parse is case-sensitive and throws ArgumentException when the method name is
            ' not a BaseProcedureName member. A Nothing method also throws, so callers must pass a
            ' method named in that enum.
            eBaseProcedureName = CType(System.Enum.Parse(GetType(BaseProcedureName), objCurrentMethod.Name), BaseProcedureName).ToString

            .Append(MakeTitle(BaseClassName, eBaseProcedureName))

            .Append(vbCrLf)
            .Append(" ErrNo: " & lngErrNo)
            .Append(" ErrMsg: " & strErrDescription)

            ' The lone "." line separates each message from earlier output.
            System.Diagnostics.Debug.Print(".")
            System.Diagnostics.Debug.Print(":.PrintDebugMessage.>" & .ToString)

        End With
#End If

    End Sub 'PrintDebugMessage

End Module 'modDebugging

#End Region  'modDebugging
