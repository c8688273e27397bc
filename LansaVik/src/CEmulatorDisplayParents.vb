' Provides a COM-visible, typed view over the generic collection base, casting stored items to
' CEmulatorDisplayParent when they are looked up by position or by string key. Each lookup first
' asks the base ItemExists and returns Nothing when the index or key is absent, so callers must
' test the result for Nothing. The diagnostics object is only stored and returned by this class.
Option Strict On
Option Explicit On

Imports FTCollection.CGeneric_Collection
Imports EvlaRo.CDiag
Imports GalvoTra

<Microsoft.VisualBasic.ComClass()> _
Public Class CEmulatorDisplayParents : Inherits FTCollection.CGeneric_Collection

#Region " Local Variables "

    Private mobjDiagnostics As EvlaRo.CDiag

#End Region

#Region " Public API Methods and Properties "

#Region " Public Properties "

    Public Overrides ReadOnly Property Count() As Integer    ' DISPID = 1 (0x1)
        ''' -----------------------------------------------------------------------
        ''' <summary>
        ''' How many members are in the current collection? 
        ''' </summary>
        ''' -----------------------------------------------------------------------
        Get
            Return MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As EvlaRo.CDiag  ' DISPID = 2 (0x2)

        Get
            Return mobjDiagnostics
        End Get
        Set(Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property


    ''' <summary>
    ''' Integer-position overload; the string-key overload below follows the same check-then-fetch
    ''' pattern through ItemByKey. If a stored item is not a CEmulatorDisplayParent, CType raises
    ''' InvalidCastException instead of returning Nothing.
    ''' </summary>
    Public ReadOnly Property EmulatorDisplayParent(ByVal intPositionIndex As Integer) As LansaVik.CEmulatorDisplayParent   ' DISPID = 3 (0x3)
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), LansaVik.CEmulatorDisplayParent)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property EmulatorDisplayParent(ByVal strKey As String) As LansaVik.CEmulatorDisplayParent   ' DISPID = 4 (0x4)

        Get
            If MyBase.ItemExists(strKey) Then
                Return CType(MyBase.ItemByKey(strKey), LansaVik.CEmulatorDisplayParent)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Default member, so collection(i) gives the same result as EmulatorDisplayParent(i),
    ''' including Nothing for a missing position.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As LansaVik.CEmulatorDisplayParent   ' DISPID = 0 (0x0)
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), LansaVik.CEmulatorDisplayParent)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Separate names for the key and position checks let COM callers, which cannot pick overloads
    ''' by type, reach both forms of the base ItemExists.
    ''' </summary>
    Public ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean  ' DISPID = 6 (0x6)
        Get
            Return MyBase.ItemExists(strKey)
        End Get
    End Property

    Public ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean  ' DISPID = 7 (0x7)
        Get
            Return MyBase.ItemExists(intPositionIndex)
        End Get
    End Property

#End Region

#Region " Public Sub Methods "

    Sub New()

        MyBase.new()

    End Sub

    ''' <summary>
    ''' Any exception from the base Clear is caught and discarded, so the caller gets no signal when
    ''' clearing fails.
    ''' </summary>
    Public Overrides Sub Clear()  ' DISPID = 8 (0x8)

        Try

            ' call the member function
            Call MyBase.Clear()

        Catch ex As Exception

        End Try

    End Sub

#End Region

#End Region

End Class
