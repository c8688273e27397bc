' Models one node of a nested formula tree. Each CFormula holds a CFunction whose parameters may
' themselves be CFormula objects, and a Parent link lets Depth and Root walk upward while Height
' walks downward through those parameters. An active parameter index and a nest level track which
' slot of the function is being edited. The parameter properties read the CFunction set by
' InsertFunction, Copy or the Item setter, and they fail while it is Nothing. Most procedures use
' On Error GoTo with Resume Next, so a failing statement is skipped and execution continues.
Option Explicit On

Imports GalvoTra.genmFunctionCategory
<ComClass()>
Public Class CFormula

    Public Event LevelChanged(ByVal intLevel As Integer)

    Private mobjFunction As CFunction
    Private mobjParentFormula As CFormula

    Private mstrSnapShot As String
    Private mstrFormula As String

    Private mintActiveParameter As Integer
    Private mintActiveNestLevel As Integer

    Public Property ActiveNestLevel() As Integer
        Get
            ActiveNestLevel = mintActiveNestLevel
        End Get
        Set(Value As Integer)

            ' LevelChanged fires only when the level actually changes, so assigning the current
            ' value raises no event.
            If mintActiveNestLevel <> Value Then
                mintActiveNestLevel = Value
                RaiseEvent LevelChanged(mintActiveNestLevel)
            End If

        End Set
    End Property

    Public Property ActiveParameter() As Integer
        Get
            ActiveParameter = mintActiveParameter
        End Get
        Set(Value As Integer)
            mintActiveParameter = Value
        End Set
    End Property

    Public ReadOnly Property ActiveParameterFunction() As Boolean
        Get
            ActiveParameterFunction = mobjFunction.IsFunction(mintActiveParameter)
        End Get
    End Property

    Public ReadOnly Property ActiveParameterValue() As Object
        Get
            ActiveParameterValue = mobjFunction.GetParam(mintActiveParameter)
        End Get
    End Property

    ''' <summary>
    ''' Counts nodes from here up to the root: a root gives 1, its child 2 and a grandchild 3.
    ''' </summary>
    Public ReadOnly Property Depth() As Integer
        Get

            If mobjParentFormula Is Nothing Then
                Depth = 1
            Else
                Depth = mobjParentFormula.Depth + 1
            End If

        End Get
    End Property

    Public Property Formula() As String
        Get
            Formula = mstrFormula
        End Get
        Set(Value As String)
            mstrFormula = Value
        End Set
    End Property


    Public Property Item() As CFunction
        Get
            Item = mobjFunction
        End Get
        Set(Value As CFunction)
            mobjFunction = Value
        End Set
    End Property

    Public Property Parent() As CFormula
        Get
            Parent = mobjParentFormula
        End Get
        Set(Value As CFormula)
            mobjParentFormula = Value
        End Set
    End Property

    ''' <summary>
    ''' Follows Parent links recursively until it reaches a node with no parent.
    ''' </summary>
    Public ReadOnly Property Root() As CFormula
        Get

            If mobjParentFormula Is Nothing Then
                Root = Me
            Else
                Root = mobjParentFormula.Root()
            End If

        End Get
    End Property

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' The parent link is not copied, so the copy keeps its own Depth and Root.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CFormula)

        On Error GoTo Error_Renamed

        If objSource Is Nothing Then Exit Sub

        mstrSnapShot = objSource.GetFormulaSnapShot()

        Formula = objSource.Formula
        ActiveParameter = objSource.ActiveParameter
        ' Goes through the property, so LevelChanged fires when the source level differs from this
        ' node's level.
        ActiveNestLevel = objSource.ActiveNestLevel

        ' The source function is copied into a new CFunction rather than shared, so later edits to
        ' either node stay separate.
        mobjFunction = New CFunction()
        mobjFunction.Copy(objSource.Item)

        Exit Sub
Error_Renamed:
        Resume Next

    End Sub

    Public Function GetFormulaSnapShot() As String

        On Error GoTo Error_Renamed

        GetFormulaSnapShot = mstrSnapShot
        Exit Function
Error_Renamed:
        Resume Next

    End Function

    Public Function GetStringValue() As String

        On Error GoTo Error_Renamed

        GetStringValue = ""

        ' Returns an empty string rather than raising an error when no function has been set.
        If mobjFunction Is Nothing = False Then GetStringValue = mobjFunction.GetStringValue()

        Exit Function
Error_Renamed:
        Resume Next

    End Function

    ''' <summary>
    ''' Returns one plus the largest Height among parameters whose runtime type is
    ''' JalriRel.CFormula; plain values add nothing. For example, a function whose only formula
    ''' parameter has no formula parameters of its own gives 1 + 1 = 2.
    ''' </summary>
    Public Function Height() As Integer

        On Error GoTo Error_Renamed

        Dim intReturnVal As Integer = 1
        Dim intDepth As Integer = 0
        Dim intTempDepth As Integer = 0
        Dim objFormula As CFormula
        Dim objObject As Object

        For intItem As Integer = 1 To mobjFunction.PropertiesCount

            objObject = mobjFunction.GetParam(intItem)

            ' Nested formulas are recognised by comparing the full type name as a string.
            If objObject.GetType.FullName = "JalriRel.CFormula" Then

                objFormula = objObject

                intTempDepth = objFormula.Height()
                If intTempDepth > intDepth Then intDepth = intTempDepth

                objFormula = Nothing

            End If

            objObject = Nothing

        Next

        Height = intReturnVal + intDepth
        On Error Resume Next
        objFormula = Nothing
        objObject = Nothing


        Exit Function
Error_Renamed:
        Resume Next

    End Function

    ''' <summary>
    ''' Creates the CFunction on first use and loads its definition by name. It then resets the nest
    ''' level to 1 through the field, so LevelChanged is raised even when the level was already 1, a
    ''' case in which the setter would stay silent.
    ''' </summary>
    Public Sub InsertFunction(ByVal strFunctionName As String)

        On Error GoTo Error_Renamed

        If mobjFunction Is Nothing Then mobjFunction = New CFunction()

        mobjFunction.InitializeFunction(strFunctionName)
        mintActiveNestLevel = 1

        RaiseEvent LevelChanged(mintActiveNestLevel)

        Exit Sub
Error_Renamed:
        Resume Next

    End Sub

    ''' <summary>
    ''' Stores the current rendered text, which GetFormulaSnapShot returns until the next save or
    ''' Copy.
    ''' </summary>
    Public Sub SaveFormulaSnapShot()

        On Error GoTo Error_Renamed

        mstrSnapShot = GetStringValue()

        Exit Sub
Error_Renamed:
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes into the slot chosen by ActiveParameter. The function flag is left at its default, so
    ''' the value is stored as a non-function, and CFunction.SetParam ignores indexes above its
    ''' parameter count.
    ''' </summary>
    Public Sub SetActiveParameterValue(ByRef varValue As Object)
        On Error GoTo Error_Renamed

        mobjFunction.SetParam(mintActiveParameter, varValue)

        Exit Sub
Error_Renamed:
        Resume Next

    End Sub
End Class
