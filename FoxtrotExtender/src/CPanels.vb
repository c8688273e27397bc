' Keeps one panel form per target window and lays the panels out by a 1-based position number.
' CPanel ties a frmPanel to its target window handle, top-level parent handle, package button and
' creation time, and forwards position changes to the form. CPanels keys panels by the target
' window handle as text and hands out positions in the order panels are added. When a panel is
' removed it closes the gap, and on Clear it hides every form. CFTXButtonsEnumerator walks the
' collection by zero-based position for For Each.
Option Explicit On
Imports System.Collections.Specialized

Public Class CPanel
    Private mfrmPanel As frmPanel = Nothing
    Private mhwndPanelForm As IntPtr = Nothing
    Private mobjPkgBtn As FTScriptProject.CPackage_Button = Nothing
    Private mobjFormCreatedTime As DateTime
    Private mintTargetAppHandle As Integer
    Private mintTargetAppTopParentHandle As Integer
    Private mintPanelPosition As Integer
    Property PanelForm() As frmPanel
        Get
            PanelForm = mfrmPanel
        End Get
        Set(value As frmPanel)
            mfrmPanel = value
        End Set
    End Property
    Property FTXButtonFormHandle() As IntPtr
        Get
            FTXButtonFormHandle = mhwndPanelForm
        End Get
        Set(value As IntPtr)
            mhwndPanelForm = value
        End Set
    End Property
    Property FTX_Form_CreatedTime() As Date
        Get
            FTX_Form_CreatedTime = mobjFormCreatedTime
        End Get
        Set(value As Date)
            mobjFormCreatedTime = value
        End Set
    End Property
    Property FTX_PkgBtn() As FTScriptProject.CPackage_Button
        Get
            FTX_PkgBtn = mobjPkgBtn
        End Get
        Set(value As FTScriptProject.CPackage_Button)
            mobjPkgBtn = value
        End Set
    End Property
    Property FTX_TargetAppHandle() As Integer
        Get
            FTX_TargetAppHandle = mintTargetAppHandle
        End Get
        Set(value As Integer)
            mintTargetAppHandle = value
        End Set
    End Property
    Property FTX_TargetAppTopParentHandle() As Integer
        Get
            FTX_TargetAppTopParentHandle = mintTargetAppTopParentHandle
        End Get
        Set(value As Integer)
            mintTargetAppTopParentHandle = value
        End Set
    End Property
    Property PanelPosition() As Integer
        Get
            PanelPosition = mintPanelPosition
        End Get
        Set(value As Integer)
            mintPanelPosition = value
            ' The new position goes to the form at once. PanelForm must therefore be assigned
            ' before this setter runs, or it throws a NullReferenceException.
            mfrmPanel.PanelPosition = mintPanelPosition
        End Set
    End Property
    ''' <summary>
    ''' Delegates to the form; AdjustPanelPositions calls it after lowering PanelPosition.
    ''' </summary>
    Public Sub RepositionPanel()
        mfrmPanel.RepositionPanel()
    End Sub
End Class

Public Class CPanels
    Inherits System.Collections.Specialized.NameObjectCollectionBase
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' A key already present is ignored, so the first panel stored for a window handle stays. A new
    ''' panel gets position Count + 1; with two panels held, it becomes 3.
    ''' </summary>
    Overloads Sub Add(strKey_TargetWindowHandle As String, objFTXButton As CPanel)
        Try
            If Me.ItemExists(strKey_TargetWindowHandle) = True Then
                ' Already exists return without adding.
                Exit Sub
            End If
            ' If the panel has no form, this setter throws and the catch drops the panel without
            ' adding it.
            objFTXButton.PanelPosition = Count + 1
            MyBase.BaseAdd(strKey_TargetWindowHandle, objFTXButton)
        Catch ex As Exception
        End Try
    End Sub
    Overloads Sub Clear()
        Dim objFTXButton As CPanel = Nothing
        On Error GoTo localhandler
        ' Every form's main button is disabled before any form starts to hide.
        For Each objFTXButton In Me
            If Not objFTXButton.PanelForm Is Nothing Then
                objFTXButton.PanelForm.btnMain.Enabled = False
            End If
        Next
        Dim intIndex As Integer
        intIndex = Me.Count
        ' Walks from the last position down to 0 through the Integer indexer and hides each form
        ' with AnimatedHide(True) before the entries are dropped.
        For intIndex = Me.Count - 1 To 0 Step -1
            objFTXButton = Me(intIndex)
            objFTXButton.PanelForm.AnimatedHide(True)
        Next
        MyBase.BaseClear()
        On Error Resume Next
        If Not objFTXButton Is Nothing Then
            objFTXButton = Nothing
        End If
        Exit Sub
' Any error, such as a panel without a form, resumes at the next statement. The remaining panels
' are still handled and BaseClear still runs.
localhandler:
        On Error Resume Next
        Resume Next
    End Sub
    ''' <summary>
    ''' Linear scan that returns the first panel whose top-level parent handle matches. It returns
    ''' Nothing when none matches or an error stops the scan.
    ''' </summary>
    Function ItemByTargetAppTopParentHandle(intWindowHandle As Integer) As CPanel
        ItemByTargetAppTopParentHandle = Nothing
        Try
            For Each objPanel As CPanel In Me
                If objPanel.FTX_TargetAppTopParentHandle = intWindowHandle Then
                    ItemByTargetAppTopParentHandle = objPanel
                    Exit Function
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Out-of-range positions throw inside BaseGet and are caught, leaving the default False.
    ''' </summary>
    Overloads Function ItemExists(intIndex As Integer) As Boolean
        Try
            If Not MyBase.BaseGet(intIndex) Is Nothing Then
                ' Item exists
                ItemExists = True
            Else
                ItemExists = False
            End If
        Catch ex As Exception
        End Try
    End Function
    Overloads Function ItemExists(strKey_TargetWindowHandle As String) As Boolean
        Try
            If Not MyBase.BaseGet(strKey_TargetWindowHandle) Is Nothing Then
                ' Item exists
                ItemExists = True
            Else
                ItemExists = False
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' The removed panel's position is read before removal so the panels after it can close the
    ''' gap.
    ''' </summary>
    Overloads Sub Remove(strKey_TargetWindowHandle As String)
        Try
            If Me.ItemExists(strKey_TargetWindowHandle) = True Then
                Dim intPanelPosition As Integer = Me.Item(strKey_TargetWindowHandle).PanelPosition
                MyBase.BaseRemove(strKey_TargetWindowHandle)
                Call Me.AdjustPanelPositions(intPanelPosition)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works like the key overload, but intIndex is the zero-based place in the collection, which
    ''' is not the same as PanelPosition.
    ''' </summary>
    Overloads Sub Remove(intIndex As Integer)
        Try
            If Me.ItemExists(intIndex) = True Then
                Dim intPanelPosition As Integer = Me.Item(intIndex).PanelPosition
                MyBase.BaseRemoveAt(intIndex)
                Call Me.AdjustPanelPositions(intPanelPosition)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Default Public Property Item(strKey_TargetWindowHandle As String) As CPanel
        Get
            Item = MyBase.BaseGet(strKey_TargetWindowHandle)
        End Get
        Set(value As CPanel)
            MyBase.BaseSet(strKey_TargetWindowHandle, value)
        End Set
    End Property
    ''' <summary>
    ''' The Integer indexer is the zero-based position; Clear and the enumerator both go through it.
    ''' </summary>
    Default Public Property Item(intIndex As Integer) As CPanel
        Get
            Item = MyBase.BaseGet(intIndex)
        End Get
        Set(value As CPanel)
            MyBase.BaseSet(intIndex, value)
        End Set
    End Property
    Overrides Function GetEnumerator() As System.Collections.IEnumerator
        GetEnumerator = New CFTXButtonsEnumerator(Me)
    End Function
    ''' <summary>
    ''' Every panel numbered above intStartingPanel moves down one and is repositioned. For panels
    ''' at 1, 2 and 3 with 2 removed, the one at 3 becomes 2 and moves, and the one at 1 stays.
    ''' There is no handler here, so a panel without a form raises into Remove, whose catch stops
    ''' the adjusting.
    ''' </summary>
    Sub AdjustPanelPositions(intStartingPanel As Integer)
        Dim objPanel As CPanel = Nothing
        For Each objPanel In Me
            If objPanel.PanelPosition > intStartingPanel Then
                objPanel.PanelPosition -= 1
                objPanel.RepositionPanel()
            End If
        Next
        If Not objPanel Is Nothing Then
            objPanel = Nothing
        End If
    End Sub
End Class

Public Class CFTXButtonsEnumerator
    Implements System.Collections.IEnumerator
    Private mint_EnumeratorIndex As Integer = -1
    Private mobjFoxtrotXButtons As CPanels
    Sub New(ByRef objFTXButtons As CPanels)
        Try
            mobjFoxtrotXButtons = objFTXButtons
            Me.Reset()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Count is re-read on each call; an exception leaves the default False.
    ''' </summary>
    Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
        Try
            If mobjFoxtrotXButtons.Count = 0 Then
                MoveNext = False
            Else
                If mint_EnumeratorIndex < mobjFoxtrotXButtons.Count - 1 Then
                    mint_EnumeratorIndex += 1
                    MoveNext = True
                Else
                    MoveNext = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
        Get
            ' Current is the panel at the zero-based position, read through the Integer indexer.
            Current = mobjFoxtrotXButtons(mint_EnumeratorIndex)
        End Get
    End Property
    Sub Reset() Implements System.Collections.IEnumerator.Reset
        mint_EnumeratorIndex = -1
    End Sub

End Class
