Option Strict On
Option Explicit On
Imports FTCollection
Imports GalvoTra

''' <summary>
''' ComClass exposes the public members and the events declared below to COM clients. Changing a
''' public signature here changes what those clients bind to. COM creation also needs the public
''' parameterless constructor.
''' </summary>
<Microsoft.VisualBasic.ComClass()>
Public Class CSpecialItems

    Inherits CGeneric_Collection

    ''''''''''''''''
    ' CLASS MEMBERS

    ' PRIVATE CLASS OBJECT MEMBERS
    Private mcolKeys As CGeneric_Collection

    '''''''''''
    ' PROPERTIES

    ' COLLECTION PROPERTIES
    ' The following function must be defined in order to override the default
    ' property value for the count property...

    Public Overrides ReadOnly Property Count() As Integer
        ' Allows you to test CSpecialItems.Count
        Get
            ' Return Count of elements in special items collection
            Count = MyBase.Count
        End Get
    End Property

    ' INSERTION INDEXER
    Default Public ReadOnly Property SpecialItem(ByVal intPositionIndex As Integer) As CSpecialItem
        Get
            ' Return object item from integer index
            If MyBase.ItemExists(intPositionIndex) Then
                ' The cast assumes every stored element is a CSpecialItem. Any other object raises
                ' InvalidCastException to the caller, since this property has no handler.
                SpecialItem = CType(MyBase.ItemByIndex(intPositionIndex), CSpecialItem)
            Else
                ' A position that does not exist returns Nothing instead of raising, so callers
                ' must test the result.
                SpecialItem = Nothing
            End If
        End Get
    End Property

    ' INSERTION INDEXER
    Default Public ReadOnly Property SpecialItem(ByVal strKey As String) As CSpecialItem
        Get
            ' Return object item from string key
            If MyBase.ItemExists(strKey) Then
                ' Because of overload resolution, a String argument always picks this key
                ' overload, even one that holds digits. For example, "5" is looked up as a key,
                ' not as position 5.
                SpecialItem = CType(MyBase.ItemByKey(strKey), CSpecialItem)
            Else
                ' A key that does not exist returns Nothing instead of raising, so callers must
                ' test the result.
                SpecialItem = Nothing
            End If
        End Get
    End Property


    ' DEFAULT INDEXER FINAL POINT PROPERTY
    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CSpecialItem
        Get
            ' Return object item from integer index
            If MyBase.ItemExists(intPositionIndex) Then
                ' Does the same position lookup as the Integer default property. The two must be
                ' changed together to keep giving the same result.
                Item = CType(MyBase.ItemByIndex(intPositionIndex), CSpecialItem)
            Else
                ' A missing position gives Nothing, the same as the default indexer.
                Item = Nothing
            End If
        End Get
    End Property

    ' DEFAULT INDEXER FINAL POINT PROPERTY
    Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CSpecialItem
        Get
            ' Return object item from string key
            If MyBase.ItemExists(strKey) Then
                ' Does the same key lookup as the String default property. The two must be changed
                ' together to keep giving the same result.
                ItemByStrKey = CType(MyBase.ItemByKey(strKey), CSpecialItem)
            Else
                ' A missing key gives Nothing, the same as the default indexer.
                ItemByStrKey = Nothing
            End If
        End Get
    End Property

    '''''''''''''''''''''''
    ' CLASS CONSTRUCTORS

    Public Sub New()

        ' Errors are swallowed so construction always completes, possibly with an empty or partly
        ' built catalogue. The key map is created first because CreateSpecialItem writes into it
        ' for every entry that SetupSpecialItems adds.
        Try

            ' Create collection of keys
            mcolKeys = New CGeneric_Collection

            ' Setup special items collections
            Call SetupSpecialItems()

        Catch excError As Exception

            ' System error
            ' Hide any errors

        End Try

    End Sub

    '''''''''''''
    ' PUBLIC API

    Public Function GetItemCategoryFromKey(ByVal strItemKey As String) As genmSpecialItemsCategory
        ' Any error is resumed past. The return keeps its default of 0 unless the category line
        ' ran.
        On Error GoTo ERR_HANDLER
        Dim objItem As CSpecialItem

        ' Verify item key exists and return if so
        If ItemExistsByKey(strItemKey) Then
            ' The String overload of the default property is used here. The key was checked just
            ' above, so a Nothing result is not expected.
            objItem = SpecialItem(strItemKey)

            ' Return category for item key
            GetItemCategoryFromKey = objItem.Category
        Else
            ' Unknown keys give 0 rather than raising. The return is an enum value type, so it
            ' cannot be Nothing.
            GetItemCategoryFromKey = 0
        End If

        ' Error handling is switched to Resume Next before clean-up. Releasing the local then
        ' cannot re-enter ERR_HANDLER.
        On Error Resume Next
        objItem = Nothing
        ' Leaves before the label. Without this, control would fall into ERR_HANDLER, and Resume
        ' Next there would fail because no error is active.
        Exit Function

' Resume Next continues after the failing statement. If reading Category fails, the function
' returns 0.
ERR_HANDLER:
        Resume Next
    End Function

    ''' <summary>
    ''' Any error from the base Clear is swallowed, so the call never raises to the caller.
    ''' </summary>
    Public Overrides Sub Clear()
        ' Errors are hidden, so a failed Clear leaves the collection as it was with no signal to
        ' the caller.
        Try

            ' Call the base Clear method
            ' Remove all objects from the collection
            MyBase.Clear()

        Catch excError As Exception

            ' System error
            ' Hide any errors

        End Try
    End Sub

    ''' <summary>
    ''' Looks up in two steps, type to key through mcolKeys and then key to item. Both maps must
    ''' hold the entry for a non-Nothing result.
    ''' </summary>
    Public Function GetItemFromType( _
        ByVal venmItemType As GalvoTra.genmSpecialItems _
    ) As CSpecialItem
        ' On error, execution resumes after the failing statement, and the return stays Nothing.
        On Error GoTo ERR_HANDLER

        ' Return special item object
        GetItemFromType = SpecialItem(GetItemKeyFromType(venmItemType))
        ' Leaves before the label so the handler runs only after a real error.
        Exit Function

' Resume Next continues after the failing statement. Here that is the Exit Function line, so the
' return stays Nothing.
ERR_HANDLER:
        Resume Next
    End Function

    ''' <summary>
    ''' Maps a genmSpecialItems value to its string key through mcolKeys. This map is filled by
    ''' CreateSpecialItem, not by adding items directly, so an item added any other way has no type
    ''' mapping.
    ''' </summary>
    Public Function GetItemKeyFromType( _
        ByVal venmItemType As GalvoTra.genmSpecialItems _
    ) As String
        ' The map key is "INDEX_" followed by CStr of the enum. CStr on an enum gives its numeric
        ' value, so a type whose value is 7 is looked up as "INDEX_7". This format must match the
        ' one used in CreateSpecialItem.
        On Error GoTo ERR_HANDLER

        ' Return special item key
        ' Use the item type as the index
        GetItemKeyFromType = CStr(mcolKeys.ItemByKey("INDEX_" & CStr(venmItemType)))
        ' An error in the lookup or the conversion is resumed past, which leaves the String return
        ' at its default, Nothing.
        Exit Function

' Resume Next continues at Exit Function, leaving the return at Nothing.
ERR_HANDLER:
        Resume Next
    End Function

    ''' <summary>
    ''' Unknown keys and any resumed error both give 0, since 0 is assigned before the lookup.
    ''' </summary>
    Public Function GetItemTypeFromKey(ByVal strItemKey As String) As genmSpecialItems
        On Error GoTo ERR_HANDLER
        Dim objItem As CSpecialItem

        ' Verify item key exists and return if so
        GetItemTypeFromKey = 0
        ' The existence check keeps SpecialItem from returning Nothing, which would make reading
        ' ItemType fail.
        If ItemExistsByKey(strItemKey) Then
            objItem = SpecialItem(strItemKey)

            ' Return type for item key
            GetItemTypeFromKey = objItem.ItemType
        End If

        ' Error handling is switched to Resume Next so the clean-up below cannot re-enter
        ' ERR_HANDLER.
        On Error Resume Next
        objItem = Nothing
        ' Leaves before the label so the handler runs only after a real error.
        Exit Function

' After an error, execution resumes at the next statement, and the return is the 0 set at the
' start unless ItemType was already read.
ERR_HANDLER:
        Resume Next
    End Function

    ''' <summary>
    ''' Without an access modifier, a Function in a class is Public. Counts the items whose Category
    ''' equals the argument. After a full setup, SPCAT_IMAGE gives 12, SPCAT_FILE gives 5 and
    ''' SPCAT_LOOP gives 3. A category with no items gives 0.
    ''' </summary>
    Function GetTotalItemCount( _
        ByVal venmItemCategory As GalvoTra.genmSpecialItemsCategory _
    ) As Integer
        ' Declared before the handler is installed, so an error resumed inside the loop keeps the
        ' count reached so far.
        Dim intTotalItemCount As Integer = 0
        On Error GoTo ERR_HANDLER

        ' Assume failure
        GetTotalItemCount = 0

        ' Count each item of the required category
        Dim objItem As CSpecialItem
        ' Enumerates the base collection and casts each element to CSpecialItem, so the loop
        ' relies on every stored element being one.
        For Each objItem In Me
            ' Compares enum values directly. A category that no item uses simply matches nothing.
            If objItem.Category = venmItemCategory Then
                intTotalItemCount += 1
            End If
        Next

        ' Return total
        GetTotalItemCount = intTotalItemCount

        ' Error handling is switched to Resume Next before leaving. Nothing after the total is
        ' assigned can jump back into ERR_HANDLER.
        On Error Resume Next
        Exit Function

