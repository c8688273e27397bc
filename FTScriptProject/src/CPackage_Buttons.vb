' Keeps an ordered, keyed collection of package buttons on top of a generic collection base,
' adding lookup by GUID or by object and generation of keys. AddButton is how buttons enter: it
' picks an unused BUTTONn key and passes on the collection's Diagnostics first. Copy rebuilds this
' collection from another by copying each button into a new one and adding it through AddButton.
' Dirty reaches the buttons present when it is set, and the dirty-flag options on add and delete
' mark that shared tracker.
Option Explicit On
Option Strict On

Imports System.Reflection
Imports JalriRel
Imports EvlaRo
Imports GalvoTra

<ComClass()> _
Public Class CPackage_Buttons
    Inherits FTCollection.CGeneric_Collection

#Region "Private Member Variables"
    Private mobjDirty As CDirty
    Private mobjDiagnostics As CDiag
#End Region


#Region "Public Properties"
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get

        Set(ByVal value As CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Only buttons held at this moment receive the tracker; AddButton passes on Diagnostics but
    ''' not Dirty, so set this again after adding buttons that need it.
    ''' </summary>
    Public Property Dirty() As CDirty
        Get
            Dirty = mobjDirty
        End Get

        Set(ByVal value As CDirty)
            mobjDirty = Value
            Dim objPackageButton As CPackage_Button

            For Each objPackageButton In Me
                objPackageButton.Dirty = Value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, rather than raising an error, for any index that ItemExists rejects.
    ''' </summary>
    Default Public Shadows ReadOnly Property Item(intPositionIndex As Integer) As CPackage_Button
        Get
            If ItemExists(intPositionIndex) Then
                Item = DirectCast(MyBase.ItemByIndex(intPositionIndex), CPackage_Button)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Scans in enumeration order and returns the first button whose GUID equals strGUID, or
    ''' Nothing when none does. After an error the failure is traced and the property returns
    ''' whatever had been found up to that point.
    ''' </summary>
    Public ReadOnly Property ItemByGUID(strGUID As String) As CPackage_Button
        Get
            On Error GoTo Failed

            ItemByGUID = Nothing

            Dim objPackageButton As CPackage_Button
            Dim enumPackageButtons As IEnumerator = Me.GetEnumerator

            While enumPackageButtons.MoveNext
                objPackageButton = DirectCast(enumPackageButtons.Current, CPackage_Button)

                If objPackageButton.GUID = strGUID Then
                    ItemByGUID = objPackageButton
                    Exit While
                End If
            End While

            ' The enumerator is disposed only when its type supports it; Copy and GetItemIndex
            ' follow the same pattern.
            If TypeOf enumPackageButtons Is IDisposable Then
                TryCast(enumPackageButtons, IDisposable).Dispose()
            End If

            On Error Resume Next

            Exit Property

Failed:
            If Not mobjDiagnostics Is Nothing Then
                If mobjDiagnostics.IsTraceOn = True Then
                    mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                        "Error = '" & Err.ToString & "'", 0, 0, False, CType(0, genmTraceLineColor), True, False)
                End If
            End If

            Exit Property

        End Get
    End Property

    ''' <summary>
    ''' Gives the same value as Count.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer
        Get
            ItemCount = Count
        End Get
    End Property

    ''' <summary>
    ''' Unlike Item, there is no ItemExists check, so a bad index goes straight to ItemByIndex and
    ''' the cast.
    ''' </summary>
    Public ReadOnly Property PackageButton(intPositionIndex As Integer) As CPackage_Button
        Get
            PackageButton = DirectCast(MyBase.ItemByIndex(intPositionIndex), CPackage_Button)
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Nothing is set up here; mobjDiagnostics is always Nothing at this point, so the error branch
    ''' has nothing to log to.
    ''' </summary>
    Public Sub New()
        'Perform per-instance initialization here
        On Error GoTo Failed
        Exit Sub

Failed:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Error = '" & Err.ToString & "'", 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If
        End If

        Resume Next

    End Sub
#End Region

#Region "Public Member Functions"

    ''' <summary>
    ''' Delegates to ItemByGUID. A successful run also falls through into Failed, which only exits,
    ''' so an error leaves the result False.
    ''' </summary>
    Public Function ItemExistsByGuid(strGUID As String) As Boolean
        On Error GoTo Failed

        ItemExistsByGuid = False

        If Not ItemByGUID(strGUID) Is Nothing Then
            ItemExistsByGuid = True
        End If

