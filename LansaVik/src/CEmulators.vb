' Holds CEmulator objects in a COM-visible keyed collection and remembers the window handle of the
' most recently targeted emulator, so that emulator can be found again by the decimal text of that
' handle. AddEmulator hands the collection's diagnostics object to each emulator before storing
' it, so Diagnostics should be set before emulators are added. Removing one emulator or clearing
' all of them frees the affected HLLAPI connections first and only then drops the items from the
' base collection. Trace lines are written only when a diagnostics object is set and tracing is
' on, and errors are logged or swallowed instead of being passed to the caller.
Option Strict On
Option Explicit On

Imports GalvoTra

Imports EvlaRo.CDiag

Imports FTCollection.CGeneric_Collection

<Microsoft.VisualBasic.ComClass()> _
Public Class CEmulators : Inherits FTCollection.CGeneric_Collection

#Region " Local Variables "

    Private mobjDiagnostics As EvlaRo.CDiag

    ''' <summary>
    ''' Starts as IntPtr.Zero and changes only through MostRecentlyTargetedEmulatorHandle; its
    ''' decimal text is the key that MostRecentlyTargetedEmulator looks up.
    ''' </summary>
    Private mhWndMostRecentlyTargetedEmulator As IntPtr

#End Region

#Region " Public API Methods and Properties "

#Region " Public Properties "

    Public Property Diagnostics() As EvlaRo.CDiag    ' DISPID = 1 (0x1)
        ''' <remarks>
        ''' The evlaRo object reference.
        ''' </remarks>
        Get
            Return mobjDiagnostics
        End Get
        Set(Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Count() As Integer    ' DISPID = 2 (0x2)
        ''' -----------------------------------------------------------------------
        ''' <summary>
        ''' How many members are in the current collection? 
        ''' </summary>
        ''' -----------------------------------------------------------------------
        Get
            Return MyBase.Count
        End Get
    End Property

    Public ReadOnly Property Emulator(ByVal intPositionIndex As Integer) As CEmulator    ' DISPID = 3 (0x3)
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), LansaVik.CEmulator)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property Emulator(ByVal strKey As String) As CEmulator ' DISPID = 4 (0x4)
        Get
            If MyBase.ItemExists(strKey) Then
                Return CType(MyBase.ItemByKey(strKey), LansaVik.CEmulator)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CEmulator    ' DISPID = 0 (0x0)
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), LansaVik.CEmulator)
            Else
                Return Nothing
            End If
        End Get
    End Property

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

    Public ReadOnly Property MostRecentlyTargetedEmulator() As LansaVik.CEmulator   ' DISPID = 8 (0x8)
        Get
            ' The handle becomes an Int32 and then decimal text, e.g. handle &H1A2B gives key
            ' "6699", so the emulator must have been added under that exact key; a missing key
            ' returns Nothing. ToInt32 raises OverflowException for a 64-bit handle outside the
            ' Int32 range.
            Return Emulator(mhWndMostRecentlyTargetedEmulator.ToInt32.ToString())
        End Get
    End Property

    Public Property MostRecentlyTargetedEmulatorHandle() As IntPtr    ' DISPID = 9 (0x9)
        Get
            Return Me.mhWndMostRecentlyTargetedEmulator
        End Get
        Set(Value As IntPtr)
            Me.mhWndMostRecentlyTargetedEmulator = Value
        End Set
    End Property

#End Region