' After an error, execution resumes at the next statement, and the result is whatever total had
' been assigned by then.
ERR_HANDLER:
        Resume Next
    End Function

    ''' <summary>
    ''' Returns False both for a missing key and for any error raised by the base check. The caller
    ''' cannot tell the two apart.
    ''' </summary>
    Public Function ItemExistsByKey(ByVal strKey As String) As Boolean
        ' Starts at False so the Catch branch reports "not found" when the base check throws.
        Dim blnItemExists As Boolean = False
        Try
            ' Return if item exists
            blnItemExists = MyBase.ItemExists(strKey)
            ' Copies the result of the base check, so True comes only from a check that completed
            ' without error.
            ItemExistsByKey = blnItemExists
        Catch excError As Exception
            ' Return if item exists
            ItemExistsByKey = blnItemExists
        End Try
    End Function

    ''' <summary>
    ''' Returns False both for a missing position and for any error raised by the base check.
    ''' </summary>
    Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        ' Starts at False so the Catch branch reports "not found" when the base check throws.
        Dim blnItemExists As Boolean = False
        Try
            ' Return if item exists
            blnItemExists = MyBase.ItemExists(intPositionIndex)
            ' Copies the result of the base check, so True comes only from a check that completed
            ' without error.
            ItemExistsByPosIndex = blnItemExists
        Catch excError As Exception
            ' Return if item exists
            ItemExistsByPosIndex = blnItemExists
        End Try
    End Function

    ''''''''''''''''
    ' PRIVATE CLASS CODE

    Private Function CreateSpecialItem( _
        ByVal strName As String, _
        ByVal strDescription As String, _
        ByVal venmItemType As GalvoTra.genmSpecialItems, _
        Optional ByVal venmCategory As GalvoTra.genmSpecialItemsCategory = genmSpecialItemsCategory.SPCAT_GENERATORS, _
        Optional ByVal strAssociatedListColName As String = "", _
        Optional ByRef strKey As String = "" _
    ) As CSpecialItem
        ' Creates one catalogue entry and records its type-to-key mapping. strKey is an output:
        ' the derived key is written back to the caller's variable. When the category is omitted
        ' it defaults to SPCAT_GENERATORS, but every call in SetupSpecialItems passes one
        ' explicitly.
        Dim objItem As CSpecialItem
        ' From here on, a failing statement is resumed past. The remaining properties are still
        ' set, and the item is still returned.
        On Error GoTo ERR_HANDLER

        ' Assume failure
        CreateSpecialItem = Nothing

        ' Create new item
        objItem = New CSpecialItem
        With objItem
            ' Set item properties
            .Name = strName
            ' The list column name is stored exactly as given and is not derived from the item
            ' name. For example, "Current Item Size (KBs)" is given the column "Size (KB)". An
            ' empty string marks items that have no column.
            .AssociatedListColName = strAssociatedListColName
            .Description = strDescription
            .ItemType = venmItemType
            .Category = venmCategory
            ' Derives the lookup key from the display name. The name is trimmed at both ends,
            ' upper-cased, and each space becomes an underscore, for example "App Version (Major)"
            ' becomes "APP_VERSION_(MAJOR)". Inner runs of spaces are not collapsed, so a double
            ' space gives a double underscore.
            strKey = Replace(UCase(Trim(strName)), " ", "_")
            ' Parentheses are removed after the spaces are replaced, so "APP_VERSION_(MAJOR)" ends
            ' as "APP_VERSION_MAJOR" and "Random Number (0 to 9)" ends as "RANDOM_NUMBER_0_TO_9".
            ' Names that differ only in case, outer spaces or parentheses give the same key.
            strKey = Replace(strKey, "(", "")
            ' Only parentheses are removed; commas, hyphens and other punctuation stay in the key.
            ' "Hour (Military, Zero-Filled)" becomes "HOUR_MILITARY,_ZERO-FILLED" and "Current
            ' Item Is Read-Only" becomes "CURRENT_ITEM_IS_READ-ONLY". Callers looking items up by
            ' key must use these exact forms.
            strKey = Replace(strKey, ")", "")
            ' The same strKey becomes the item's Key, the value stored in the type map below, and,
            ' through the ByRef parameter, the collection key that SetupSpecialItems passes to
            ' Add. All three stay equal only while they are all taken from this one variable.
            .Key = strKey
        End With

        ' Add special item key
        ' Use the item type as the index
        mcolKeys.Add(strKey, "INDEX_" & CStr(venmItemType))

        ' Error handling is switched to Resume Next before the return. A failure from here on
        ' cannot jump back into ERR_HANDLER.
        On Error Resume Next

        ' Return object
        CreateSpecialItem = objItem
        Exit Function