Failed:
        Exit Function

    End Function

    ''' <summary>
    ''' The key is built from the count before the add. For example, with 2 buttons already stored,
    ''' the new one gets "BUTTON3", or, when a delete has left that key in use, the next number no
    ''' button holds. Passing True for blnUpdateDirtyFlag requires Dirty to have been set first.
    ''' </summary>
    Public Function AddButton(ByRef objPackageButton As CPackage_Button,
                              Optional blnUpdateDirtyFlag As Boolean = False) As String
        'Adds a package button to the collection and
        'return the key (ie: BUTTON#) to the caller
        On Error GoTo Failed

        Dim strKey As String

        Dim intNumber As Integer = Count + 1
        Do While ItemExists("BUTTON" & CStr(intNumber))
            intNumber += 1
        Loop
        strKey = "BUTTON" & CStr(intNumber)
        ' The button takes this collection's Diagnostics before it is stored, so its children
        ' trace to the same place.
        objPackageButton.Diagnostics = mobjDiagnostics
        MyBase.Add(objPackageButton, strKey)

        If blnUpdateDirtyFlag = True Then
            mobjDirty.Dirty = True
        End If

        AddButton = strKey

        Exit Function

Failed:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Error = '" & Err.ToString & "'", 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If
        End If

        ' A failed add ends here with no key, so the caller is not told a button was added.
        AddButton = String.Empty

    End Function

    ''' <summary>
    ''' Exceptions from the base Clear are swallowed, so a caller cannot tell whether the collection
    ''' was emptied.
    ''' </summary>
    Public Overrides Sub Clear()
        Try

            MyBase.Clear()

        Catch Excep As Exception
            'Don't do anything
        End Try
    End Sub

    ''' <summary>
    ''' Clears first, then appends a fresh copy of each source button in enumeration order, with
    ''' keys restarting at BUTTON1. Each copy gets a new GUID because CPackage_Button.Copy is called
    ''' without blnCopyGUID. Passing this same collection as the source empties it before the loop
    ''' starts, leaving it empty.
    ''' </summary>
    Public Sub Copy(ByRef objSourcePackageButtons As CPackage_Buttons)
        'Performs a "deep" copy from the source
        'k to the target
        On Error GoTo Failed

        Clear()

        Dim objSourcePackageButton As CPackage_Button
        Dim objTargetPackageButton As CPackage_Button
        Dim enumSourcePackageButtons As IEnumerator = objSourcePackageButtons.GetEnumerator

        While enumSourcePackageButtons.MoveNext
            objSourcePackageButton = DirectCast(enumSourcePackageButtons.Current, CPackage_Button)
            objTargetPackageButton = New CPackage_Button
            objTargetPackageButton.Copy(objSourcePackageButton)
            ' No dirty flag is requested, so copying does not mark the package as changed, and the
            ' new buttons do not receive Dirty.
            AddButton(objTargetPackageButton)
        End While

        If TypeOf enumSourcePackageButtons Is IDisposable Then
            TryCast(enumSourcePackageButtons, IDisposable).Dispose()
        End If

        On Error Resume Next

        objSourcePackageButton = Nothing
        objTargetPackageButton = Nothing

        Exit Sub

Failed:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Error = '" & Err.ToString & "'", 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Nothing here renumbers the remaining keys, which is why AddButton probes for a free one.
    ''' Passing True for blnUpdateDirtyFlag needs Dirty to have been set first.
    ''' </summary>
    Public Sub DeleteItemByIndex(ByVal intItemIndexToDelete As Integer,
                                 Optional blnUpdateDirtyFlag As Boolean = False)
        'try to remove the item from the collection
        On Error GoTo Failed

        MyBase.RemoveAt(intItemIndexToDelete)

        If blnUpdateDirtyFlag = True Then
            mobjDirty.Dirty = True
        End If

        Exit Sub

Failed:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Error = '" & Err.ToString & "'", 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If
        End If

        Resume Next

    End Sub

    ''' <summary>
    ''' Finds the button by object identity, not by GUID, and returns its 1-based position in
    ''' enumeration order, or 0 when it is absent; for example, the third button enumerated gives 3.
    ''' A separate button with equal values is not found.
    ''' </summary>
    Public Function GetItemIndex(ByRef objPkgBtn As CPackage_Button) As Integer

        On Error GoTo Failed
        GetItemIndex = 0

        Dim intIndex As Integer = 0
        Dim objCurPkgBtn As CPackage_Button
        Dim enumPackageButtons As IEnumerator = Me.GetEnumerator

        While enumPackageButtons.MoveNext

            objCurPkgBtn = DirectCast(enumPackageButtons.Current(), CPackage_Button)

            intIndex += 1

            If objCurPkgBtn Is objPkgBtn Then
                GetItemIndex = intIndex
                Exit While
            End If
        End While

        If TypeOf enumPackageButtons Is IDisposable Then
            TryCast(enumPackageButtons, IDisposable).Dispose()
        End If

        On Error Resume Next
        objCurPkgBtn = Nothing

        Exit Function

Failed:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod(),
                    "Error = '" & Err.ToString & "'", 0, 0, False, CType(0, genmTraceLineColor), True, False)
            End If
        End If

        Resume Next

    End Function
#End Region

End Class
