Imports FTCollection

''' <summary>
''' Keyed collection of CFileTemplate objects. The key is always the template name passed through
''' GenerateKey, so every lookup by name must go through the same function. Changes are reported
''' through the events below.
''' </summary>
<ComClass()> _
Public Class CFileTemplates
    Inherits CGeneric_Collection

    ' Class Globals
    Dim mobjDirty As JalriRel.CDirty
    Dim mobjFTWin32 As FTWin32.CWin32Helper

    ' Events
    Public Event LoadCompleted()
    Public Event FileTemplateAdded(strFileTemplateName As String, strLogDescription As String)
    Public Event LogTemplateChanged(strOrigLogTemplateName As String, strNewLogTemplateName As String, strDescription As String)
    Public Event LogTemplateDeleted(strFileTemplateName As String)
    Public Event HighlightFileTemplateEvent(strFileTemplateName As String)

    ' Properties
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count()
        End Get
    End Property
    ''' <summary>
    ''' The caller supplies this flag object; it is not created here. Add, delete, RemoveAll and
    ''' Update set its Dirty to True.
    ''' </summary>
    Public Property Dirty() As CDirty
        Get
            Return mobjDirty
        End Get
        Set(ByVal Value As CDirty)
            mobjDirty = Value
        End Set
    End Property

    Default ReadOnly Property FileTemplate(intPositionIndex As Integer) As CFileTemplate
        Get
            If Me.ItemExists(intPositionIndex) Then
                Return CType(Me.ItemByIndex(intPositionIndex), CFileTemplate)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Pass the plain template name; it is converted with GenerateKey before lookup. An unknown
    ''' name returns Nothing rather than raising an error.
    ''' </summary>
    Default ReadOnly Property FileTemplate(strLogName As String) As CFileTemplate
        Get
            If Me.ItemExists(mobjFTWin32.GenerateKey(strLogName)) Then
                Return CType(Me.ItemByKey(mobjFTWin32.GenerateKey(strLogName)), CFileTemplate)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as the default FileTemplate(index) property, under a non-default name.
    ''' </summary>
    ReadOnly Property Item(intPositionIndex As Integer) As CFileTemplate
        Get
            If Me.ItemExists(intPositionIndex) Then
                Return CType(Me.ItemByIndex(intPositionIndex), CFileTemplate)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ReadOnly Property ItemByStrKey(strLogName As String) As CFileTemplate
        Get
            If Me.ItemExists(mobjFTWin32.GenerateKey(strLogName)) Then
                Return CType(Me.ItemByKey(mobjFTWin32.GenerateKey(strLogName)), CFileTemplate)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub New()
        Try
            mobjFTWin32 = New FTWin32.CWin32Helper
        Catch ex As Exception

        End Try
    End Sub

    ' Functions
    Public Function AddFileTemplateByObject(ByVal objFileTemplate As CFileTemplate) As Boolean
        ' Errors resume at the next statement (see PROC_ERR), so this function never throws to the
        ' caller.
        On Error GoTo PROC_ERR
        AddFileTemplateByObject = False

        'Early Exit If Template Exists
        With objFileTemplate
            ' Names are unique under GenerateKey. A duplicate returns False, raises no event and
            ' leaves Dirty unchanged.
            If Exists(.Name) = True Then Exit Function 'Already Exists - Exit Function
        End With
        'Add It
        Me.Add(objFileTemplate, mobjFTWin32.GenerateKey(objFileTemplate.Name)) '(7 APRIL 2008) Modified For Key = template name
        ' Raised after the item is in the collection, so handlers can already look it up by name.
        RaiseEvent FileTemplateAdded(objFileTemplate.Name, objFileTemplate.Description)
        With objFileTemplate
            AddFileTemplateByObject = True
            mobjDirty.Dirty = True
        End With

PROC_EXIT:
        On Error Resume Next
        Exit Function
PROC_ERR:
        Resume Next
    End Function

    Public Overrides Sub Clear()
        'Clear The Collectionn
        Try
            MyBase.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removal is by the generated key. The deleted event carries the name exactly as passed in,
    ''' not the stored template's name.
    ''' </summary>
    Public Function DeleteFileTemplate(ByVal strFileTemplateName As String) As Boolean
        'Purpose:	Remove the specified file template from the collection.
        On Error GoTo PROC_ERR

        DeleteFileTemplate = False

        'Remove The Log From The Collection
        MyBase.Remove(mobjFTWin32.GenerateKey(strFileTemplateName))
        DeleteFileTemplate = True
        mobjDirty.Dirty = True


        'Raise LogTemplateDeleted Event
        RaiseEvent LogTemplateDeleted(strFileTemplateName)
PROC_EXIT:
        Exit Function
