' Describes one function that a formula may call: its name, category, group, return type and
' descriptive texts, plus an ordered list of parameter descriptions built with AddParameter.
' Parameters are numbered from 1, because the internal array starts with an unused slot 0 and each
' AddParameter call appends one slot.
Option Explicit On

Imports GalvoTra
Imports System.Runtime.InteropServices
<ComClass()>
Public Class CFunctionDef

    Public Property Category As genmFunctionCategory

    Public Property CommonFunction As Boolean

    Public Property Description As String

    Public Property Example As String

    Public Property FunctionName As String

    Public Property GroupName As genmFunctionGroups

    Public ReadOnly Property ParamCount() As Integer
        Get
            ' UBound equals the number of AddParameter calls, since slot 0 is a placeholder; two
            ' calls give 2.
            ParamCount = UBound(maryParameters)
        End Get
    End Property

    ''' <summary>
    ''' Index 0 returns the placeholder's empty fields, and an index above ParamCount raises an
    ''' error, because these getters have no handler.
    ''' </summary>
    Public ReadOnly Property ParamDescription(ByVal intParamIndex As Integer) As String
        Get
            ParamDescription = maryParameters(intParamIndex).ParamDescription
        End Get
    End Property

    Public ReadOnly Property ParamName(ByVal intParamIndex As Integer) As String
        Get
            ParamName = maryParameters(intParamIndex).ParamName
        End Get
    End Property

    Public ReadOnly Property ParamOptional(ByVal intParamIndex As Integer) As Boolean
        Get
            ParamOptional = maryParameters(intParamIndex).ParamOptional
        End Get
    End Property

    Public ReadOnly Property ParamType(ByVal intParamIndex As Integer) As genmParameterType
        Get
            ParamType = maryParameters(intParamIndex).ParamType
        End Get
    End Property

    Public Property ReturnType() As genmParameterType

    Private maryParameters() As structFunctionParameter

    Public Sub New()

        Try
            Category = 0
            Description = ""
            CommonFunction = False
            Example = ""
            FunctionName = ""
            GroupName = 0
            ReturnType = 0

            ' Allocates only the placeholder slot 0, so a new definition reports zero parameters.
            ReDim maryParameters(0)

        Catch ex As Exception
        End Try
    End Sub

    ' Add a parameter description
    Public Sub AddParameter(ByVal strParamName As String, ByVal strParamDescription As String,
                                                       ByVal venmParamType As genmParameterType,
                                                       Optional ByVal blnParamOptional As Boolean = False)

        On Error GoTo Error_Renamed

        ' Grows the array by one while keeping the existing entries; without Preserve, earlier
        ' parameters would be lost.
        ReDim Preserve maryParameters(UBound(maryParameters) + 1)

        ' With on an array element writes the fields into the stored structure itself rather than
        ' into a copy.
        With maryParameters(UBound(maryParameters))
            .ParamName = strParamName
            .ParamDescription = strParamDescription
            .ParamOptional = blnParamOptional
            .ParamType = venmParamType
        End With

        Exit Sub
Error_Renamed:
        Resume Next

    End Sub

    ''' <summary>
    ''' Holds the fields of one parameter description, stored by value in the array.
    ''' </summary>
    Private Structure structFunctionParameter

        Public ParamName As String
        Public ParamType As genmParameterType
        Public ParamOptional As Boolean
        Public ParamDescription As String

    End Structure
End Class
