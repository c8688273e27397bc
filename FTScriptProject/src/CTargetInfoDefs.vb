' Builds a fixed catalogue of target information definitions and offers lookups between their
' names, keys and types. Each definition pairs a display name, a genmTargetInfoType value and a
' description. The constructor creates the Win32 helper and then fills the collection through
' SetupTargetInfoDefinitions, which calls AddTargetInfoDef once per entry. AddTargetInfoDef asks
' the helper to derive each item's collection key from its name, so the helper must exist before
' any entry is added. Each lookup except the key and position lookups walks the items in the order
' they were added and takes the first match. Errors in lookups and setup are swallowed rather than
' raised to callers.
#Region " Imports "

Imports FTCollection

#End Region

''' <summary>
''' ComClass exposes the public members of this class to COM clients as well as to .NET callers.
''' </summary>
<ComClass()>
Public Class CTargetInfoDefs
    Inherits CGeneric_Collection

#Region " Member Variables "

    ''' <summary>
    ''' Created in the constructor and used only to turn a definition name into its collection key;
    ''' it must be set before SetupTargetInfoDefinitions runs.
    ''' </summary>
    Private mobjFTWin32 As FTWin32.CWin32Helper

#End Region


#Region " Event Procedures "


#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Delegates to the base collection, so the value is the number of definitions that were
    ''' actually stored during construction.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property


    ''' <summary>
    ''' Treats the argument as a collection key, not as a display name. It is true only when an item
    ''' is stored under that key and that item has a non-empty Name.
    ''' </summary>
    Public ReadOnly Property Exists(ByVal strName As String) As Boolean
        Get
            ' AndAlso short-circuits, so ItemByKey and the cast run only after ItemExists has
            ' confirmed the key.
            If ItemExists(strName) = True _
            AndAlso CType(Me.ItemByKey(strName), CTargetInfoDef).Name <> "" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


    ''' <summary>
    ''' Linear search by type that returns the first definition whose TargetInfoType equals the
    ''' argument, or Nothing when no item matches or an error interrupts the walk.
    ''' </summary>
    Public ReadOnly Property Item(ByVal venmTargetInfoType As GalvoTra.genmTargetInfoType) As CTargetInfoDef
        Get

            On Error GoTo ErrorHandler

            Dim objTargetInfoDef As CTargetInfoDef = Nothing

            ' Items are enumerated in the order they were added, so if several shared a type the
            ' earliest one would win.
            For Each objTargetInfoDef In Me
                If objTargetInfoDef.TargetInfoType = venmTargetInfoType Then
                    ' Assigning to the property name sets the return value; if the loop ends
                    ' without a match it is never assigned and the getter returns Nothing.
                    Item = objTargetInfoDef
                    Exit For
                End If
            Next

' Reached both after a normal loop and after an error. The On Error Resume Next here only resets
' error handling before the getter returns whatever Item holds.
ErrorHandler:
            On Error Resume Next

        End Get
    End Property

    ''' <summary>
    ''' Positional lookup whose order follows the calls in SetupTargetInfoDefinitions; an index that
    ''' ItemExists rejects yields Nothing instead of an error.
    ''' </summary>
    Public ReadOnly Property TargetInfoDef(ByVal intPositionIndex As Integer) As CTargetInfoDef
        Get

            If ItemExists(intPositionIndex) Then
                Return CType(Me.ItemByIndex(intPositionIndex), CTargetInfoDef)
            Else
                Return Nothing
            End If

        End Get
    End Property

    ''' <summary>
    ''' Key lookup using the key GenerateKey produced from the display name, which
    ''' RetrieveKeyFromName or RetrieveKeyFromType can supply. An unknown key returns Nothing.
    ''' </summary>
    Public ReadOnly Property TargetInfoDef(ByVal strKey As String) As CTargetInfoDef
        Get

            If ItemExists(strKey) Then
                Return CType(Me.ItemByKey(strKey), CTargetInfoDef)
            Else
                Return Nothing
            End If

        End Get
    End Property

#End Region