PROC_ERR:
        Resume Next
    End Function

    ''' <summary>
    ''' Returns Nothing when the name is unknown. The copy is returned to the caller only and is not
    ''' added to this collection.
    ''' </summary>
    Public Function Duplicate(ByVal strLogName As String) As CFileTemplate
        'Purpose:	This function duplicates the specified file template object.
        On Error GoTo PROC_ERR

        Duplicate = Nothing
        'Exit ASAP If Template Not Found
        If Exists(strLogName) = False Then Exit Function

        'So Far So Good; Duplicate Template And Return New Copy
        Duplicate = Me.FileTemplate(strLogName).Clone()

PROC_EXIT:
        Exit Function
PROC_ERR:
        Resume Next
    End Function

    ''' <summary>
    ''' Two names that GenerateKey maps to the same key count as the same template.
    ''' </summary>
    Public Function Exists(ByVal strLogName As String) As Boolean
        'Purpose:	Determine if file template exists.
        On Error GoTo PROC_ERR

        Exists = MyBase.ItemExists(mobjFTWin32.GenerateKey(strLogName))

PROC_EXIT:
        Exit Function
PROC_ERR:
        Resume Next
    End Function

    ''' <summary>
    ''' Only raises the event. The name is not checked against the collection and nothing is
    ''' changed.
    ''' </summary>
    Public Sub HighlightFileTemplate(ByVal strFileTemplateName As String)
        'Purpose:	Raise Highlight File Template Event to tell Main app to highlight specified File Template.
        On Error GoTo PROC_ERR

        RaiseEvent HighlightFileTemplateEvent(strFileTemplateName)

PROC_EXIT:
        Exit Sub
PROC_ERR:
        Resume Next
    End Sub

    ''' <summary>
    ''' Same answer as Exists, but an error is caught and reported as False.
    ''' </summary>
    Public Function ItemExistsByKey(ByVal strLogName As String) As Boolean
        'Returns TRUE If The Item Exists In The Collection.
        'Return value
        Dim blnItemExists As Boolean
        'Initialize The Status As False
        blnItemExists = False
        'Attempt To Set Value
        Try
            blnItemExists = MyBase.ItemExists(mobjFTWin32.GenerateKey(strLogName))
            'Return Value
            Return blnItemExists
        Catch Excep As Exception
            'Error: Return The Not Exists Status.
            Return blnItemExists
        End Try
    End Function

    Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        'Returns TRUE If The Item Exists In The Collection.
        'Return value
        Dim blnItemExists As Boolean
        'Initialize The Status As False
        blnItemExists = False
        'Attempt To Set Value
        Try
            blnItemExists = MyBase.ItemExists(intPositionIndex)
            'Return Value
            Return blnItemExists
        Catch Excep As Exception
            'Error: Return The Not Exists Status.
            Return blnItemExists
        End Try
    End Function

    Public Sub RemoveAll(ByVal blnRaiseEvents As Boolean)
        'Purpose:	Remove all log templates from the collection.
        On Error GoTo PROC_ERR

        Dim strName As String
        Dim objFileTemplate As CFileTemplate

        ' Always takes position 1 and re-reads it on each pass, so positions stay valid while the
        ' list shrinks.
        While MyBase.Count() > 0
            objFileTemplate = Me.FileTemplate(1)
            ' The name is captured before removal so the event can still report it.
            strName = objFileTemplate.Name
            MyBase.RemoveAt(1)
            If (blnRaiseEvents = True) Then
                RaiseEvent LogTemplateDeleted(strName)
            End If
        End While

        ' Set even when the collection was already empty.
        mobjDirty.Dirty = True

        On Error Resume Next
        objFileTemplate = Nothing
PROC_EXIT:
        Exit Sub
PROC_ERR:
        Resume Next
    End Sub

    Public Function Update(ByVal strOldFileTemplateName As String, ByVal objFileTemplate As CFileTemplate) As Boolean
        'Purpose:	This function updates a file template by removing the old one and adding the new one
        '			If the user changed the name, this also does a re-sort.
        On Error GoTo PROC_ERR

        Update = False
        ' The delete must come before the add. AddFileTemplateByObject exits when the name already
        ' exists, so with an unchanged name the new object would otherwise never be stored.
        ' Handlers therefore see Deleted, then Added, then Changed.
        DeleteFileTemplate(strOldFileTemplateName)
        AddFileTemplateByObject(objFileTemplate)

        With objFileTemplate
            RaiseEvent LogTemplateChanged(strOldFileTemplateName, .Name, .Description)
        End With

        mobjDirty.Dirty = True
        Update = True
PROC_EXIT:
        Exit Function
PROC_ERR:
        Resume Next
    End Function

End Class