#Region " Public Sub Methods "

    Public Sub New()
        MyBase.new()

        Try

            ' Init the Properties

            mhWndMostRecentlyTargetedEmulator = IntPtr.Zero

        Catch ex As Exception

        End Try

    End Sub


    Public Function AddEmulator(ByVal objEmulator As LansaVik.CEmulator, ByVal strKey As String) As Boolean    ' DISPID = 10 (0xa)
        ' Defaults to False and stays False if anything below throws, because the exception is
        ' swallowed.
        Dim flgRetVal As Boolean = Nothing
        Try

            If (Diagnostics IsNot Nothing) Then
                If (Diagnostics.IsTraceOn = True) Then
                    Diagnostics.AddTraceDivider("*+")
                    Diagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Add NEW CEmulator with strKey (" & Hex(strKey) & ") to the Collection!")
                    Diagnostics.AddTraceDivider("*+")
                End If
            End If

            ' The emulator traces through the same diagnostics object as the collection; a Nothing
            ' Diagnostics is passed on as Nothing. A Nothing objEmulator throws here and the
            ' method returns False.
            objEmulator.Diagnostics = mobjDiagnostics

            ' Whatever the base Add reports, for example on a duplicate key, becomes this method's
            ' result.
            flgRetVal = MyBase.Add(objEmulator, strKey)

        Catch ex As Exception

        End Try

        Return flgRetVal

    End Function

    Public Overrides Sub Clear()  ' DISPID = 11 (0xb)

        Try

            If Diagnostics IsNot Nothing Then
                If Diagnostics.IsTraceOn = True Then Diagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod)
            End If

            ' call the member function
            FreeAllHllapiConnections()
            ' Runs after FreeAllHllapiConnections because that method walks the items of this
            ' collection; clearing first would leave it no emulators whose connections it could
            ' free.
            MyBase.Clear()

        Catch ex As Exception

        Finally

            ' Placed in Finally so the exit trace is written even when freeing or clearing throws.
            If Diagnostics IsNot Nothing Then
                If Diagnostics.IsTraceOn = True Then Diagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod)
            End If

        End Try

    End Sub

    Public Sub FreeAllHllapiConnections()     ' DISPID = 12 (0xc)
        ' Any error jumps to L0, is traced, and Resume Next continues after the failing statement,
        ' so one emulator's failing FreeConnection moves on to the next emulator instead of ending
        ' the loop.
        On Error GoTo L0

        Dim _vbErrorCodeHnd As Integer
        Dim _vbErrorDescriptionHnd As String


        'definition in function to count up the for-next-cycle for every step/allways choose new connection 

        For Each objEmulator As LansaVik.CEmulator In Me

            If (Diagnostics IsNot Nothing) Then
                If (Diagnostics.IsTraceOn = True) Then
                    Diagnostics.AddTraceDivider("*=")
                    Diagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Call CHllapiConnection.FreeConnection() for -> CEmulator with strKey (" & Hex(objEmulator.WindowHandle.ToInt32) & ")")
                    Diagnostics.AddTraceDivider("*-")
                End If
            End If

            objEmulator.HllapiConnection.FreeConnection()

        Next

        On Error Resume Next

        ' Exit Sub keeps the normal path from falling into the L0 handler below.
        Exit Sub

L0:
        _vbErrorCodeHnd = Err.Number
        _vbErrorDescriptionHnd = Err.Description

        If (Diagnostics IsNot Nothing) Then
            If (Diagnostics.IsTraceOn = True) Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, _vbErrorCodeHnd, _vbErrorDescriptionHnd)
            End If
        End If

        Resume Next

    End Sub

    Public Overrides Function Remove(ByVal strKey As String) As Boolean  ' DISPID = 13 (0xd)
        On Error GoTo L0

        Dim _vbErrorCodeHnd As Integer
        Dim _vbErrorDescriptionHnd As String
        ' The result stays False unless the key existed and is gone after the removal.
        Remove = False

        'first Free HllapiConnection and then remove current CEmulator from the Collection

        If ItemExists(strKey) Then

            If (Diagnostics IsNot Nothing) Then
                If (Diagnostics.IsTraceOn = True) Then
                    Diagnostics.AddTraceDivider("*-")
                    Diagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "CEmulator with strKey (" & Hex(strKey) & ") EXISTS -> Remove it from the Collection!")
                    Diagnostics.AddTraceDivider("*-")
                End If
            End If

            ' The emulator is fetched by key and its connection freed while it is still in the
            ' collection; removing it first would lose the reference that the free needs.
            With Me.Emulator(strKey)

                If (Diagnostics IsNot Nothing) Then
                    If (Diagnostics.IsTraceOn = True) Then Diagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod, "Before calling -> mobjHllapiConnection.FreeConnection()", 0, 0, False, genmTraceLineColor.Steel_Blue)
                End If

                .HllapiConnection.FreeConnection()

            End With

            MyBase.Remove(strKey)

            ' Success is judged by checking again that the key no longer exists, not by the return
            ' value of the base Remove.
            If ItemExists(strKey) = False Then Remove = True

        End If

        On Error Resume Next

        Exit Function
' Resume Next continues after the failing statement, so a FreeConnection that throws is traced and
' the emulator is still removed and checked.
L0:
        _vbErrorCodeHnd = Err.Number
        _vbErrorDescriptionHnd = Err.Description

        If (Diagnostics IsNot Nothing) Then
            If (Diagnostics.IsTraceOn = True) Then
                Diagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod, _vbErrorCodeHnd, _vbErrorDescriptionHnd)
            End If
        End If

        Resume Next

    End Function

#End Region

#End Region

End Class