#Region " Constructors, Destructors, and Clean-up "


    ''' <summary>
    ''' An exception from creating the helper or filling the catalogue is swallowed, so construction
    ''' does not fail from these steps but may leave fewer definitions than
    ''' SetupTargetInfoDefinitions lists.
    ''' </summary>
    Public Sub New()
        MyBase.New()


        Try

            mobjFTWin32 = New FTWin32.CWin32Helper

            ' Must follow the helper creation because every added entry needs the helper to
            ' generate its key.
            Call SetupTargetInfoDefinitions()


        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region " Interfaces "


#End Region

#Region " Class Methods "

    ''' <summary>
    ''' Empties the catalogue without refilling it, so afterwards the lookups find nothing until a
    ''' new instance is created.
    ''' </summary>
    Public Overrides Sub Clear()

        Try

            MyBase.Clear()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Compares strName with each item's Name using the = operator and returns the key of the first
    ''' match, or "" when none matches.
    ''' </summary>
    Public Function RetrieveKeyFromName(ByVal strName As String) As String

        On Error GoTo ErrorHandler

        RetrieveKeyFromName = ""

        Dim objTargetInfoDef As CTargetInfoDef = Nothing
        Dim strKey As String = ""

        For Each objTargetInfoDef In Me
            With objTargetInfoDef
                If .Name = strName Then
                    strKey = .Key
                    Exit For
                End If
            End With
        Next objTargetInfoDef

        ' Reached only when the loop finishes without error; an error jumps past this line and the
        ' function keeps the "" set at the start.
        RetrieveKeyFromName = strKey

ErrorHandler:
        On Error Resume Next

    End Function


    ''' <summary>
    ''' Same walk as RetrieveKeyFromName but matching on TargetInfoType; returns "" when no
    ''' definition has that type.
    ''' </summary>
    Public Function RetrieveKeyFromType(ByVal venmTargetInfoType As GalvoTra.genmTargetInfoType) As String

        On Error GoTo ErrorHandler

        RetrieveKeyFromType = ""

        Dim objTargetInfoDef As CTargetInfoDef = Nothing
        Dim strKey As String = ""

        For Each objTargetInfoDef In Me

            With objTargetInfoDef
                If .TargetInfoType = venmTargetInfoType Then
                    strKey = .Key
                    Exit For
                End If
            End With
        Next objTargetInfoDef

        RetrieveKeyFromType = strKey

ErrorHandler:
        On Error Resume Next

    End Function

    ''' <summary>
    ''' Maps a type to its display name, so ActiveSheetNumber gives "Active Sheet Number"; a type
    ''' with no entry gives "".
    ''' </summary>
    Public Function RetrieveNameFromType(ByVal venmTargetInfoType As GalvoTra.genmTargetInfoType) As String

        On Error GoTo ErrorHandler

        RetrieveNameFromType = ""

        Dim objTargetInfoDef As CTargetInfoDef = Nothing
        Dim strName As String = ""

        For Each objTargetInfoDef In Me

            With objTargetInfoDef
                If .TargetInfoType = venmTargetInfoType Then
                    strName = .Name
                    Exit For
                End If
            End With
        Next objTargetInfoDef

        RetrieveNameFromType = strName

ErrorHandler:
        On Error Resume Next

    End Function

    ''' <summary>
    ''' Compares strKey against each item's Key in turn and returns that item's type; an unknown key
    ''' or an error gives 0, the enum's default value.
    ''' </summary>
    Public Function RetrieveTypeFromKey(ByVal strKey As String) As GalvoTra.genmTargetInfoType

        On Error GoTo ErrorHandler

        ' Starts at 0 so that a missing key returns the default enum value.
        Dim eTargetInfoType As GalvoTra.genmTargetInfoType = 0
        Dim objTargetInfoDef As CTargetInfoDef = Nothing

        For Each objTargetInfoDef In Me

            With objTargetInfoDef
                If .Key = strKey Then
                    eTargetInfoType = .TargetInfoType
                    Exit For
                End If
            End With
        Next objTargetInfoDef

        RetrieveTypeFromKey = eTargetInfoType

ErrorHandler:
        On Error Resume Next

    End Function

    ''' <summary>
    ''' Unlike RetrieveTypeFromKey there is no explicit default: when no Name matches, the function
    ''' value is never assigned and stays the enum's default of 0.
    ''' </summary>
    Public Function RetrieveTypeFromName(ByVal strName As String) As GalvoTra.genmTargetInfoType

        On Error GoTo ErrorHandler

        Dim objTargetInfoDef As CTargetInfoDef = Nothing

        For Each objTargetInfoDef In Me

            With objTargetInfoDef
                If .Name = strName Then
                    ' For example, "Zoom (Excel)" matches the last entry added and returns
                    ' genmTargetInfoType.ZoomExcel.
                    RetrieveTypeFromName = .TargetInfoType
                    Exit For
                End If
            End With
        Next objTargetInfoDef

ErrorHandler:
        On Error Resume Next

    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Builds one definition and stores it under a key derived from its name, so the key, not the
    ''' name, identifies it in the base collection.
    ''' </summary>
    Private Sub AddTargetInfoDef(ByVal strName As String,
                                 ByVal venmTargetInfoType As GalvoTra.genmTargetInfoType,
                                 ByVal strDescription As String)

        On Error GoTo ErrorHandler

        Dim objTargetInfoDef As New CTargetInfoDef
        ' The helper turns the display name into the key, and the same string is written into the
        ' item so lookups by Key compare against the stored key.
        Dim strKey As String = mobjFTWin32.GenerateKey(strName)

        With objTargetInfoDef
            .Key = strKey
            .Name = strName
            .TargetInfoType = venmTargetInfoType
            .Description = strDescription
        End With

        ' The item's own Key is passed as the collection key, keeping the stored key and the
        ' item's Key property equal.
        Add(objTargetInfoDef, objTargetInfoDef.Key)

        ' On the normal path this releases the local reference and exits before the handler; the
        ' collection keeps its own reference to the added item.
        On Error Resume Next
        objTargetInfoDef = Nothing
        Exit Sub

' Resume Next continues at the statement after the one that failed, so a failed Add still reaches
' the cleanup and exit lines and the error is not reported.
ErrorHandler:
        Resume Next

    End Sub

    ''' <summary>
    ''' The order of the calls below fixes each item's position index and the enumeration order that
    ''' every lookup walks.
    ''' </summary>
    Private Sub SetupTargetInfoDefinitions()

        On Error GoTo ErrorHandler

        ' Each call supplies display name, type and description, and the name also becomes the
        ' source of the key.
        AddTargetInfoDef("Active Sheet Name",
                         GalvoTra.genmTargetInfoType.ActiveSheetName,
                         "The name of the currently active sheet in the workbook.")

        AddTargetInfoDef("Active Sheet Number",
                         GalvoTra.genmTargetInfoType.ActiveSheetNumber,
                         "The sheet number of the currently active sheet in the workbook.")

        AddTargetInfoDef("Address",
                         GalvoTra.genmTargetInfoType.Address,
                         "The address of the target cell, column, or row.")

        AddTargetInfoDef("Author",
                         GalvoTra.genmTargetInfoType.Author,
                         "The author listed in the workbook properties.")

        AddTargetInfoDef("Category",
                         GalvoTra.genmTargetInfoType.Category,
                         "The category listed in the workbook properties.")

        AddTargetInfoDef("Column Count",
                         GalvoTra.genmTargetInfoType.ColumnCount,
                         "The number of columns displayed in the emulator session.")

        AddTargetInfoDef("Column Count (Excel)",
                         GalvoTra.genmTargetInfoType.ColumnCountExcel,
                         "The number of columns in the target range of cells or columns.")

        AddTargetInfoDef("Column Count (Table)",
                         GalvoTra.genmTargetInfoType.ColumnCountTable,
                         "The number of columns in the target table.")

        AddTargetInfoDef("Column Letter",
                         GalvoTra.genmTargetInfoType.ColumnLetter,
                         "The column address of the target cell expressed as a letter.")

        AddTargetInfoDef("Column Number",
                         GalvoTra.genmTargetInfoType.ColumnNumber,
                         "The column address of the target cell or column expressed as a number.")

        AddTargetInfoDef("Connection Letter",
                         GalvoTra.genmTargetInfoType.ConnectionLetter,
                         "The Emulator Connection letter (A-Z) currently assigned to the emulator session.")

        AddTargetInfoDef("Comments",
                         GalvoTra.genmTargetInfoType.Comments,
                         "The comments listed in the workbook properties.")

        AddTargetInfoDef("Company",
                         GalvoTra.genmTargetInfoType.Company,
                         "The company listed in the workbook properties.")

        AddTargetInfoDef("Current Column",
                         GalvoTra.genmTargetInfoType.CurrentColumn,
                         "The current cursor column number.")

        AddTargetInfoDef("Current Column (Table)",
                         GalvoTra.genmTargetInfoType.CurrentColumnTable,
                         "The column address of the target highlight.")

        AddTargetInfoDef("Current Row",
                         GalvoTra.genmTargetInfoType.CurrentRow,
                         "The current cursor row number.")

        AddTargetInfoDef("Current Row (Table)",
                         GalvoTra.genmTargetInfoType.CurrentRowTable,
                         "The row address of the target highlight.")


        AddTargetInfoDef("First Column Letter",
                         GalvoTra.genmTargetInfoType.FirstColumnLetter,
                         "First column of the target range of cells or columns expressed as a letter.")

        AddTargetInfoDef("First Column Number",
                         GalvoTra.genmTargetInfoType.FirstColumnNumber,
                         "First column of the target range of cells or columns expressed as a number.")

        AddTargetInfoDef("First Row Number",
                         GalvoTra.genmTargetInfoType.FirstRowNumber,
                         "First row number of the target range of cells or rows.")

        AddTargetInfoDef("Hllapi Short Name",
                         GalvoTra.genmTargetInfoType.HllapiShortName,
                         "The Hllapi Short Name (A-Z) used to communicate with the emulator session.")

        AddTargetInfoDef("Highlight Exists",
                         GalvoTra.genmTargetInfoType.HighlightExists,
                         "A flag indicating if the target table has an active highlight.")

        AddTargetInfoDef("Hyperlink Base",
                         GalvoTra.genmTargetInfoType.HyperlinkBase,
                         "The hyperlink base listed in the workbook properties.")

        AddTargetInfoDef("Is Hidden",
                         GalvoTra.genmTargetInfoType.IsHidden,
                         "A flag indicating if the cell, column or row is hidden.")

        AddTargetInfoDef("Is Protected",
                         GalvoTra.genmTargetInfoType.IsProtected,
                         "A flag indicating if the target workbook or cell is protected.")

        AddTargetInfoDef("Keywords",
                         GalvoTra.genmTargetInfoType.Keywords,
                         "The keywords listed in the workbook properties.")

        AddTargetInfoDef("Last Column Letter",
                         GalvoTra.genmTargetInfoType.LastColumnLetter,
                         "Last column in the target range of cells or columns expressed as a letter.")

        AddTargetInfoDef("Last Column Number",
                         GalvoTra.genmTargetInfoType.LastColumnNumber,
                         "Last column in the target range of cells or columns expressed as a number.")

        AddTargetInfoDef("Last Row Number",
                         GalvoTra.genmTargetInfoType.LastRowNumber,
                         "Last row number in the target range of cells or rows.")

        AddTargetInfoDef("Manager",
                         GalvoTra.genmTargetInfoType.Manager,
                         "The manager listed in the workbook properties.")

        AddTargetInfoDef("Row Count",
                         GalvoTra.genmTargetInfoType.RowCount,
                         "The number of rows displayed in the emulator session.")

        AddTargetInfoDef("Row Count (Excel)",
                         GalvoTra.genmTargetInfoType.RowCountExcel,
                         "The number of rows in the target range of cells or rows.")

        AddTargetInfoDef("Row Count (Table)",
                         GalvoTra.genmTargetInfoType.RowCountTable,
                         "The number of rows in the target table.")

        AddTargetInfoDef("Row Number",
                         GalvoTra.genmTargetInfoType.RowNumber,
                         "The row number of the target cell.")

        AddTargetInfoDef("Sheet Count",
                         GalvoTra.genmTargetInfoType.SheetCount,
                         "The number of sheets in the workbook.")

        AddTargetInfoDef("Subject",
                         GalvoTra.genmTargetInfoType.Subject,
                         "The subject listed in the workbook properties.")

        AddTargetInfoDef("Title",
                         GalvoTra.genmTargetInfoType.Title,
                         "The title listed in the workbook properties.")

        AddTargetInfoDef("Workbook Name",
                         GalvoTra.genmTargetInfoType.WorkbookName,
                         "The name of the workbook.")

        AddTargetInfoDef("Zoom (Excel)",
                         GalvoTra.genmTargetInfoType.ZoomExcel,
                         "The current zoom percentage of the Excel workbook.")

        ' Stops the normal path from falling into the handler.
        Exit Sub

' If one addition raises, execution resumes with the next AddTargetInfoDef call, so the remaining
' entries are still added.
ErrorHandler:
        Resume Next

    End Sub

#End Region

End Class