' Resume Next continues with the statement after the failing one. If mcolKeys.Add fails, the item
' is still returned and added by the caller, but GetItemKeyFromType has no entry for its type.
ERR_HANDLER:
        ' Execution returns to the statement after the one that raised the error.
        Resume Next
    End Function

    ''' <summary>
    ''' Builds the whole catalogue in one pass. Each entry passes strItemKey twice. VB evaluates
    ''' arguments left to right, so CreateSpecialItem runs first and writes the new key into
    ''' strItemKey through its ByRef parameter, and only then is strItemKey read as the collection
    ''' key for Add. If the arguments were swapped, or the call moved out of the first position,
    ''' each item would be stored under the key of the entry before it, and the first under an empty
    ''' key. A new entry needs its own genmSpecialItems value and a name whose derived key is not
    ''' used yet, because both the item collection and the type map are keyed on them.
    ''' </summary>
    Private Sub SetupSpecialItems()
        ' One buffer is reused by every entry. It holds only the key of the entry just created and
        ' is overwritten by the next CreateSpecialItem call.
        Dim strItemKey As String = String.Empty
        ' If one Add fails, Resume Next carries on with the following statement. The remaining
        ' entries are still added and the sub never raises, so callers cannot tell from the call
        ' alone whether every entry made it in.
        On Error GoTo ERR_HANDLER

        ' Add AppData directory special item to application items collection
        Call Me.Add(CreateSpecialItem(
           "AppData Directory",
           "The Windows user's local AppData directory.",
            genmSpecialItems.APPDATA_DIRECTORY,
            genmSpecialItemsCategory.SPCAT_OS_FOLDER,
            "",
            strItemKey), strItemKey)

        ' Add application directory special item to application items collection
        Call Add(CreateSpecialItem( _
           "App Directory", _
           "The directory from which this application is running.", _
           genmSpecialItems.APP_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application file special item to application items collection
        Call Add(CreateSpecialItem( _
           "App File", _
           "This application's executable file name.", _
           genmSpecialItems.APP_FILE, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application name special item to application items collection
        Call Add(CreateSpecialItem( _
           "App Name", _
           "The name of this application.", _
           genmSpecialItems.APP_NAME, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application path special item to application items collection
        Call Add(CreateSpecialItem( _
           "App Path", _
           "This application's full file path.", _
           genmSpecialItems.APP_PATH, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application permission level special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "App Permission Level", _
           "The user's permission level for this application.", _
           genmSpecialItems.APP_PERM_LEVEL, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application username special item to application items collection
        Call Add(CreateSpecialItem( _
           "App Username", _
           "The username currently logged into this application.", _
           genmSpecialItems.APP_USERNAME, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application version special item to application items collection
        Call Add(CreateSpecialItem( _
           "App Version", _
           "The full version number of this application.", _
           genmSpecialItems.APP_VERSION_FULL, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application version major special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "App Version (Major)", _
           "The major version number of this application.", _
           genmSpecialItems.APP_VERSION_MAJOR, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application version minor special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "App Version (Minor)", _
           "The minor version number of this application.", _
           genmSpecialItems.APP_VERSION_MINOR, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add application version revision special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "App Version (Revision)", _
           "The revision number of this application.", _
           genmSpecialItems.APP_VERSION_REVISION, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add calling task name special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Calling Task", _
           "The name of the calling task.", _
           genmSpecialItems.CALLING_TASK_NAME, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add common start menu directory special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Common Start Menu Directory", _
           "The common Start Menu directory for all Windows users.", _
           genmSpecialItems.COMMON_START_MENU_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add common startup directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Common Startup Directory", _
           "The common Startup directory for all Windows users.", _
           genmSpecialItems.COMMON_STARTUP_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add computer name special item to application items collection
        Call Add(CreateSpecialItem( _
           "Computer Name", _
           "The computer name.", _
           genmSpecialItems.COMPUTER_NAME, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add computer up time special item to application items collection
        Call Add(CreateSpecialItem( _
           "Computer Up Time", _
           "The computer up time in dd:hh:mm:ss format.", _
           genmSpecialItems.COMPUTER_UP_TIME, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add contacts directory special item to application items collection
        Call Add(CreateSpecialItem(
           "Contacts Directory",
           "The Windows user's Contacts directory.",
            genmSpecialItems.CONTACTS_DIRECTORY,
            genmSpecialItemsCategory.SPCAT_OS_FOLDER,
            "",
            strItemKey), strItemKey)

        ' Add OS Core count directory special item to system info items collection
        ' 15 Oct 2023 Add core count system info record
        Call Add(CreateSpecialItem(
           "Core Count",
           "The total number of cores on the workstation.",
           genmSpecialItems.CORE_COUNT,
           genmSpecialItemsCategory.SPCAT_COMPUTER,
           "",
           strItemKey), strItemKey)

        ' Add loop numbering counter index to application items collection
        ' 29 Sep 2016 Add loop numbering counter path special item
        Call Add(CreateSpecialItem(
           "Current Loop Max",
           "The loop's current maximum loop number.",
           genmSpecialItems.LOOP_NUM_INDEX_MAX,
           genmSpecialItemsCategory.SPCAT_LOOP,
           "",
           strItemKey), strItemKey)

        ' Add loop numbering counter path special item to application items collection
        ' 29 Sep 2016 Add loop numbering counter path special item
        Call Add(CreateSpecialItem(
           "Current Loop Min",
           "The loop's current minimum loop number.",
           genmSpecialItems.LOOP_NUM_INDEX_MIN,
           genmSpecialItemsCategory.SPCAT_LOOP,
           "",
           strItemKey), strItemKey)

        ' Add loop numbering counter path special item to application items collection
        ' 29 Sep 2016 Add loop numbering counter path special item
        Call Add(CreateSpecialItem(
           "Current Loop Number",
           "The loop's current loop index.",
           genmSpecialItems.LOOP_NUM_INDEX,
           genmSpecialItemsCategory.SPCAT_LOOP,
           "",
           strItemKey), strItemKey)

        ' CURRENT ITEM

        ' Add current item accessed date special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Accessed Date", _
           "The date the current item was last accessed.", _
           genmSpecialItems.CUR_ITEM_ACCESSED_DATE, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Accessed Date", _
           strItemKey _
        ), strItemKey)

        ' Add current item accessed datetime special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Accessed DateTime", _
           "The date and time the current item was last accessed.", _
           genmSpecialItems.CUR_ITEM_ACCESSED_DATETIME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Accessed DateTime", _
           strItemKey _
        ), strItemKey)

        ' Add current item accessed time special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Accessed Time", _
           "The time the current item was last accessed.", _
           genmSpecialItems.CUR_ITEM_ACCESSED_TIME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Accessed Time", _
           strItemKey _
        ), strItemKey)

        ' Add current item comments special item to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Comments", _
           "The current item's author comments.", _
           genmSpecialItems.CUR_ITEM_COMMENTS, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Comments", _
           strItemKey _
        ), strItemKey)

        ' Add current item company name special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Company Name", _
           "The current item's author company name.", _
           genmSpecialItems.CUR_ITEM_COMPANY_NAME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Company Name", _
           strItemKey _
        ), strItemKey)

        ' Add current item create date special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Create Date", _
           "The date the current item was created.", _
           genmSpecialItems.CUR_ITEM_CREATE_DATE, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Create Date", _
           strItemKey _
        ), strItemKey)

        ' Add current item create datetime special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Create DateTime", _
           "The date and time the current item was created.", _
           genmSpecialItems.CUR_ITEM_CREATE_DATETIME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Create DateTime", _
           strItemKey _
        ), strItemKey)

        ' Add current item create time special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Create Time", _
           "The time the current item was created.", _
           genmSpecialItems.CUR_ITEM_CREATE_TIME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Create Time", _
           strItemKey _
        ), strItemKey)

        ' Add current item drive special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Drive", _
           "The current item's drive letter.", _
           genmSpecialItems.CUR_ITEM_DRIVE, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Drive", _
           strItemKey _
        ), strItemKey)

        ' Add current item drive (clean) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Drive (Clean)", _
           "The current item's drive letter (letter only).", _
           genmSpecialItems.CUR_ITEM_DRIVE_CLEAN, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Drive (Clean)", _
           strItemKey _
        ), strItemKey)

        ' Add current item exists special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Exists", _
           "Indicates if the current item exists (real-time check).", _
           genmSpecialItems.CUR_ITEM_EXIST, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current item file description special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Description", _
           "The current item's file description.", _
           genmSpecialItems.CUR_ITEM_FILE_DESCRIPTION, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Description", _
           strItemKey _
        ), strItemKey)

        ' Add current item file ext special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Ext", _
           "The current item's file extension (including period).", _
           genmSpecialItems.CUR_ITEM_FILE_EXT, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Ext", _
           strItemKey _
        ), strItemKey)

        ' Add current item file ext (clean) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Ext (Clean)", _
           "The current item's file extension (excluding period).", _
           genmSpecialItems.CUR_ITEM_FILE_EXT_CLEAN, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Ext (Clean)", _
           strItemKey _
        ), strItemKey)

        ' Add current item name only special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Name Only", _
           "The file name of the current item (excluding extension).", _
           genmSpecialItems.CUR_ITEM_FILE_NAME_ONLY, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Name Only", _
           strItemKey _
        ), strItemKey)

        ' Add current item file version special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Version", _
           "The current item's file version.", _
           genmSpecialItems.CUR_ITEM_FILE_VERSION, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Version", _
           strItemKey _
        ), strItemKey)

        ' Add current item file version build special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Version (Build)", _
           "The current item's file version build number.", _
           genmSpecialItems.CUR_ITEM_FILE_VERSION_BUILD, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Version (Build)", _
           strItemKey _
        ), strItemKey)

        ' Add current item file version major special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Version (Major)", _
           "The current item's file version major number.", _
           genmSpecialItems.CUR_ITEM_FILE_VERSION_MAJOR, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Version (Major)", _
           strItemKey _
        ), strItemKey)

        ' Add current item file version minor special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Version (Minor)", _
           "The current item's file version minor number.", _
           genmSpecialItems.CUR_ITEM_FILE_VERSION_MINOR, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Version (Minor)", _
           strItemKey _
        ), strItemKey)

        ' Add current item file version private special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item File Version (Private)", _
           "The current item's file version private number.", _
           genmSpecialItems.CUR_ITEM_FILE_VERSION_PRIVATE, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "File Version (Private)", _
           strItemKey _
        ), strItemKey)

        ' Add current item folder level special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Folder Level", _
           "The current item's folder level from the starting folder.", _
           genmSpecialItems.CUR_ITEM_FOLDER_LEVEL, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Folder Level", _
           strItemKey _
        ), strItemKey)

        ' Add current item full path special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Full Path", _
           "The current item's full path.", _
           genmSpecialItems.CUR_ITEM_FULL_PATH, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Full Path", _
           strItemKey _
        ), strItemKey)

        ' Add current item is archived special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Archived", _
           "Indicates if the current item is marked to be archived.", _
           genmSpecialItems.CUR_ITEM_IS_ARCHIVED, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Archived", _
           strItemKey _
        ), strItemKey)

        ' Add current item is compressed special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Compressed", _
           "Indicates if the current item is a Compressed file or folder.", _
           genmSpecialItems.CUR_ITEM_IS_COMPRESSED, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Compressed", _
           strItemKey _
        ), strItemKey)

        ' Add current item is encrypted special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Encrypted", _
           "Indicates if the current item is an Encrypted file or folder.", _
           genmSpecialItems.CUR_ITEM_IS_ENCRYPTED, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Encrypted", _
           strItemKey _
        ), strItemKey)

        ' Add current item is first on list special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is First On List", _
           "Indicates if the current item is the first item on the list.", _
           genmSpecialItems.CUR_ITEM_IS_FIRST, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current item is folder special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Folder", _
           "Indicates if the current item is a folder.", _
           genmSpecialItems.CUR_ITEM_IS_FOLDER, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Folder", _
           strItemKey _
        ), strItemKey)

        ' Add current item is hidden special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Hidden", _
           "Indicates if the current item is a Hidden file or folder.", _
           genmSpecialItems.CUR_ITEM_IS_HIDDEN, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Hidden", _
           strItemKey _
        ), strItemKey)

        ' Add current item is last on list special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Last On List", _
           "Indicates if the current item is the last item on the list.", _
           genmSpecialItems.CUR_ITEM_IS_LAST, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current item is read-only special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Read-Only", _
           "Indicates if the current item is marked as Read-only.", _
           genmSpecialItems.CUR_ITEM_IS_READONLY, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Read-Only", _
           strItemKey _
        ), strItemKey)

        ' Add current item is reparse point special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Reparse Point", _
           "Indicates if the current item contains a Reparse Point.", _
           genmSpecialItems.CUR_ITEM_IS_REPARSE_POINT, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Reparse Point", _
           strItemKey _
        ), strItemKey)

        ' Add current item is sparse special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Sparse", _
           "Indicates if the current item is a Sparse file.", _
           genmSpecialItems.CUR_ITEM_IS_SPARSE, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Sparse", _
           strItemKey _
        ), strItemKey)

        ' Add current item is system special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is System", _
           "Indicates if the current item is a System file or folder.", _
           genmSpecialItems.CUR_ITEM_IS_SYSTEM, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is System", _
           strItemKey _
        ), strItemKey)

        ' Add current item is temp special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Is Temp", _
           "Indicates if the current item is a Temporary file or folder.", _
           genmSpecialItems.CUR_ITEM_IS_TEMP, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Is Temp", _
           strItemKey _
        ), strItemKey)

        ' Add current item modified date special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Modified Date", _
           "The date the current item was last modified.", _
           genmSpecialItems.CUR_ITEM_LAST_MODIFIED_DATE, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Modified Date", _
           strItemKey _
        ), strItemKey)

        ' Add current item modified datetime special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Modified DateTime", _
           "The date and time the current item was last modified.", _
           genmSpecialItems.CUR_ITEM_LAST_MODIFIED_DATETIME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Modified DateTime", _
           strItemKey _
        ), strItemKey)

        ' Add current item modified time special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Item Modified Time", _
           "The time the current item was last modified.", _
           genmSpecialItems.CUR_ITEM_LAST_MODIFIED_TIME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Modified Time", _
           strItemKey _
        ), strItemKey)

        ' Add current item name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Name", _
           "The current item's name.", _
           genmSpecialItems.CUR_ITEM_NAME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Name", _
           strItemKey _
        ), strItemKey)

        ' Add current item number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item No", _
           "The current item number in the list.", _
           genmSpecialItems.CUR_ITEM_NO, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Item No", _
           strItemKey _
        ), strItemKey)

        ' Add current item original file name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Original File Name", _
           "The current item's original file name.", _
           genmSpecialItems.CUR_ITEM_ORIG_FILE_NAME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Original File Name", _
           strItemKey _
        ), strItemKey)

        ' Add current item parent folder name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Parent Folder Name", _
           "The name of the parent folder containing the current item.", _
           genmSpecialItems.CUR_ITEM_PARENT_FOLDER_NAME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Parent Folder Name", _
           strItemKey _
        ), strItemKey)

        ' Add current item parent folder special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Parent Folder Path", _
           "The path of the parent folder containing the current item.", _
           genmSpecialItems.CUR_ITEM_PARENT_FOLDER_PATH, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Parent Folder Path", _
           strItemKey _
        ), strItemKey)

        ' Add current item product name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Product Name", _
           "The current item's authored product name.", _
           genmSpecialItems.CUR_ITEM_PRODUCT_NAME, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Product Name", _
           strItemKey _
        ), strItemKey)

        ' Add current item product version special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Product Version", _
           "The current item's authored product version.", _
           genmSpecialItems.CUR_ITEM_PRODUCT_VERSION, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Product Version", _
           strItemKey _
        ), strItemKey)

        ' Add current item size special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Size", _
           "The size of the current item.", _
           genmSpecialItems.CUR_ITEM_SIZE, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Size", _
           strItemKey _
        ), strItemKey)

        ' Add current item size (bytes) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Size (Bytes)", _
           "The size of the current item in Bytes.", _
           genmSpecialItems.CUR_ITEM_SIZE_BYTES, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Size (Bytes)", _
           strItemKey _
        ), strItemKey)

        ' Add current item size (KBs) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Size (KBs)", _
           "The size of the current item in Kilobytes.", _
           genmSpecialItems.CUR_ITEM_SIZE_KBS, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Size (KB)", _
           strItemKey _
        ), strItemKey)

        ' Add current item size (GBs) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Size (GBs)", _
           "The size of the current item in Gigabytes.", _
           genmSpecialItems.CUR_ITEM_SIZE_GBS, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Size (GB)", _
           strItemKey _
        ), strItemKey)

        ' Add current item size (MBs) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Size (MBs)", _
           "The size of the current item in Megabytes.", _
           genmSpecialItems.CUR_ITEM_SIZE_MBS, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Size (MB)", _
           strItemKey _
        ), strItemKey)

        ' Add current item size (TBs) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Item Size (TBs)", _
           "The size of the current item in Terabytes.", _
           genmSpecialItems.CUR_ITEM_SIZE_TBS, _
           genmSpecialItemsCategory.SPCAT_CURRENT_ITEM, _
           "Size (TB)", _
           strItemKey _
        ), strItemKey)

        ' Add current line is first special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Line Is First", _
           "Indicates if the current text file line is the first in the list.", _
           genmSpecialItems.CUR_LINE_IS_FIRST, _
           genmSpecialItemsCategory.SPCAT_FILE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current line is last special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Line Is Last", _
           "Indicates if the current text file line is the last in the list.", _
           genmSpecialItems.CUR_LINE_IS_LAST, _
           genmSpecialItemsCategory.SPCAT_FILE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current line length special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Line Length", _
           "The length of the current text file line.", _
           genmSpecialItems.CUR_LINE_LENGTH, _
           genmSpecialItemsCategory.SPCAT_FILE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current line number special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Line Number", _
           "The current text file line number in the list.", _
           genmSpecialItems.CUR_LINE_NO, _
           genmSpecialItemsCategory.SPCAT_FILE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current line text special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Current Line Text", _
           "The text of the current text file line.", _
           genmSpecialItems.CUR_LINE_TEXT, _
           genmSpecialItemsCategory.SPCAT_FILE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current record number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Record Number", _
           "The current record number in the current database.", _
           genmSpecialItems.CUR_RECORD_NUMBER, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current task name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Current Task Name", _
           "The name of the current Task.", _
           genmSpecialItems.CUR_TASK,
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add database directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Database Directory", _
           "The current Database's folder location.", _
           genmSpecialItems.DATABASE_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add database file special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Database File", _
           "The current Database's file name.", _
           genmSpecialItems.DATABASE_FILE, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add database path special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Database Path", _
           "The current Database's full file path.", _
           genmSpecialItems.DATABASE_PATH, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add date special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Date", _
           "Current date.", _
           genmSpecialItems.DATE, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add datetime stamp special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "DateTime Stamp", _
           "Current date and time.", _
           genmSpecialItems.DATETIME_STAMP, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add day number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Day", _
           "Current day number.", _
           genmSpecialItems.DAY_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add day number (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Day (Zero-Filled)", _
           "Current day number, zero-filled.", _
           genmSpecialItems.DAY_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add day abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Day Abbreviation", _
           "Current day abbreviation.", _
           genmSpecialItems.DAY_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add day name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Day Name", _
           "Current day name.", _
           genmSpecialItems.DAY_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add day of week special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Day of Week", _
           "Current week day number.", _
           genmSpecialItems.DAY_OF_WEEK, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add default database directory special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Default Database Directory", _
           "The user's default Database directory.", _
           genmSpecialItems.DEFAULT_DATABASE_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add default file + folder action directory special item to application items
        ' collection
        Call Add(CreateSpecialItem(
           "Default File Folder Action Directory",
           "The user's default File & Folder Action directory.",
           genmSpecialItems.DEFAULT_FILE_FOLDER_ACTION_DIRECTORY,
           genmSpecialItemsCategory.SPCAT_APPLICATION,
           "",
           strItemKey), strItemKey)

        ' Add default project directory special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Default Project Directory", _
           "The user's default Project directory.", _
           genmSpecialItems.DEFAULT_PROJECT_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add default script project directory special item to application items
        ' collection
        Call Add(CreateSpecialItem(
           "Default Script Project Directory",
           "The user's default Project directory.",
           genmSpecialItems.DEFAULT_SCRIPT_PROJECT_DIRECTORY,
           genmSpecialItemsCategory.SPCAT_SCRIPT,
           "",
           strItemKey), strItemKey)

        ' Add default templates directory special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Default Templates Directory", _
           "The user's default Templates directory.", _
           genmSpecialItems.DEFAULT_TEMPLATES_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add default VBScript file directory special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Default VBScript File Directory", _
           "The user's default VBScript file directory.", _
           genmSpecialItems.DEFAULT_VBS_FILE_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add desktop directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Desktop Directory", _
           "The Windows user's Desktop directory.", _
           genmSpecialItems.DESKTOP_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add domain name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Domain Name", _
           "The domain name.", _
           genmSpecialItems.DOMAIN_NAME, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add downloads directory special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Downloads Directory",
           "The Windows user's Downloads directory.",
            genmSpecialItems.DOWNLOADS_DIRECTORY,
            genmSpecialItemsCategory.SPCAT_OS_FOLDER,
            "",
            strItemKey), strItemKey)

        ' Add error loc line number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Error Loc Line No", _
           "The line number in the task where the last error occurred in the script.", _
           genmSpecialItems.ERROR_LOC_LINE_NO, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add error loc task name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Error Loc Task Name", _
           "The name of the task where the last error occurred in the script.", _
           genmSpecialItems.ERROR_LOC_TASK_NAME, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add error task name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Error Task Name", _
           "The name of the current Error Task.", _
           genmSpecialItems.ERROR_TASK,
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add favorites directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Favorites Directory", _
           "The Windows user's Favorites directory.", _
           genmSpecialItems.FAVORITES_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add first week day abbreviation in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "First Week Day Abbreviation In Month", _
           "First week day abbreviation in the current month.", _
           genmSpecialItems.FIRST_WEEK_DAY_ABBREV_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add first week day date in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "First Week Day Date In Month", _
           "First week day date in the current month.", _
           genmSpecialItems.FIRST_WEEK_DAY_DATE_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add first week day in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "First Week Day In Month", _
           "First week day number in the current month.", _
           genmSpecialItems.FIRST_WEEK_DAY_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add first week day name in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "First Week Day Name In Month", _
           "First week day name in the current month.", _
           genmSpecialItems.FIRST_WEEK_DAY_NAME_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add first weekend day abbreviation in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "First Weekend Day Abbreviation In Month", _
           "First weekend day abbreviation in the current month.", _
           genmSpecialItems.FIRST_WEEKEND_DAY_ABBREV_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add first weekend day date in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "First Weekend Day Date In Month", _
           "First weekend day date in the current month.", _
           genmSpecialItems.FIRST_WEEKEND_DAY_DATE_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add first weekend day in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "First Weekend Day In Month", _
           "First weekend day number in the current month.", _
           genmSpecialItems.FIRST_WEEKEND_DAY_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add first weekend day name in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "First Weekend Day Name In Month", _
           "First weekend day name in the current month.", _
           genmSpecialItems.FIRST_WEEKEND_DAY_NAME_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add Windows Fonts directory special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Fonts Directory", _
           "The Windows Fonts directory.", _
           genmSpecialItems.FONTS_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add FoxtrotOne directory special item to application items
        ' collection
        Call Add(CreateSpecialItem(
           "FoxtrotOne Directory",
           "The Foxtrot application directory.",
           genmSpecialItems.PRODUCT_DIRECTORY,
           genmSpecialItemsCategory.SPCAT_SCRIPT,
           "",
           strItemKey), strItemKey)

        ' Add FoxtrotOne username special item to application items
        ' collection
        Call Add(CreateSpecialItem(
           "FoxtrotOne Username",
           "The current Foxtrot username.",
           genmSpecialItems.PRODUCT_USERNAME,
           genmSpecialItemsCategory.SPCAT_SCRIPT,
           "",
           strItemKey), strItemKey)

        ' Add FoxtrotOne version special item to application items
        ' collection
        Call Add(CreateSpecialItem(
           "FoxtrotOne Version",
           "The current Foxtrot version.",
           genmSpecialItems.PRODUCT_VERSION,
           genmSpecialItemsCategory.SPCAT_SCRIPT,
           "",
           strItemKey), strItemKey)

        ' Add GUID special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "GUID", _
           "A random Globally Unique Identifier (GUID).", _
           genmSpecialItems.GENERATE_GUID, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add GUID without extra brackets special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "GUID (No Braces)", _
           "A random Globally Unique Identifier, without braces.", _
           genmSpecialItems.GENERATE_GUID_NO_BRACES, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add GUID without extra brackets and dashes special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "GUID (No Braces or Dashes)", _
           "A random Globally Unique Identifier, without braces or dashes.", _
           genmSpecialItems.GENERATE_GUID_NO_BRACES_OR_DASHES, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add hour number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Hour", _
           "Current hour (1-12).", _
           genmSpecialItems.HOUR_NUMBER_12, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add hour number (military) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Hour (Military)", _
           "Current military hour (0-23).", _
           genmSpecialItems.HOUR_NUMBER_24, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add hour number (military, zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Hour (Military, Zero-Filled)", _
           "Current military hour (0-23), zero-filled.", _
           genmSpecialItems.HOUR_NUMBER_24_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add hour number (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Hour (Zero-Filled)", _
           "Current hour (1-12), zero-filled.", _
           genmSpecialItems.HOUR_NUMBER_12_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add IE name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "IE Name", _
           "The name of Internet Explorer installed on this computer.", _
           genmSpecialItems.IE_NAME, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add IE version special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "IE Version", _
           "The version of Internet Explorer installed on this computer.", _
           genmSpecialItems.IE_VERSION, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current image directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Image Directory", _
           "The folder location of the open image.", _
           genmSpecialItems.IMAGE_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current image file name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Image File", _
           "The file name of the open image.", _
           genmSpecialItems.IMAGE_FILE, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current image file ext special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Image File Ext", _
           "The file extension of the open image.", _
           genmSpecialItems.IMAGE_FILE_EXT, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current image height special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Image Height", _
           "The height of the open image in pixels.", _
           genmSpecialItems.IMAGE_HEIGHT, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current image name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Image Name", _
           "The name of the open image.", _
           genmSpecialItems.IMAGE_NAME, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current image path special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Image Path", _
           "The full file path of the open image.", _
           genmSpecialItems.IMAGE_PATH, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current image width special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Image Width", _
           "The width of the open image in pixels.", _
           genmSpecialItems.IMAGE_WIDTH, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add caps lock on special item to application items collection
        Call Add(CreateSpecialItem( _
           "Is Caps Lock On", _
           "Indicates if the Caps Lock is turned on.", _
           genmSpecialItems.IS_CAPS_LOCK_ON, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is current record marked special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Current Record Marked", _
           "Indicates if the current record is marked.", _
           genmSpecialItems.IS_CUR_RECORD_MARKED, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is first full week in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is First Full Week In Month", _
           "Indicates if this week is the first full week in the current month.", _
           genmSpecialItems.IS_FIRST_FULL_WEEK_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is first week day in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is First Week Day In Month", _
           "Indicates if today is the first week day in the current month.", _
           genmSpecialItems.IS_FIRST_WEEK_DAY_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is first week in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is First Week In Month", _
           "Indicates if this week is the first week in the current month.", _
           genmSpecialItems.IS_FIRST_WEEK_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is first weekend day in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is First Weekend Day In Month", _
           "Indicates if today is the first weekend day in the current month.", _
           genmSpecialItems.IS_FIRST_WEEKEND_DAY_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is Friday special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Friday", _
           "Indicates if today is Friday.", _
           genmSpecialItems.IS_FRIDAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is full week in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Full Week In Month", _
           "Indicates if the current week is a full week in the current month.", _
           genmSpecialItems.IS_FULL_WEEK_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is ignore breakpoints special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Ignore Breakpoints", _
           "Indicates if the project is ignoring breakpoints.", _
           genmSpecialItems.IS_IGNORE_BREAKPOINTS, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is image landscape special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Is Image Landscape", _
           "Indicates if the width of the open image is greater than the height.", _
           genmSpecialItems.IS_IMAGE_LANDSCAPE, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is image open special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Is Image Open", _
           "Indicates if an image is currently open.", _
           genmSpecialItems.IS_IMAGE_OPEN, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is image portrait special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Is Image Portrait", _
           "Indicates if the height of the open image is greater than the width.", _
           genmSpecialItems.IS_IMAGE_PORTRAIT, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is image saved special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Is Image Saved", _
           "Indicates if the open image is saved.", _
           genmSpecialItems.IS_IMAGE_SAVED, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is image square special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Is Image Square", _
           "Indicates if the width and height of the open image are the same.", _
           genmSpecialItems.IS_IMAGE_SQUARE, _
           genmSpecialItemsCategory.SPCAT_IMAGE, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is last full week in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Last Full Week In Month", _
           "Indicates if this week is the last full week in the current month.", _
           genmSpecialItems.IS_LAST_FULL_WEEK_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is last week day in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Last Week Day In Month", _
           "Indicates if today is the last week day in the current month.", _
           genmSpecialItems.IS_LAST_WEEK_DAY_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is last week in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Last Week In Month", _
           "Indicates if this week is the last week in the current month.", _
           genmSpecialItems.IS_LAST_WEEK_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is last weekend day in month special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Last Weekend Day In Month", _
           "Indicates if today is the last weekend day in the current month.", _
           genmSpecialItems.IS_LAST_WEEKEND_DAY_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is leap year special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Leap Year", _
           "Indicates if the current year is a leap year.", _
           genmSpecialItems.IS_LEAP_YEAR, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is local admin special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Is Local Admin", _
           "Indicates if the current Windows user is a local administrator.", _
           genmSpecialItems.IS_LOCAL_ADMIN, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is Monday special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Monday", _
           "Indicates if today is Monday.", _
           genmSpecialItems.IS_MONDAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add num lock on special item to application items collection
        Call Add(CreateSpecialItem( _
           "Is Num Lock On", _
           "Indicates if the Number Lock is turned on.", _
           genmSpecialItems.IS_NUM_LOCK_ON, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is running special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Running", _
           "Indicates if the project is currently running.", _
           genmSpecialItems.IS_RUNNING, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is Saturday special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Saturday", _
           "Indicates if today is Saturday.", _
           genmSpecialItems.IS_SATURDAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add scroll lock on special item to application items collection
        Call Add(CreateSpecialItem( _
           "Is Scroll Lock On", _
           "Indicates if the Scroll Lock is turned on.", _
           genmSpecialItems.IS_SCROLL_LOCK_ON, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is silent special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Silent", _
           "Indicates if the project is running in silent mode.", _
           genmSpecialItems.IS_SILENT, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is Sunday special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Sunday", _
           "Indicates if today is Sunday.", _
           genmSpecialItems.IS_SUNDAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is Thursday special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Thursday", _
           "Indicates if today is Thursday.", _
           genmSpecialItems.IS_THURSDAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is Tuesday special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Tuesday", _
           "Indicates if today is Tuesday.", _
           genmSpecialItems.IS_TUESDAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is Wednesday special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Wednesday", _
           "Indicates if today is Wednesday.", _
           genmSpecialItems.IS_WEDNESDAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is week day special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Week Day", _
           "Indicates if today is a week day (Mon-Fri).", _
           genmSpecialItems.IS_WEEK_DAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is weekend day special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Weekend Day", _
           "Indicates if today is a weekend day (Sat-Sun).", _
           genmSpecialItems.IS_WEEKEND_DAY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add is workstation locked special item to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "Is Workstation Locked", _
           "Indicates if the workstation is locked.", _
           genmSpecialItems.IS_WORKSTATION_LOCKED, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add last week day abbreviation in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Last Week Day Abbreviation In Month", _
           "Last week day abbreviation in the current month.", _
           genmSpecialItems.LAST_WEEK_DAY_ABBREV_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add last week day date in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Last Week Day Date In Month", _
           "Last week day date in the current month.", _
           genmSpecialItems.LAST_WEEK_DAY_DATE_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add last week day in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Last Week Day In Month", _
           "Last week day number in the current month.", _
           genmSpecialItems.LAST_WEEK_DAY_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add last week day name in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Last Week Day Name In Month", _
           "Last week day name in the current month.", _
           genmSpecialItems.LAST_WEEK_DAY_NAME_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add last weekend day abbreviation in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Last Weekend Day Abbreviation In Month", _
           "Last weekend day abbreviation in the current month.", _
           genmSpecialItems.LAST_WEEKEND_DAY_ABBREV_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add last weekend day date in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Last Weekend Day Date In Month", _
           "Last weekend day date in the current month.", _
           genmSpecialItems.LAST_WEEKEND_DAY_DATE_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add last weekend day in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Last Weekend Day In Month", _
           "Last weekend day number in the current month.", _
           genmSpecialItems.LAST_WEEKEND_DAY_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add last weekend day name in month special item of weeks
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Last Weekend Day Name In Month", _
           "Last weekend day name in the current month.", _
           genmSpecialItems.LAST_WEEKEND_DAY_NAME_IN_MONTH, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add license special item directory to application items
        ' collection
        Call Add(CreateSpecialItem( _
           "License Directory", _
           "The directory from which this application acquires a license.", _
           genmSpecialItems.LICENSE_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add links directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Links Directory", _
           "The Windows user's Links directory.", _
           genmSpecialItems.LINKS_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add local IP address special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Local IP Address", _
           "The IP address of the local computer.", _
           genmSpecialItems.LOCAL_IP_ADDRESS, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add number of monitors attached to local workstation special item to application items collection
        ' 12 Dec 2023 Add monitor count special item
        Call Add(CreateSpecialItem(
           "Monitor Count",
           "The number of monitors on the local computer.",
           genmSpecialItems.MONITOR_COUNT,
           genmSpecialItemsCategory.SPCAT_COMPUTER,
           "",
           strItemKey), strItemKey)

        ' Add millisecond special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Millisecond", _
           "Current millisecond.", _
           genmSpecialItems.MILLISECOND_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add millisecond (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Millisecond (Zero-Filled)", _
           "Current millisecond, zero-filled.", _
           genmSpecialItems.MILLISECOND_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add minute special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Minute", _
           "Current minute.", _
           genmSpecialItems.MINUTE_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add minute (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Minute (Zero-Filled)", _
           "Current minute, zero-filled.", _
           genmSpecialItems.MINUTE_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month", _
           "Current month number.", _
           genmSpecialItems.MONTH_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month number (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month (Zero-Filled)", _
           "Current month number, zero-filled.", _
           genmSpecialItems.MONTH_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Abbreviation", _
           "Current month abbreviation.", _
           genmSpecialItems.MONTH_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month friday count special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Friday Count", _
           "The number of Fridays in the current month.", _
           genmSpecialItems.MONTH_FRIDAY_COUNT, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month monday count special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Monday Count", _
           "The number of Mondays in the current month.", _
           genmSpecialItems.MONTH_MONDAY_COUNT, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Name", _
           "Current month name.", _
           genmSpecialItems.MONTH_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month saturday count special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Saturday Count", _
           "The number of Saturdays in the current month.", _
           genmSpecialItems.MONTH_SATURDAY_COUNT, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month sunday count special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Sunday Count", _
           "The number of Sundays in the current month.", _
           genmSpecialItems.MONTH_SUNDAY_COUNT, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month thursday count special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Thursday Count", _
           "The number of Thursdays in the current month.", _
           genmSpecialItems.MONTH_THURSDAY_COUNT, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month total days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Total Days", _
           "Total days in the current month.", _
           genmSpecialItems.MONTH_TOTAL_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month total full weeks special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Total Full Weeks", _
           "Total full weeks in the current month.", _
           genmSpecialItems.MONTH_TOTAL_FULL_WEEKS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month total week days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Total Week Days", _
           "The total number of week days in the current month.", _
           genmSpecialItems.MONTH_TOTAL_WEEK_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month total weekend days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Total Weekend Days", _
           "The total number of weekend days in the current month.", _
           genmSpecialItems.MONTH_TOTAL_WEEKEND_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month total weeks special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Total Weeks", _
           "Total weeks in the current month.", _
           genmSpecialItems.MONTH_TOTAL_WEEKS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month tuesday count special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Tuesday Count", _
           "The number of Tuesdays in the current month.", _
           genmSpecialItems.MONTH_TUESDAY_COUNT, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month wednesday count special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Wednesday Count", _
           "The number of Wednesday in the current month.", _
           genmSpecialItems.MONTH_WEDNESDAY_COUNT, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add month week number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Month Week", _
           "Current week number in the month",
           genmSpecialItems.MONTH_WEEK,
           genmSpecialItemsCategory.SPCAT_DATETIME,
           "",
           strItemKey), strItemKey)

        ' Add My Documents directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "My Documents Directory", _
           "The Windows user's My Documents directory.", _
           genmSpecialItems.MY_DOCUMENTS_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add My Music directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "My Music Directory", _
           "The Windows user's My Music directory.", _
           genmSpecialItems.MY_MUSIC_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add My Pictures directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "My Pictures Directory", _
           "The Windows user's My Pictures directory.", _
           genmSpecialItems.MY_PICTURES_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add My Videos directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "My Videos Directory", _
           "The Windows user's My Videos directory.", _
           genmSpecialItems.MY_VIDEOS_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next leap year number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Leap Year", _
           "Next leap year after the current year.", _
           genmSpecialItems.NEXT_LEAP_YEAR_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next leap year abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Leap Year Abbreviation", _
           "Next leap year abbreviation after the current year.", _
           genmSpecialItems.NEXT_LEAP_YEAR_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month", _
           "Next month number.", _
           genmSpecialItems.NEXT_MONTH_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month number (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month (Zero-Filled)", _
           "Next month number, zero-filled.", _
           genmSpecialItems.NEXT_MONTH_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Abbreviation", _
           "Next month abbreviation.", _
           genmSpecialItems.NEXT_MONTH_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Name", _
           "Next month name.", _
           genmSpecialItems.NEXT_MONTH_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month total days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Total Days", _
           "Total days in next month.", _
           genmSpecialItems.NEXT_MONTH_TOTAL_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month total full weeks special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Total Full Weeks", _
           "Total full weeks in next month.", _
           genmSpecialItems.NEXT_MONTH_TOTAL_FULL_WEEKS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month total week days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Total Week Days", _
           "The total number of week days in next month.", _
           genmSpecialItems.NEXT_MONTH_TOTAL_WEEK_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month total weekend days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Total Weekend Days", _
           "The total number of weekend days in next month.", _
           genmSpecialItems.NEXT_MONTH_TOTAL_WEEKEND_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month total weeks special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Total Weeks", _
           "Total weeks in next month.", _
           genmSpecialItems.NEXT_MONTH_TOTAL_WEEKS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month year special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Year", _
           "Next month's year.", _
           genmSpecialItems.NEXT_MONTH_YEAR, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next month year abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Month Year Abbreviation", _
           "Next month's year abbreviation.", _
           genmSpecialItems.NEXT_MONTH_YEAR_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next quarter number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Quarter", _
           "Next quarter.", _
           genmSpecialItems.NEXT_QUARTER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next week day number abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Week Day Abbreviation", _
           "Next week day abbreviation.", _
           genmSpecialItems.NEXT_WEEK_DAY_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next week day date special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Week Day Date", _
           "Next week day date.", _
           genmSpecialItems.NEXT_WEEK_DAY_DATE, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next week day name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Week Day Name", _
           "Next week day name.", _
           genmSpecialItems.NEXT_WEEK_DAY_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next weekend day number abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Weekend Day Abbreviation", _
           "Next weekend day abbreviation.", _
           genmSpecialItems.NEXT_WEEKEND_DAY_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next weekend day date special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Weekend Day Date", _
           "Next weekend day date.", _
           genmSpecialItems.NEXT_WEEKEND_DAY_DATE, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next weekend day name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Weekend Day Name", _
           "Next weekend day name.", _
           genmSpecialItems.NEXT_WEEKEND_DAY_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next year number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Year", _
           "Next year.", _
           genmSpecialItems.NEXT_YEAR_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add next year abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Next Year Abbreviation", _
           "Next year abbreviation.", _
           genmSpecialItems.NEXT_YEAR_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add os bitness special item directory to system info items collection
        Call Add(CreateSpecialItem( _
           "OS Bitness", _
           "The bitness of the operating system installed on this computer.", _
           genmSpecialItems.OS_BITNESS, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add os name special item directory to system info items collection
        Call Add(CreateSpecialItem( _
           "OS Name", _
           "The name of the operating system installed on this computer.", _
           genmSpecialItems.OS_NAME, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add os version special item directory to system info items collection
        Call Add(CreateSpecialItem( _
           "OS Version", _
           "The version of the operating system installed on this computer.", _
           genmSpecialItems.OS_VERSION, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous leap year number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Leap Year", _
           "Previous leap year before the current year.", _
           genmSpecialItems.PREVIOUS_LEAP_YEAR_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous leap year abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Leap Year Abbreviation", _
           "Previous leap year abbreviation before the current year.", _
           genmSpecialItems.PREVIOUS_LEAP_YEAR_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month", _
           "Previous month number.", _
           genmSpecialItems.PREVIOUS_MONTH_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month number (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month (Zero-Filled)", _
           "Previous month number, zero-filled.", _
           genmSpecialItems.PREVIOUS_MONTH_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Abbreviation", _
           "Previous month abbreviation.", _
           genmSpecialItems.PREVIOUS_MONTH_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Name", _
           "Previous month name.", _
           genmSpecialItems.PREVIOUS_MONTH_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month total days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Total Days", _
           "Total days in the previous month.", _
           genmSpecialItems.PREVIOUS_MONTH_TOTAL_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month total full weeks special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Total Full Weeks", _
           "Total full weeks in the previous month.", _
           genmSpecialItems.PREVIOUS_MONTH_TOTAL_FULL_WEEKS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month total week days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Total Week Days", _
           "The total number of week days in the previous month.", _
           genmSpecialItems.PREVIOUS_MONTH_TOTAL_WEEK_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month total weekend days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Total Weekend Days", _
           "The total number of weekend days in the previous month.", _
           genmSpecialItems.PREVIOUS_MONTH_TOTAL_WEEKEND_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month total weeks special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Total Weeks", _
           "Total weeks in the previous month.", _
           genmSpecialItems.PREVIOUS_MONTH_TOTAL_WEEKS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month year special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Year", _
           "Previous month's year.", _
           genmSpecialItems.PREVIOUS_MONTH_YEAR, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous month year abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Month Year Abbreviation", _
           "Previous month's year abbreviation.", _
           genmSpecialItems.PREVIOUS_MONTH_YEAR_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous quarter number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Quarter", _
           "Previous quarter.", _
           genmSpecialItems.PREVIOUS_QUARTER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous week day number abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Week Day Abbreviation", _
           "Previous week day abbreviation.", _
           genmSpecialItems.PREVIOUS_WEEK_DAY_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous week day date special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Week Day Date", _
           "Previous week day date.", _
           genmSpecialItems.PREVIOUS_WEEK_DAY_DATE, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous week day name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Week Day Name", _
           "Previous week day name.", _
           genmSpecialItems.PREVIOUS_WEEK_DAY_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous weekend day number abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Weekend Day Abbreviation", _
           "Previous weekend day abbreviation.", _
           genmSpecialItems.PREVIOUS_WEEKEND_DAY_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous weekend day date special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Weekend Day Date", _
           "Previous weekend day date.", _
           genmSpecialItems.PREVIOUS_WEEKEND_DAY_DATE, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous weekend day name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Weekend Day Name", _
           "Previous weekend day name.", _
           genmSpecialItems.PREVIOUS_WEEKEND_DAY_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous year number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Year", _
           "Previous year.", _
           genmSpecialItems.PREVIOUS_YEAR_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add previous year abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Previous Year Abbreviation", _
           "Previous year abbreviation.", _
           genmSpecialItems.PREVIOUS_YEAR_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add processor count special item directory to system info items collection
        Call Add(CreateSpecialItem(
           "Processor count", _
           "The total number of physical processors on the workstation.", _
           genmSpecialItems.PROCESSOR_COUNT, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add product key special item
        Call Add(CreateSpecialItem(
           "Product Key",
           "The current product key in use.",
           genmSpecialItems.PRODUCT_KEY,
           genmSpecialItemsCategory.SPCAT_APPLICATION,
           "",
           strItemKey), strItemKey)

        ' Add current project directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Project Directory", _
           "The current Project's folder location.", _
           genmSpecialItems.PROJECT_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current project file special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Project File", _
           "The current Project's file name.", _
           genmSpecialItems.PROJECT_FILE, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current project name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Project Name", _
           "The name of the current Project.", _
           genmSpecialItems.PROJECT_NAME, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current project path special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Project Path", _
           "The current Project's full file path.", _
           genmSpecialItems.PROJECT_PATH, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add quarter number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Quarter", _
           "Current quarter.", _
           genmSpecialItems.QUARTER_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add quarter month number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Quarter Month", _
           "Current month number in the quarter.", _
           genmSpecialItems.QUARTER_MONTH_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add quarter week number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Quarter Week", _
           "Current week number in the quarter.", _
           genmSpecialItems.QUARTER_WEEK_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random alphanumeric character special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Alphanumeric", _
           "A random uppercase or lowercase alphanumeric character (A-Z, a-z, 0-9).", _
           genmSpecialItems.RANDOM_ALPHANUMERIC_RANDOM, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random lowercase alphanumeric character special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Alphanumeric (Lower)", _
           "A random lowercase alphanumeric character (a-z, 0-9).", _
           genmSpecialItems.RANDOM_ALPHANUMERIC_LOWER, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random uppercase alphanumeric character special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Alphanumeric (Upper)", _
           "A random uppercase alphanumeric character (A-Z, 0-9).", _
           genmSpecialItems.RANDOM_ALPHANUMERIC_UPPER, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random First Name", _
           "A random male or female first name.", _
           genmSpecialItems.RANDOM_FIRST_NAME,
           genmSpecialItemsCategory.SPCAT_GENERATORS,
           "",
           strItemKey
        ), strItemKey)

        ' Add random female name special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Random First Name (Female)",
           "A random female first name.",
           genmSpecialItems.RANDOM_FIRST_NAME_FEMALE,
           genmSpecialItemsCategory.SPCAT_GENERATORS,
           "",
           strItemKey), strItemKey)

        ' Add random male name special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Random First Name (Male)",
           "A random male first name.",
           genmSpecialItems.RANDOM_FIRST_NAME_MALE,
           genmSpecialItemsCategory.SPCAT_GENERATORS,
           "",
           strItemKey), strItemKey)

        ' Add random gender special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Random Gender",
           "A random gender.",
           genmSpecialItems.RANDOM_GENDER,
           genmSpecialItemsCategory.SPCAT_GENERATORS,
           "",
           strItemKey), strItemKey)

        ' Add random gender abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Random Gender Abbreviation",
           "A random gender abbreviation.",
           genmSpecialItems.RANDOM_GENDER_ABBREV,
           genmSpecialItemsCategory.SPCAT_GENERATORS,
           "",
           strItemKey), strItemKey)

        ' Add random last name special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Random Last Name",
           "A random last name.",
           genmSpecialItems.RANDOM_LAST_NAME,
           genmSpecialItemsCategory.SPCAT_GENERATORS,
           "",
           strItemKey), strItemKey)

        ' Add random letter special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Letter", _
           "A random uppercase or lowercase letter (A-Z, a-z).", _
           genmSpecialItems.RANDOM_LETTER_RANDOM, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random lowercase letter special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Letter (Lower)", _
           "A random lowercase letter (a-z).", _
           genmSpecialItems.RANDOM_LETTER_LOWER, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random uppercase letter special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Letter (Upper)", _
           "A random uppercase letter (A-Z).", _
           genmSpecialItems.RANDOM_LETTER_UPPER, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (0 to 9)", _
           "A random 1-digit number, including zero.", _
           genmSpecialItems.RAND_NUM_0TO9, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (0 to 99)", _
           "A random number up to 2 digits, including zero.", _
           genmSpecialItems.RAND_NUM_0TO99, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (0 to 999)", _
           "A random number up to 3 digits, including zero.", _
           genmSpecialItems.RAND_NUM_0TO999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (0 to 9999)", _
           "A random number up to 4 digits, including zero.", _
           genmSpecialItems.RAND_NUM_0TO9999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (0 to 99999)", _
           "A random number up to 5 digits, including zero.", _
           genmSpecialItems.RAND_NUM_0TO99999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (1 to 9)", _
           "A random 1-digit number, excluding zero.", _
           genmSpecialItems.RAND_NUM_1TO9, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (1 to 99)", _
           "A random number up to 2 digits, excluding zero.", _
           genmSpecialItems.RAND_NUM_1TO99, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (1 to 999)", _
           "A random number up to 3 digits, excluding zero.", _
           genmSpecialItems.RAND_NUM_1TO999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (1 to 9999)", _
           "A random number up to 4 digits, excluding zero.", _
           genmSpecialItems.RAND_NUM_1TO9999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (1 to 99999)", _
           "A random number up to 5 digits, excluding zero.", _
           genmSpecialItems.RAND_NUM_1TO99999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (10 to 99)", _
           "A random 2-digit number.", _
           genmSpecialItems.RAND_NUM_10TO99, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (100 to 999)", _
           "A random 3-digit number.", _
           genmSpecialItems.RAND_NUM_100TO999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (1000 to 9999)", _
           "A random 4-digit number.", _
           genmSpecialItems.RAND_NUM_1000TO9999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random Number (10000 to 99999)", _
           "A random 5-digit number.", _
           genmSpecialItems.RAND_NUM_10000TO99999, _
           genmSpecialItemsCategory.SPCAT_GENERATORS, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add random ssn special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Random SSN", _
           "A random social security number.", _
           genmSpecialItems.RANDOM_SOCIAL_SECURITY,
           genmSpecialItemsCategory.SPCAT_GENERATORS,
           "",
           strItemKey
        ), strItemKey)

        ' Add recent directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Recent Directory", _
           "The Windows user's Recent Documents directory.", _
           genmSpecialItems.RECENT_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add records remaining special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Records Remaining", _
           "The number of remaining records in the current database.", _
           genmSpecialItems.RECORDS_REMAINING, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add run speed special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Run Speed", _
           "The current run speed setting (0-11).", _
           genmSpecialItems.RUN_SPEED, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add script project directory special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Script Project Directory",
           "The current Script Project's folder location.",
           genmSpecialItems.SCRIPT_PROJECT_DIRECTORY,
           genmSpecialItemsCategory.SPCAT_SCRIPT, 
           "", 
           strItemKey), strItemKey)

        ' Add script project file special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Script Project File",
           "The current Script Project's file name.",
           genmSpecialItems.SCRIPT_PROJECT_FILE,
           genmSpecialItemsCategory.SPCAT_SCRIPT,
           "",
           strItemKey), strItemKey)

        ' Add script project name special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Script Project Name",
           "The name of the current Script Project.",
           genmSpecialItems.SCRIPT_PROJECT_NAME,
           genmSpecialItemsCategory.SPCAT_SCRIPT, 
           "",
           strItemKey), strItemKey)

        ' Add script project path special item
        ' to application items collection
        Call Add(CreateSpecialItem(
           "Script Project Path",
           "The current Script Project's full file path.",
           genmSpecialItems.SCRIPT_PROJECT_PATH,
           genmSpecialItemsCategory.SPCAT_SCRIPT, 
           "",
           strItemKey), strItemKey)

        ' Add second number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Second", _
           "Current second.", _
           genmSpecialItems.SECOND_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add second number (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Second (Zero-Filled)", _
           "Current second, zero-filled.", _
           genmSpecialItems.SECOND_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add session ID special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Session ID", _
           "The Session ID identifying this session.", _
           genmSpecialItems.SESSION_ID,
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add session start time special item
        Call Add(CreateSpecialItem( _
           "Session Start Time", _
           "The time this application session started.", _
           genmSpecialItems.SESSION_START_TIME,
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add Start Menu directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Start Menu Directory", _
           "The Windows user's Start Menu directory.", _
           genmSpecialItems.START_MENU_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add startup directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Startup Directory", _
           "The Windows user's Startup directory.", _
           genmSpecialItems.STARTUP_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add startup task name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Startup Task Name", _
           "The name of the current Startup Task.", _
           genmSpecialItems.STARTUP_TASK_NAME, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add support email special item
        Call Add(CreateSpecialItem( _
           "Support Email", _
           "The product support email address.", _
           genmSpecialItems.SUPPORT_EMAIL,
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add support phone special item
        Call Add(CreateSpecialItem( _
           "Support Phone", _
           "The product support phone number.", _
           genmSpecialItems.SUPPORT_PHONE,
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add support website special item
        Call Add(CreateSpecialItem( _
           "Support Website", _
           "The product support website address.", _
           genmSpecialItems.SUPPORT_WEBSITE,
           genmSpecialItemsCategory.SPCAT_APPLICATION, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add system directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "System Directory", _
           "The Windows System directory.", _
           genmSpecialItems.SYSTEM_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add temp directory special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Temp Directory", _
           "The Windows Temporary directory.", _
           genmSpecialItems.TEMP_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add time special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Time", _
           "Current time.", _
           genmSpecialItems.TIME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add time (military) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Time (Military)", _
           "Current military time.", _
           genmSpecialItems.TIME_MILITARY, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)
        
        ' Add tomorrow number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Tomorrow", _
           "Tomorrow's day number.", _
           genmSpecialItems.TOMORROW_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add tomorrow number (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Tomorrow (Zero-Filled)", _
           "Tomorrow's day number, zero-filled.", _
           genmSpecialItems.TOMORROW_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add tomorrow number abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Tomorrow Abbreviation", _
           "Tomorrow's day abbreviation.", _
           genmSpecialItems.TOMORROW_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add tomorrow date special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Tomorrow Date", _
           "Tomorrow's date.", _
           genmSpecialItems.TOMORROW_DATE, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add tomorrow week day number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Tomorrow Day of Week", _
           "Tomorrow's week day number.", _
           genmSpecialItems.TOMORROW_WEEK_DAY_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add tomorrow day name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Tomorrow Name", _
           "Tomorrow's day name.", _
           genmSpecialItems.TOMORROW_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add total marked records special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Total Marked Records", _
           "The total number of marked records in the current database.", _
           genmSpecialItems.TOTAL_MARKED_RECORDS, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add total records special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Total Records", _
           "The total number of records in the current database.", _
           genmSpecialItems.TOTAL_RECORDS, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add total unmarked records special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Total Unmarked Records", _
           "The total number of unmarked records in the current database.", _
           genmSpecialItems.TOTAL_UNMARKED_RECORDS, _
           genmSpecialItemsCategory.SPCAT_PROJECT, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current windows clipboard value special item to application items collection
        Call Add(CreateSpecialItem( _
           "Windows Clipboard Value", _
           "The current Windows clipboard value.", _
           genmSpecialItems.WIN_CLIPBOARD_VALUE, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add Windows directory special item to application items collection
        Call Add(CreateSpecialItem( _
           "Windows Directory", _
           "The Windows directory.", _
           genmSpecialItems.WINDOWS_DIRECTORY, _
           genmSpecialItemsCategory.SPCAT_OS_FOLDER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current windows username special item to application items collection
        Call Add(CreateSpecialItem( _
           "Windows Username", _
           "The current Windows username.", _
           genmSpecialItems.WIN_USERNAME, _
           genmSpecialItemsCategory.SPCAT_COMPUTER, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current year special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Year", _
           "Current year.", _
           genmSpecialItems.YEAR_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current year abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Year Abbreviation", _
           "Current year abbreviation.", _
           genmSpecialItems.YEAR_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add current year half special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Year Half", _
           "Current half of the year (1-2).", _
           genmSpecialItems.YEAR_HALF,
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add year total days special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Year Total Days", _
           "Total days in the current year.", _
           genmSpecialItems.YEAR_TOTAL_DAYS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add year total full weeks special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Year Total Full Weeks", _
           "Total full weeks in the current year.", _
           genmSpecialItems.YEAR_TOTAL_FULL_WEEKS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add year total weeks special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Year Total Weeks", _
           "Total weeks in the current year.", _
           genmSpecialItems.YEAR_TOTAL_WEEKS, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add year week number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Year Week", _
           "Current week number in the year.", _
           genmSpecialItems.YEAR_WEEK, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add yesterday number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Yesterday", _
           "Yesterday's day number.", _
           genmSpecialItems.YESTERDAY_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add yesterday number (zero-filled) special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Yesterday (Zero-Filled)", _
           "Yesterday's day number, zero-filled.", _
           genmSpecialItems.YESTERDAY_NUMBER_ZF, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add yesterday number abbreviation special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Yesterday Abbreviation", _
           "Yesterday's day abbreviation.", _
           genmSpecialItems.YESTERDAY_NUMBER_ABBREV, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add yesterday date special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Yesterday Date", _
           "Yesterday's date.", _
           genmSpecialItems.YESTERDAY_DATE, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add yesterday week day number special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Yesterday Day of Week", _
           "Yesterday's week day number.", _
           genmSpecialItems.YESTERDAY_WEEK_DAY_NUMBER, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)

        ' Add yesterday day name special item
        ' to application items collection
        Call Add(CreateSpecialItem( _
           "Yesterday Name", _
           "Yesterday's day name.", _
           genmSpecialItems.YESTERDAY_NAME, _
           genmSpecialItemsCategory.SPCAT_DATETIME, _
           "", _
           strItemKey _
        ), strItemKey)
        ' Leaves before the label. Without this, control would fall into ERR_HANDLER, and Resume
        ' Next there would fail because no error is active.
        Exit Sub

' An error in one entry skips only the statement that raised it. Setup then goes on with the
' entries that follow.
ERR_HANDLER:
        Resume Next
    End Sub

    '''''''''''
    ' EVENTS

    Public Event FTNotify(ByVal strMsg As String)
    ''' <summary>
    ''' Part of the COM event interface generated by ComClass. Handlers receive the message, title,
    ''' error number and flags by value.
    ''' </summary>
    Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
    ''' <summary>
    ''' btnResponse is ByRef, so a handler can set the answer and the code that raised the event
    ''' reads it back after RaiseEvent. btnDefault is passed by value and changes to it are not
    ''' seen.
    ''' </summary>
    Public Event FTQuery(ByVal strMsg As String, ByVal strMsgTitle As String, ByRef btnResponse As GalvoTra.genmMsgBoxResult, ByVal btnDefault As GalvoTra.genmMsgBoxResult)

End Class
