Imports DAO
Imports GalvoTra.genmProfileType
Imports System.DirectoryServices
Imports GalvoTra.genmUserPropertyType
Imports GalvoTra.genmProduct

<ComClass()> _
Public Class CAppSecurity
#Region "Member Variables"

	Private Const mstrSTART_TAG As String = "<AccessCode>"
	Private Const mstrEND_TAG As String = "<\AccessCode>"

	Private mobjCore As CCore
	Private mobjFTWin32 As FTWin32.CWin32Helper
	Private mstrDatabasePath As String

#End Region
	Public WriteOnly Property Core() As CCore
		Set(ByVal Value As CCore)
			mobjCore = Value

		End Set
	End Property
	Public Property DatabasePath() As String
		Get
			DatabasePath = mstrDatabasePath
		End Get
		Set(ByVal Value As String)
			mstrDatabasePath = Value

		End Set
	End Property
	Public Sub New()
		MyBase.New()

		Try
			mobjFTWin32 = New FTWin32.CWin32Helper
		Catch ex As Exception
			Throw

		End Try

	End Sub
	Public Function AddUser(ByVal venmProfileType As GalvoTra.genmProfileType, ByVal strUsername As String, ByVal strPassword As String, ByVal venmUserAccessLevel As GalvoTra.genmUserAccessLevel, ByVal blnDisabled As Boolean, ByVal blnLocked As Boolean, ByVal blnSystemAccount As Boolean, ByVal blnMustChangePW As Boolean, ByVal blnCannotChangePW As Boolean, Optional ByRef blnUsernameAlreadyExists As Boolean = False, Optional ByRef objDatabase As Database = Nothing) As Boolean
		'Purpose: Adds a user account to the specified Current Risk Matrix Types database
		'            and adds the necessary entries to the current risk matrix Security database.
		'Inputs:    strUsername - in the case of a user, fully qualified NT username.  In
		'                                       the case of a group, fully qualified group name.
		'                         strPassword - password in clear text
		'                         venmProfileType - For Current Risk Matrix 3, may be either User or GroupProfileType
		'                         venmUserAccessLevel - user access level
		'                         blnDisabled - indicates whether the account is disabled
		'                         blnLocked - indicates whether the account is locked
		'Outputs:   blnUsernameAlreadyExists - set to True if the specified username already exists
		'Return:     True if successful.
		On Error GoTo ErrorHandler

		Dim blnSuccess As Boolean
		Dim objRecordset As Recordset
		Dim objProfileIDRecordset As Recordset
		Dim strSQL As String
		Dim strAccessCode As String
		Dim lngProfileID As Long
		Dim strUserGUID As String
		Dim strRecentDocPathsGUID As String
		Dim strDefaultPrefsPath As String = String.Empty
		Dim blnIsOpenDatabase As Boolean = False
		Dim objGenericAccessDatabase As New CGeneric_AccessDatabase

		'ensure success flag is set to false
		blnSuccess = False

		'convert the username to lowercase
		strUsername = strUsername.ToLower

		'open the Configuration database in the data path
		If objDatabase Is Nothing Then
			objDatabase = objGenericAccessDatabase.OpenAccessDatabase(mstrDatabasePath, False, True, gstrCORE_DB_PASSWORD, True)
		Else
			'flag that the database was already open and passed to us
			blnIsOpenDatabase = True
		End If

		'check for existing user account in the specified database
		strSQL = "SELECT Username FROM Profiles WHERE Username = '" & Replace(strUsername, "'", "''") & "' AND (ProfileType = " & CStr(venmProfileType) & " OR ProfileType = " & CStr(0) & ")"
		objRecordset = objDatabase.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)

		If Not objRecordset Is Nothing Then
			With objRecordset
				If Not .EOF Then .MoveLast()
				If .RecordCount > 0 Then
					'user already exists
					blnUsernameAlreadyExists = True
					GoTo TidyAndExit
				End If
			End With
		End If

		'generate IDs
		strUserGUID = System.Guid.NewGuid().ToString().ToUpper()
		strRecentDocPathsGUID = System.Guid.NewGuid().ToString().ToUpper()

		'generate the access code
		strAccessCode = GenerateAccessCode(venmProfileType, strUsername, False, strPassword, venmUserAccessLevel, blnDisabled, blnLocked, strUserGUID, strRecentDocPathsGUID, blnSystemAccount, blnMustChangePW, blnCannotChangePW)

		'add the profile record
		strSQL = "INSERT INTO Profiles (Username, ProfileType, AccessCode) VALUES ('" & Replace(strUsername, "'", "''") & "', " & CStr(venmProfileType) & ", '" & Replace(strAccessCode, "'", "''") & "')"
		objDatabase.Execute(strSQL)

		'get the profile ID
		strSQL = "SELECT ProfileID FROM Profiles WHERE Username = '" & Replace(strUsername, "'", "''") & "' AND ProfileType = " & CStr(venmProfileType) & " AND AccessCode = '" & Replace(strAccessCode, "'", "''") & "'"
		objProfileIDRecordset = objDatabase.OpenRecordset(strSQL)

		If Not objProfileIDRecordset Is Nothing Then
			With objProfileIDRecordset
				If Not .BOF Then .MoveFirst()
				lngProfileID = CLng(.Fields("ProfileID").Value)
			End With
		End If

		'close the recordset
		If Not objProfileIDRecordset Is Nothing Then
			objProfileIDRecordset.Close()
			objProfileIDRecordset = Nothing
		End If

		'write a prefs record with the current configuration settings
		'default file folder for all filters...
		strDefaultPrefsPath = mobjFTWin32.GetDefaultPrefsPath("", False)
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.CRM, 3501, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.CRM, 3502, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.CRM, 3503, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.CRM, 3504, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.CRM, 3505, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit

		'these prefs are stored with the main product ID
		'NOTE: this 1504 pref does not belong in the user prefs, but this is how prior versions
		'      of CRM stored it and so this is how it gets retrieved
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.CRM, 1504, CStr(mobjFTWin32.VersionMajor) & "." & CStr(mobjFTWin32.VersionMinor) & "." & CStr(mobjFTWin32.VersionRevision), objDatabase) Then GoTo TidyAndExit

		'5 previews
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.PTP1828, 1, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.PTP1828, 2, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.PTP1828, 3, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.PTP1828, 4, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit
		If Not WriteUserStringPref(CInt(lngProfileID), GalvoTra.genmProduct.PTP1828, 5, strDefaultPrefsPath, objDatabase) Then GoTo TidyAndExit

		'successful
		blnSuccess = True

TidyAndExit:
		On Error Resume Next

		If Not objRecordset Is Nothing Then
			objRecordset.Close()
			objRecordset = Nothing
		End If

		If blnIsOpenDatabase = False Then
			If Not objDatabase Is Nothing Then
				objDatabase.Close()
				objDatabase = Nothing
			End If
		End If

		objGenericAccessDatabase = Nothing

		'return result
		AddUser = blnSuccess

		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		GoTo TidyAndExit

	End Function
	Public Function ChangePassword(ByVal intProfileID As Integer, ByVal intParentWindowHandle As Integer) As Boolean
		'Purpose:   Displays a change password screen.
		'Inputs:    intProfileID - ID of the profile
		'               intParentWindowHandle - ID of the window on which to center the prompt
		'Return:    True if successful

		On Error GoTo ErrorHandler

		Dim blnSuccess As Boolean
		Dim objConvertParent As CGeneric_Convert_IWin32WindowFromInt
		Dim objfrmChangePassword As frmChangePassword = Nothing
		Dim strUserName As String = ""
		Dim venmProfileType As GalvoTra.genmProfileType = -1
		Dim strPassword As String = ""
		Dim venmUserAccessLevel As GalvoTra.genmUserAccessLevel = 0
		Dim strUserGUID As String = ""
		Dim strRecentDocPathsGUID As String = ""
		Dim blnDisabled As Boolean
		Dim blnLocked As Boolean
		Dim blnSystemAccount As Boolean
		Dim blnMustChangePW As Boolean
		Dim blnCannotChangePW As Boolean

		'ensure success flag is set to false
		blnSuccess = False

		'attempt to read the user's properties
		If ReadUserProfile(CInt(intProfileID), strUserName, venmProfileType, False, strPassword, venmUserAccessLevel, strUserGUID, strRecentDocPathsGUID, blnDisabled, blnLocked, blnSystemAccount, blnMustChangePW, blnCannotChangePW) = True Then
			'show the form
			objfrmChangePassword = New frmChangePassword
			With objfrmChangePassword
				.OrigPassword = strPassword

				objConvertParent = New CGeneric_Convert_IWin32WindowFromInt(CInt(intParentWindowHandle))

				If .ShowDialog(objConvertParent) = Windows.Forms.DialogResult.OK Then
					'make the change
					If UpdateUserAccessCode(intProfileID, venmProfileType, strUserName, .NewPassword, venmUserAccessLevel, blnDisabled, blnLocked, strUserGUID, strRecentDocPathsGUID, blnSystemAccount, blnMustChangePW, blnCannotChangePW) = True Then
						'this procedure succeeded
						blnSuccess = True

						MsgBox("The password has been changed successfully.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Success")
					End If
				Else
					'user pressed cancel
				End If
			End With
		End If

TidyAndExit:
		On Error Resume Next

		'free parent window object
		objConvertParent = Nothing

		If Not objfrmChangePassword Is Nothing Then
			objfrmChangePassword.Close()
			objfrmChangePassword.Dispose()
			objfrmChangePassword = Nothing
		End If

		'return result
		ChangePassword = blnSuccess
		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

	End Function
	Public Function DeleteUser(ByVal strUsernameToDelete As String, ByVal intProfileIDToDelete As Integer, ByVal strCurrentUsername As String, ByVal intCurrentUserProfileID As Integer, ByVal venmProfileType As GalvoTra.genmProfileType, Optional ByRef objDatabase As Database = Nothing, Optional ByVal blnSurpressConfirmPrompts As Boolean = False, Optional ByVal blnBypassSystemAccountProtection As Boolean = False, Optional ByVal blnIncludeInHistoryLog As Boolean = True) As Boolean
		'Purpose:   This function deletes the specified user from the specified CRM database.
		'Inputs:    strUsernameToDelete - fully qualified username to be deleted (may be a username or group name)
		'               intProfileIDToDelete - (OPTIONAL IF strUsernameToDelete is passed) if passed, basis the deletion
		'                                                        on the intProfileID rather than strUsernameToDelete.
		'                                                       NOTE:   can only be used in CRM to delete users (or groups) - not
		'                                                                   to delete access code in a personal config database
		'               strCurrentUsername - current user
		'               intCurrentUserProfileID - profile ID of the current user
		'               venmProfileType - indicates whether the profile being deleted is a user or group
		'               objDatabase - if used by the calling procedure, an open DB ADO connection
		'                                     may be provided.  This allows deletion of users from the selected database without
		'                                     asking the user to verify that it is the desired database.
		'               blnSurpressConfirmPrompts - if True, suppresses user confirmation dialogs.
		'               blnBypassSystemAccountProtection - if True, suppresses protection on system accounts while deleting the account
		'Outputs:   objDatabase - Set to nothing if the current config database was deleted.
		'Return:     True if successful.
		On Error GoTo ErrorHandler

		Dim blnSuccess As Boolean
		Dim blnIsOpenDatabase As Boolean = False
		Dim objGenericAccessDatabase As New CGeneric_AccessDatabase
		Dim objRecordset As Recordset
		Dim blnSystemAccount As Boolean
		Dim strSQL As String
		Dim strEncryptedAccessCode As String
		Dim venmUserAccessLevel As GalvoTra.genmUserAccessLevel

		'ensure success flag is set to false
		blnSuccess = False

		'open the Configuration database in the data path if one wasn't passed
		If objDatabase Is Nothing Then
			objDatabase = objGenericAccessDatabase.OpenAccessDatabase(mstrDatabasePath, False, True, gstrCORE_DB_PASSWORD, True)
		Else
			'flag that the database was already open and passed to us
			blnIsOpenDatabase = True
		End If

		'get the user's profile ID from the user name if the profile ID wasn't passed
		If intProfileIDToDelete <= 0 Then
			strSQL = "SELECT ProfileID FROM Profiles WHERE Username = '" & Replace(strUsernameToDelete, "'", "''") & "' AND ProfileType = " & CStr(venmProfileType)
			objRecordset = objDatabase.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)

			If objRecordset Is Nothing = True Then
				MsgBox("Unable to delete the user.  An error occurred.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Error")

				GoTo TidyAndExit
			Else
				With objRecordset
					If Not .EOF Then .MoveLast()
					If .RecordCount < 1 Then
						MsgBox("Unable to delete the user.  An error occurred.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Error")

						GoTo TidyAndExit
					End If

					If Not .BOF Then .MoveFirst()

					'save the profile ID
					intProfileIDToDelete = CInt(.Fields("ProfileID").Value)
				End With

				objRecordset.Close()
				objRecordset = Nothing
			End If
		End If

		'read the access code to check for a system account
		strSQL = "SELECT AccessCode FROM Profiles WHERE ProfileID = " & CStr(intProfileIDToDelete)
		objRecordset = objDatabase.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)

		If Not objRecordset Is Nothing Then
			With objRecordset
				If Not .EOF Then .MoveLast()
				If .RecordCount > 0 Then
					strEncryptedAccessCode = .Fields("AccessCode").Value.ToString()

					If TranslateAccessCode(strEncryptedAccessCode, strUsernameToDelete, venmProfileType, False, , venmUserAccessLevel, , , , , blnSystemAccount) = True Then

						If blnSystemAccount = True And blnBypassSystemAccountProtection = False Then
							MsgBox("Unable to delete '" & strUsernameToDelete & "' because it is a system account.", MsgBoxStyle.Exclamation, "Delete User")

							GoTo TidyAndExit
						End If
					End If
				End If
			End With
		End If

		If intCurrentUserProfileID = intProfileIDToDelete Then
			MsgBox("Unable to delete '" & strUsernameToDelete & "' because you are currently logged in with that account.", MsgBoxStyle.Exclamation, "Warning")

			GoTo TidyAndExit
		End If

		If blnSurpressConfirmPrompts = False Then
			If MsgBox("Are you sure you would like to permanently delete '" & strUsernameToDelete & "'?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Delete User") <> MsgBoxResult.Yes Then
				GoTo TidyAndExit
			End If
		End If

		'delete records from the profiles table
		strSQL = "DELETE FROM Profiles WHERE ProfileID = " & CStr(intProfileIDToDelete)
		objDatabase.Execute(strSQL)

		'delete records from the user prefs table that match the user
		strSQL = "DELETE FROM LEUserPrefs WHERE ProfileID = " & CStr(intProfileIDToDelete)
		objDatabase.Execute(strSQL)

		'delete records from the Bands table
		strSQL = "DELETE FROM LEBands WHERE ProfileID = " & CStr(intProfileIDToDelete)
		objDatabase.Execute(strSQL)

		'delete records from the EmulatorKeys table that match the user
		strSQL = "DELETE FROM LEEmulatorKeys WHERE ProfileID = " & CStr(intProfileIDToDelete)
		objDatabase.Execute(strSQL)

		'delete records from the LEFilters table that match the user
		strSQL = "DELETE FROM LEFilters WHERE ProfileID = " & CStr(intProfileIDToDelete)
		objDatabase.Execute(strSQL)

		'delete records from the TextStrings table that match the user
		strSQL = "DELETE FROM LETextStrings WHERE ProfileID = " & CStr(intProfileIDToDelete)
		objDatabase.Execute(strSQL)

		'delete records from the Template Toolbars table that match the user
		strSQL = "DELETE FROM LEToolbars WHERE ProfileID = " & CStr(intProfileIDToDelete)
		objDatabase.Execute(strSQL)

		'log deletion of the user or group account into the history log
		If blnIncludeInHistoryLog Then
			With mobjCore.HistoryLogger
				If venmProfileType = GalvoTra.genmProfileType.GroupProfileType Then
					.LogHistory(GalvoTra.genmHistoryEventID.UserGroupDeleted, "", "", "", strUsernameToDelete, "", "", UserAccessLevelNameFromType(venmUserAccessLevel), "", "", False, "", False, "", 0)
				Else
					.LogHistory(GalvoTra.genmHistoryEventID.UserAccountDeleted, "", "", "", strUsernameToDelete, "", "", UserAccessLevelNameFromType(venmUserAccessLevel), "", "", False, "", False, "", 0)
				End If
			End With
		End If

		'success
		blnSuccess = True

TidyAndExit:
		On Error Resume Next

		If Not objRecordset Is Nothing Then
			objRecordset.Close()
			objRecordset = Nothing
		End If

		If blnIsOpenDatabase = False Then
			If Not objDatabase Is Nothing Then
				objDatabase.Close()
				objDatabase = Nothing
			End If
		End If

		If Not objGenericAccessDatabase Is Nothing Then
			objGenericAccessDatabase = Nothing
		End If

		'return result
		DeleteUser = blnSuccess

		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		GoTo TidyAndExit

	End Function
	Public Function EditUser(ByVal intProfileIDToEdit As Integer, ByVal intProfileIDOfModifyingUser As Integer) As Boolean
		'    INPUTS:       intProfileIDToEdit.  This specifies the ProfileID of the user to be edited.
		'                         intProfileIDOfModifyingUser.  This specifies the ProfileID of the user issuing
		'                     the modification.
		Dim objForm As frmUser
		Dim blnSuccess As Boolean

		objForm = New frmUser

		On Error GoTo ErrorHandler

		With objForm
			.AppSecurity = Me
			.FormMode = GalvoTra.genmFormMode.EditMode
			.ProfileIDToEdit = intProfileIDToEdit
			.ProfileIDOfModifyingUser = intProfileIDOfModifyingUser
			.ShowDialog()

			If Not objForm Is Nothing Then
				blnSuccess = .WorkResult
			End If

		End With

TidyAndExit:
		On Error Resume Next

		If Not objForm Is Nothing Then
			objForm.Close()
			objForm.Dispose()
			objForm = Nothing
		End If

		'return value
		Return blnSuccess

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

	End Function
	Public Function GenerateAccessCode(ByVal venmProfileType As GalvoTra.genmProfileType, ByVal strUsernameOrGroupName As String, ByVal blnGroup As Boolean, ByVal strPassword As String, ByVal venmUserAccessLevel As GalvoTra.genmUserAccessLevel, ByVal blnDisabled As Boolean, ByVal blnLocked As Boolean, ByVal strUserGUID As String, ByVal strRecentDocPathsGUID As String, ByVal blnSystemAccount As Boolean, ByVal blnMustChangePW As Boolean, ByVal blnCannotChangePW As Boolean) As String
		'Purpose:   Generates an encrypted access code based on the specified paramters.
		'Inputs:    venmProfileType - system or user
		'            strUsernameOrGroupName - in the case of a user, fully qualified NT username.  In
		'                                                  the case of a group, fully qualified group name.
		'                        blnGroup - indicates whether the code is for a group as opposed to a user
		'                        strPassword - password in clear text
		'                        venmUserAccessLevel - user access level
		'                        Disabled, Locked - self-explanatory
		'                        strUserGUID - GUID associated with a PTP-LE user or group
		'                        strRecentDocPathsGUID - GUID associated with a PTP-LE user or group for recent gocuments list
		'                           blnSystemAccount - Flags this account as a system account
		'                        blnMustChangePW, blnCannotChangePW - Self-explanatory
		Dim strAccessCode As String

		On Error GoTo ErrorHandler

		'define the unencrypted access code
		strAccessCode = mstrSTART_TAG         'starting tag
		strAccessCode = strAccessCode & CStr(venmProfileType).PadLeft(2, "0")          'profile type
		strAccessCode = strAccessCode & Len(strUsernameOrGroupName).ToString().PadLeft(2, "0")       'username length
		strAccessCode = strAccessCode & strUsernameOrGroupName              'username
		strAccessCode = strAccessCode & Len(strPassword).ToString().PadLeft(2, "0")       'password length
		strAccessCode = strAccessCode & strPassword              'password
		strAccessCode = strAccessCode & IIf(blnGroup = True, "G", "U").ToString()         'group/user flag
		strAccessCode = strAccessCode & CInt(venmUserAccessLevel).ToString().PadLeft(2, "0")        'access level
		strAccessCode = strAccessCode & Len(strUserGUID).ToString().PadLeft(2, "0")       'User GUID Length
		strAccessCode = strAccessCode & strUserGUID                  'User GUID
		strAccessCode = strAccessCode & Len(strRecentDocPathsGUID).ToString().PadLeft(2, "0")       'Recent Docs GUID Length
		strAccessCode = strAccessCode & strRecentDocPathsGUID                  'Recent Docs GUID
		strAccessCode = strAccessCode & IIf(blnDisabled = True, "Y", "N").ToString()
		strAccessCode = strAccessCode & IIf(blnLocked = True, "Y", "N").ToString()
		strAccessCode = strAccessCode & IIf(blnSystemAccount = True, "Y", "N").ToString()  'System Account flag
		strAccessCode = strAccessCode & IIf(blnMustChangePW = True, "Y", "N").ToString()
		strAccessCode = strAccessCode & IIf(blnCannotChangePW = True, "Y", "N").ToString()
		strAccessCode = strAccessCode & mstrEND_TAG           'end tag

		'create the encryption object
		Dim objEncLow As New FTEncryption.CEncryption()

		'encrypt the access code
		strAccessCode = objEncLow.Encrypt(strAccessCode)

		objEncLow = Nothing

		'return the encrypted access code
		Return strAccessCode

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Throw New System.InvalidOperationException("The access code could not be generated.")

	End Function
	Public Function GetProfileIDFromUsername(ByVal strFTConfigDBPath As String, ByVal strUsername As String) As Integer
		'Purpose:   Returns the user's profile ID, which is used to customize a CRM configuration
		'Inputs:    strFTConfigDBPath - fully qualified CRM User Database path
		'               strUsername - fully qualified NT username
		'Return:    The user's ProfileID if successful or 0 otherwise

		Dim objDatabase As Database
		Dim objRecordset As Recordset = Nothing
		Dim intProfileID As Integer
		Dim strSQL As String
		Dim objGenericAccessDatabase As New CGeneric_AccessDatabase

		On Error GoTo ErrorHandler

		'ensure result is initialized
		GetProfileIDFromUsername = 0

		objDatabase = objGenericAccessDatabase.OpenAccessDatabase(strFTConfigDBPath, False, True, gstrCORE_DB_PASSWORD, True)

		'check to see if the user has a record in the database
		strSQL = "SELECT ProfileID FROM Profiles WHERE Username = '" & Replace(strUsername, "'", "''") & "'"
		objRecordset = objDatabase.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)
		If Not objRecordset Is Nothing Then
			With objRecordset
				'goto the last record
				If Not .EOF Then .MoveLast()

				If .RecordCount > 0 Then
					'goto the first record
					If Not .BOF Then .MoveFirst()
					intProfileID = CInt(.Fields("ProfileID").Value)
				End If

				.Close()
				objRecordset = Nothing
			End With
		End If

		'return the result
		GetProfileIDFromUsername = intProfileID

		GoTo TidyAndExit

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

TidyAndExit:
		On Error Resume Next

		If Not objDatabase Is Nothing Then
			objDatabase.Close()
			objDatabase = Nothing
		End If

		If Not objRecordset Is Nothing Then
			objRecordset.Close()
			objRecordset = Nothing
		End If

		Exit Function
	End Function
	Public Function GetProfileType(ByVal strDatabasePath As String, ByVal intProfileID As Integer) As GalvoTra.genmProfileType
		Dim strSQL As String
		Dim objRecordset As Recordset = Nothing
		Dim objADOConnection As Database = Nothing
		Dim strProfileUsername As String
		Dim strProfileAccessCode As String = Nothing

		On Error GoTo ErrorHandler

		Dim intProfileID_Retrieved As GalvoTra.genmProfileType = -1
		Dim objGenericAccessDatabase As New CGeneric_AccessDatabase

		'get the user's profile
		strSQL = "SELECT *  FROM Profiles WHERE ProfileID = " & CStr(intProfileID)
		objADOConnection = objGenericAccessDatabase.OpenAccessDatabase(strDatabasePath, False, True, gstrCORE_DB_PASSWORD, True)
		objRecordset = objADOConnection.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)

		If Not objRecordset Is Nothing Then
			With objRecordset
				'goto the last record
				If Not .EOF Then .MoveLast()

				'are there any records?
				If .RecordCount > 0 Then
					'goto the first record
					If Not .BOF Then .MoveFirst()

					strProfileUsername = .Fields("Username").Value.ToString()
					strProfileAccessCode = .Fields("AccessCode").Value.ToString()
					intProfileID_Retrieved = CInt(.Fields("ProfileType").Value)

					If TranslateAccessCode(strProfileAccessCode, strProfileUsername, intProfileID_Retrieved, False) = False Then
						intProfileID_Retrieved = -1
					End If
				End If

				.Close()
			End With

			objRecordset = Nothing
		End If

		GetProfileType = intProfileID_Retrieved

TidyAndExit:
		On Error Resume Next

		If Not objADOConnection Is Nothing Then
			objADOConnection.Close()
			objADOConnection = Nothing
		End If

		If Not objRecordset Is Nothing Then
			objRecordset.Close()
			objRecordset = Nothing
		End If

		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

	End Function
	Public Function IsSystemAccount(ByVal strDatabasePath As String, ByVal intProfileID As Integer) As Boolean
		Dim strSQL As String
		Dim objRecordset As Recordset = Nothing
		Dim objADOConnection As Database = Nothing
		Dim strProfileUsername As String
		Dim strProfileAccessCode As String = Nothing

		On Error GoTo ErrorHandler

		Dim blnIsSystemAccount As Boolean = False
		Dim objGenericAccessDatabase As New CGeneric_AccessDatabase

		strSQL = "SELECT *  FROM Profiles WHERE ProfileID = " & CStr(intProfileID)
		objADOConnection = objGenericAccessDatabase.OpenAccessDatabase(strDatabasePath, False, True, gstrCORE_DB_PASSWORD, True)
		objRecordset = objADOConnection.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)

		If Not objRecordset Is Nothing Then
			With objRecordset
				If Not .EOF Then .MoveLast()

				If .RecordCount > 0 Then
					If Not .BOF Then .MoveFirst()

					strProfileUsername = .Fields("Username").Value.ToString()
					strProfileAccessCode = .Fields("AccessCode").Value.ToString()

					If TranslateAccessCode(strProfileAccessCode, strProfileUsername, 0, False) = True Then
						blnIsSystemAccount = True
					End If
				End If

				.Close()
			End With

			objRecordset = Nothing
		End If

		IsSystemAccount = blnIsSystemAccount

TidyAndExit:
		On Error Resume Next

		If Not objADOConnection Is Nothing Then
			objADOConnection.Close()
			objADOConnection = Nothing
		End If

		If Not objRecordset Is Nothing Then
			objRecordset.Close()
			objRecordset = Nothing
		End If

		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

	End Function
	Public Function ReadUserProfile(ByVal intProfileID As Integer, Optional ByRef strUserName As String = "", Optional ByRef venmProfileType As GalvoTra.genmProfileType = -1, Optional ByRef blnGroup As Boolean = False, Optional ByRef strPassword As String = "", Optional ByRef venmUserAccessLevel As GalvoTra.genmUserAccessLevel = 0, Optional ByRef strUserGUID As String = "", Optional ByRef strRecentDocPathsGUID As String = "", Optional ByRef blnDisabled As Boolean = False, Optional ByRef blnLocked As Boolean = False, Optional ByRef blnSystemAccount As Boolean = False, Optional ByRef blnMustChangePW As Boolean = False, Optional ByRef blnCannotChangePW As Boolean = True) As Boolean
		'Purpose:  Reads the profile in the configuration database corresponding to the specified profile ID.
		'Inputs:  intProfileID - profile ID to read
		'Outputs: strUsername - returns the fully qualified user name of the profile owner
		'           venmProfileType - returns the profile type of the profile
		'           blnGroup - flag that indicates whether the access code is for a user account or group account
		'           strPassword - returns the password option in clear text
		'           venmUserAccessLevel - returns the user access level
		'           blnDisabled - indicates whether the account is disabled or not
		'           blnLocked - indicates whether the account is locked or not
		'           (ignore the others for now)
		'Return:   True if successful

		Dim blnResult As Boolean
		Dim objDatabase As Database
		Dim objRecordset As Recordset
		Dim strSQL As String
		Dim strEncryptedAccessCode As String
		Dim objGenericAccessDatabase As CGeneric_AccessDatabase

		On Error GoTo ErrorHandler

		blnResult = False

		objDatabase = Nothing
		objRecordset = Nothing
		objGenericAccessDatabase = New CGeneric_AccessDatabase

		'open the User database in the data path
		objDatabase = objGenericAccessDatabase.OpenAccessDatabase(mstrDatabasePath, False, True, gstrCORE_DB_PASSWORD, True)

		If Not objDatabase Is Nothing Then
			'Retrieve the profile from the specified access database
			strSQL = "SELECT * FROM Profiles WHERE ProfileID = " & CStr(intProfileID)
			objRecordset = objDatabase.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)

			If Not objRecordset Is Nothing = True Then
				With objRecordset
					If Not .EOF Then .MoveLast()
					If .RecordCount > 0 Then
						If Not .BOF Then .MoveFirst()

						strUserName = .Fields("Username").Value.ToString()
						venmProfileType = CInt(.Fields("ProfileType").Value)
						strEncryptedAccessCode = .Fields("AccessCode").Value.ToString()

						If TranslateAccessCode(strEncryptedAccessCode, strUserName, venmProfileType, blnGroup, strPassword, venmUserAccessLevel, strUserGUID, strRecentDocPathsGUID, blnDisabled, blnLocked, blnSystemAccount, blnMustChangePW, blnCannotChangePW) = True Then
							blnResult = True
						Else
							MsgBox("The user account is corrupted and should be recreated.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Error")
						End If
					End If
				End With
			End If
		End If

TidyAndExit:
		On Error Resume Next

		If objRecordset Is Nothing = False Then
			objRecordset.Close()
			objRecordset = Nothing
		End If
		If objDatabase Is Nothing = False Then
			objDatabase.Close()
			objDatabase = Nothing
		End If

		objGenericAccessDatabase = Nothing

		'return result
		ReadUserProfile = blnResult
		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		GoTo TidyAndExit

	End Function
	Public Function ShowAddUserForm(ByVal venmProfileType As GalvoTra.genmProfileType) As Boolean

		Dim objForm As frmUser
		Dim blnSuccess As Boolean

		objForm = New frmUser

		On Error GoTo ErrorHandler

		With objForm
			.AppSecurity = Me
			.FormMode = GalvoTra.genmFormMode.AddMode
			.ProfileType = venmProfileType
			.ShowDialog()

			If Not objForm Is Nothing Then
				blnSuccess = .WorkResult

				If blnSuccess = True Then
					If venmProfileType = GalvoTra.genmProfileType.GroupProfileType Then
						mobjCore.HistoryLogger.LogHistory(GalvoTra.genmHistoryEventID.UserGroupCreated, "", "", "", .txtUsername.Text, "", "", .cboAccessLevel.Text, "", "", False, "", False, "", 0)
					Else
						mobjCore.HistoryLogger.LogHistory(GalvoTra.genmHistoryEventID.UserAccountCreated, "", "", "", .txtUsername.Text, "", "", .cboAccessLevel.Text, "", "", False, "", False, "", 0)
					End If
				End If

			End If

		End With

TidyAndExit:
		On Error Resume Next

		If Not objForm Is Nothing Then
			objForm.Close()
			objForm.Dispose()
			objForm = Nothing
		End If

		'return value
		Return blnSuccess

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

	End Function
	Public Function ShowLoginForm(ByVal strUserDatabasePath As String, ByVal intParentWindowHandle As Integer, ByVal objEditionInfo As CEditionInfo, Optional ByVal blnUseLDAPAuth As Boolean = False, Optional ByVal strTitlebarCaption As String = "", Optional ByRef intProfileID As Integer = 0, Optional ByRef strUsername As String = "", Optional ByVal blnRequireAdminPrivileges As Boolean = False) As Boolean
		'Purpose:  Shows the CRM login form and returns the session user name and profile ID.
		'Inputs:    strUserDatabasePath - fully qualified path to the user database
		'               intParentWindowHandle - ID of the window on which to center the prompt
		'               strTitlebarCaption - (OPTIONAL) title of the titlebar caption
		Dim blnResult As Boolean
		Dim objfrmLogin As frmLogin
		Dim objConvertParent As CGeneric_Convert_IWin32WindowFromInt

		objfrmLogin = New frmLogin
		blnResult = False

		On Error GoTo ErrorHandler

		If blnUseLDAPAuth = True AndAlso objEditionInfo Is Nothing = False Then
			If objEditionInfo.AllowActiveDirectoryAuth = False Then
				objEditionInfo.ShowBlockedFeatureMsg(GalvoTra.genmBlockableFeatures.compActiveDirectoryAuth)
				GoTo TidyAndExit
			End If
		End If

		'use the APP logon form to prompt for the logon
		With objfrmLogin
			.Core = mobjCore
			.UserDatabasePath = strUserDatabasePath
			.UseLDAPAuthentication = blnUseLDAPAuth
			.RequireAdminPrivileges = blnRequireAdminPrivileges

			If strTitlebarCaption = "" Then
				.Text = "Login"
			Else
				.Text = strTitlebarCaption
			End If

			objConvertParent = New CGeneric_Convert_IWin32WindowFromInt(CInt(intParentWindowHandle))
			.ShowDialog(objConvertParent)

			blnResult = .Authenticated

			intProfileID = .AuthenticatedProfileID
			strUsername = .AuthenticatedUsername

		End With

TidyAndExit:
		On Error Resume Next

		objConvertParent = Nothing

		If Not objfrmLogin Is Nothing Then
			Call objfrmLogin.Close()
			objfrmLogin.Dispose()
			objfrmLogin = Nothing
		End If

		Return blnResult

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

	End Function
	Public Function TranslateAccessCode(ByVal strEncryptedAccessCode As String, ByVal strUsernameOrGroupName As String, ByVal venmProfileType As GalvoTra.genmProfileType, ByVal blnGroup As Boolean, Optional ByRef strPassword As String = "", Optional ByRef venmUserAccessLevel As GalvoTra.genmUserAccessLevel = 0, Optional ByRef strUserGUID As String = "", Optional ByRef strRecentDocPathsGUID As String = "", Optional ByRef blnDisabled As Boolean = False, Optional ByRef blnLocked As Boolean = False, Optional ByRef blnSystemAccount As Boolean = False, Optional ByRef blnMustChangePW As Boolean = False, Optional ByRef blnCannotChangePW As Boolean = True) As Boolean
		'Purpose:   Translates the specified access code into the specified properties
		'Inputs:    strEncryptedAccessCode - Encrypted Access Code to translate
		'           strUsernameOrGroupName - username or group name
		'           venmProfileType - profile type to check for
		'           blnGroup - indicates whether the account is a group or user account
		'Outputs:
		'           strPassword - password
		'           venmUserAccessLevel - user access level
		'           blnDisabled - if true, the account is disabled
		'           blnLocked - if true, the account is locked
		'Return: True if successful

		On Error GoTo ErrorHandler

		Dim strAccessCode As String
		Dim strCurrentIndicator As String
		Dim intLength As Integer

		Dim objEncLow As New FTEncryption.CEncryption
		strAccessCode = objEncLow.Decrypt(strEncryptedAccessCode)
		objEncLow = Nothing

		'ensure that the string is minimally sized
		If Len(strAccessCode) < Len(mstrSTART_TAG) Then
			'invalid length
			Return False
		End If

		'check for the starting tag
		If Left(strAccessCode, Len(mstrSTART_TAG)) <> mstrSTART_TAG Then
			'cipher key incorrect or invalid access code
			Return False
		End If

		'check for the ending tag
		If Len(strAccessCode) < Len(mstrEND_TAG) Then
			'invalid length
			Return False
		End If

		'check for the ending tag
		If Right(strAccessCode, Len(mstrEND_TAG)) <> mstrEND_TAG Then
			'cipher key incorrect or invalid access code
			Return False
		End If

		'strip the start and stop characters
		strAccessCode = Mid(strAccessCode, Len(mstrSTART_TAG) + 1)
		strAccessCode = Left(strAccessCode, Len(strAccessCode) - Len(mstrEND_TAG))

		Dim venmProfileType_Retrieved As GalvoTra.genmProfileType

		'check for the user profile type
		venmProfileType_Retrieved = CInt(Left(strAccessCode, 2))
		strAccessCode = Mid(strAccessCode, 3)
		If venmProfileType_Retrieved <> venmProfileType Then
			Return False
		End If

		'check for the username length
		intLength = CInt(Left(strAccessCode, 2))
		strAccessCode = Mid(strAccessCode, 3)

		'check for the username
		Dim strUsername_Retrieved As String
		strUsername_Retrieved = Left(strAccessCode, intLength)
		strAccessCode = Mid(strAccessCode, intLength + 1)
		If strUsername_Retrieved.ToUpper <> strUsernameOrGroupName.ToUpper Then
			Return False
		End If

		'check for the password length
		intLength = CInt(Left(strAccessCode, 2))
		strAccessCode = Mid(strAccessCode, 3)

		'check for the password
		strPassword = Left(strAccessCode, intLength)
		strAccessCode = Mid(strAccessCode, intLength + 1)

		'check for the group record flag
		strCurrentIndicator = Left(strAccessCode, 1)
		If blnGroup = True And strCurrentIndicator <> "G" Then
			Return False
		End If
		If blnGroup = False And strCurrentIndicator <> "U" Then
			Return False
		End If
		blnGroup = IIf(strCurrentIndicator = "G", True, False)
		strAccessCode = Mid(strAccessCode, 2)

		'get the access level
		venmUserAccessLevel = CInt(Left(strAccessCode, 2))
		strAccessCode = Mid(strAccessCode, 3)

		'get the length of the user GUID
		intLength = CInt(Left(strAccessCode, 2))
		strAccessCode = Mid(strAccessCode, 3)

		'get the user's GUID
		strUserGUID = Left(strAccessCode, intLength)
		strAccessCode = Mid(strAccessCode, intLength + 1)

		'get the length of the user's Recent Docs GUID
		intLength = CInt(Left(strAccessCode, 2))
		strAccessCode = Mid(strAccessCode, 3)

		'get the user's Recent Docs GUID
		strRecentDocPathsGUID = Left(strAccessCode, intLength)
		strAccessCode = Mid(strAccessCode, intLength + 1)

		'get the disabled flag
		strCurrentIndicator = Left(strAccessCode, 1).ToUpper
		strAccessCode = Mid(strAccessCode, 2)
		blnDisabled = IIf(strCurrentIndicator = "Y", True, False)

		'get the locked flag
		strCurrentIndicator = Left(strAccessCode, 1).ToUpper
		strAccessCode = Mid(strAccessCode, 2)
		blnLocked = IIf(strCurrentIndicator = "Y", True, False)

		'get the system account flag
		strCurrentIndicator = Left(strAccessCode, 1).ToUpper
		strAccessCode = Mid(strAccessCode, 2)
		blnSystemAccount = IIf(strCurrentIndicator = "Y", True, False)

		'get the Must Change Password, Cannot Change Password flags
		If strAccessCode.Length > 0 Then
			strCurrentIndicator = Left(strAccessCode, 1).ToUpper
			strAccessCode = Mid(strAccessCode, 2)
			blnMustChangePW = IIf(strCurrentIndicator = "Y", True, False)
		Else
			blnMustChangePW = False
		End If

		'cannot change password
		If strAccessCode.Length > 0 Then
			strCurrentIndicator = Left(strAccessCode, 1).ToUpper
			strAccessCode = Mid(strAccessCode, 2)
			blnCannotChangePW = IIf(strCurrentIndicator = "Y", True, False)
		Else
			blnCannotChangePW = False
		End If

		Return True

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Return False

	End Function
	Public Function UpdateUserProperty(ByVal intProfileID As Integer, ByVal venmUserPropertyType As GalvoTra.genmUserPropertyType, ByVal objPropertyValue As Object) As Boolean
		'Purpose:    Updates a user property
		'Inputs:    intProfileID - ID of the user to update
		'               venmUserPropertyType - Property type to update
		'               objPropertyValue - property value to set
		Dim strUsername As String = ""
		Dim venmProfileType As GalvoTra.genmProfileType = -1
		Dim strPassword As String = ""
		Dim venmUserAccessLevel As GalvoTra.genmUserAccessLevel = 0
		Dim strUserGUID As String = ""
		Dim strRecentDocPathsGUID As String = ""
		Dim blnDisabled As Boolean
		Dim blnLocked As Boolean
		Dim blnSystemAccount As Boolean
		Dim blnChangeMustChangePW As Boolean
		Dim blnCannotChangePW As Boolean
		Dim blnResult As Boolean
		Dim objDatabase As Database = Nothing
		Dim objGenericAccessDatabase As CGeneric_AccessDatabase = Nothing
		Dim strSQL As String = String.Empty
		Dim strUserDBPath As String = String.Empty

		On Error GoTo ErrorHandler

		blnResult = False

		If ReadUserProfile(CInt(intProfileID), strUsername, venmProfileType, False, strPassword, venmUserAccessLevel, strUserGUID, strRecentDocPathsGUID, blnDisabled, blnLocked, blnSystemAccount, blnChangeMustChangePW, blnCannotChangePW) = True Then
			Select Case venmUserPropertyType
				Case GalvoTra.genmUserPropertyType.ProfileType
					venmProfileType = CType(objPropertyValue, GalvoTra.genmProfileType)

					objGenericAccessDatabase = New CGeneric_AccessDatabase
					objDatabase = objGenericAccessDatabase.OpenAccessDatabase(mstrDatabasePath, False, True, gstrCORE_DB_PASSWORD, True)
					strSQL = "UPDATE Profiles SET ProfileType = " & CStr(venmProfileType) & " WHERE ProfileID = " & CStr(intProfileID)
					objDatabase.Execute(strSQL)
				Case GalvoTra.genmUserPropertyType.Username
					strUsername = CStr(objPropertyValue)

					objGenericAccessDatabase = New CGeneric_AccessDatabase
					objDatabase = objGenericAccessDatabase.OpenAccessDatabase(mstrDatabasePath, False, True, gstrCORE_DB_PASSWORD, True)
					strSQL = "UPDATE Profiles SET Username = '" & Replace(strUsername, "'", "''") & "' WHERE ProfileID = " & CStr(intProfileID)
					objDatabase.Execute(strSQL)
				Case GalvoTra.genmUserPropertyType.Password
					strPassword = CStr(objPropertyValue)
				Case GalvoTra.genmUserPropertyType.UserAccessLevel
					venmUserAccessLevel = CType(objPropertyValue, GalvoTra.genmUserAccessLevel)
				Case GalvoTra.genmUserPropertyType.Disabled
					blnDisabled = CBool(objPropertyValue)
				Case GalvoTra.genmUserPropertyType.Locked
					blnLocked = CBool(objPropertyValue)
				Case GalvoTra.genmUserPropertyType.UserGUID
					strUserGUID = CStr(objPropertyValue)
				Case GalvoTra.genmUserPropertyType.RecentDocPathsGUID
					strRecentDocPathsGUID = CStr(objPropertyValue)
				Case GalvoTra.genmUserPropertyType.SystemAccount
					blnSystemAccount = CBool(objPropertyValue)
				Case GalvoTra.genmUserPropertyType.MustChangePW
					blnChangeMustChangePW = CBool(objPropertyValue)
				Case GalvoTra.genmUserPropertyType.CannotChangePW
					blnCannotChangePW = CBool(objPropertyValue)
			End Select

			blnResult = UpdateUserAccessCode(intProfileID, venmProfileType, strUsername, strPassword, venmUserAccessLevel, blnDisabled, blnLocked, strUserGUID, strRecentDocPathsGUID, blnSystemAccount, blnChangeMustChangePW, blnCannotChangePW)
		End If

TidyAndExit:
		On Error Resume Next

		If Not objDatabase Is Nothing Then
			objDatabase.Close()
			objDatabase = Nothing
		End If

		objGenericAccessDatabase = Nothing

		UpdateUserProperty = blnResult

		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		GoTo TidyAndExit

	End Function
	Public Function UserAccessLevelNameFromType(ByVal venmUserAccessLevel As GalvoTra.genmUserAccessLevel) As String
		'Purpose:   Returns the user access level name from the user access level type
		'Inputs:    venmUserAccessLevel - user access type
		'Outputs:   returns a string

		Dim strUserAccessLevel As String

		On Error GoTo ErrorHandler

		Select Case venmUserAccessLevel
			Case GalvoTra.genmUserAccessLevel.SysAdmin
				strUserAccessLevel = "Administrator"
			Case GalvoTra.genmUserAccessLevel.Operator
				strUserAccessLevel = "Operator"
			Case GalvoTra.genmUserAccessLevel.Scripter
				strUserAccessLevel = "Scripter"
			Case GalvoTra.genmUserAccessLevel.User
				strUserAccessLevel = "User"
			Case GalvoTra.genmUserAccessLevel.AccessFull
				strUserAccessLevel = "Full Access"
			Case Else
				strUserAccessLevel = "Unknown"
		End Select

		UserAccessLevelNameFromType = strUserAccessLevel

		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

	End Function
	Public Function UserExists( _
	ByRef objDatabase As Database, _
	ByVal strUsername As String, _
	ByVal venmProfileType As GalvoTra.genmProfileType, _
	Optional ByRef blnAccessCodeIsValid As Boolean = False) As Boolean

		Dim objGenericAccessDatabase As New CGeneric_AccessDatabase
		Dim objRecordset As Recordset
		Dim strSQL As String
		Dim strExistingAccessCode As String = Nothing
		Dim blnAccessCodeExists As Boolean

		On Error GoTo ErrorHandler

		blnAccessCodeExists = False
		blnAccessCodeIsValid = False

		'search for the username based on the whole user name
		'  look for the username
		strSQL = "SELECT AccessCode FROM Profiles WHERE Username = '" & Replace(strUsername, "'", "''") & "'"
		objRecordset = objDatabase.OpenRecordset(strSQL, RecordsetTypeEnum.dbOpenSnapshot)

		If Not objRecordset Is Nothing Then
			With objRecordset
				'goto the end of the file
				If .EOF = False Then .MoveLast()
				If .RecordCount > 0 Then
					'found the access code in the database
					blnAccessCodeExists = True
					'goto beginning of file
					If .BOF = False Then .MoveFirst()

					'retrieve the access code
					strExistingAccessCode = .Fields("AccessCode").Value.ToString()
					'Check profile type
					If TranslateAccessCode(strExistingAccessCode, strUsername, venmProfileType, False) = True Then
						'Code is the correct profile type
						blnAccessCodeIsValid = True
					End If
				End If
				'close the recordset
				.Close()
			End With

			objRecordset = Nothing
		End If

		On Error Resume Next

		'close the recordset
		If Not objRecordset Is Nothing Then
			objRecordset.Close()
			objRecordset = Nothing
		End If

		UserExists = blnAccessCodeExists

		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		Resume Next

	End Function
	'*******************************************************************************
	'Purpose: Updates the access code based on the given inputs, for the specified ProfileID.
	'Inputs:   ProfileIDToEdit - ProfileID to update for the specified Current Risk Matrix database
	'Outputs:  True if successful, false otherwise.
	'*******************************************************************************
	Private Function UpdateUserAccessCode(ByVal intProfileID As Integer, ByVal venmProfileType As GalvoTra.genmProfileType, ByVal strUserName As String, ByVal strNew_Password As String, ByVal venmNew_UserAccessLevel As GalvoTra.genmUserAccessLevel, ByVal blnNew_Disabled As Boolean, ByVal blnNew_Locked As Boolean, ByVal strNew_UserGUID As String, ByVal strNew_RecentDocPathsGUID As String, ByVal blnNew_SystemAccount As Boolean, ByVal blnNew_MustChangePW As Boolean, ByVal blnNew_CannotChangePW As Boolean) As Boolean
		'Purpose:  Updates the access code based on the given inputs, for the specified ProfileID.
		'Inputs:    intProfileID - ProfileID to update for the specified Current Risk Matrix database
		'           venmProfileType - profile type
		'               strUserName - for user profiles, the NT username for the profile.  For
		'                                             group profiles, the group name of the profile.
		'Outputs:  True if successful, false otherwise.

		Dim strSQL As String
		Dim objDatabase As Database = Nothing
		Dim blnResult As Boolean
		Dim objGenericAccessDatabase As CGeneric_AccessDatabase = Nothing
		Dim strUserDBPath As String = String.Empty
		Dim strEncryptedAccessCode As String = String.Empty

		On Error GoTo ErrorHandler

		blnResult = False

		strEncryptedAccessCode = GenerateAccessCode(venmProfileType, strUserName, False, strNew_Password, venmNew_UserAccessLevel, blnNew_Disabled, blnNew_Locked, strNew_UserGUID, strNew_RecentDocPathsGUID, blnNew_SystemAccount, blnNew_MustChangePW, blnNew_CannotChangePW)

		objGenericAccessDatabase = New CGeneric_AccessDatabase
		objDatabase = objGenericAccessDatabase.OpenAccessDatabase(mstrDatabasePath, False, True, gstrCORE_DB_PASSWORD, True)

		strSQL = "UPDATE Profiles SET AccessCode = '" & Replace(strEncryptedAccessCode, "'", "''") & "' WHERE ProfileID = " & CStr(intProfileID)
		objDatabase.Execute(strSQL)
		blnResult = True

TidyAndExit:
		On Error Resume Next
		'close database connection
		If Not objDatabase Is Nothing Then
			objDatabase.Close()
			objDatabase = Nothing
		End If

		objGenericAccessDatabase = Nothing

		'return result
		UpdateUserAccessCode = blnResult
		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		GoTo TidyAndExit

	End Function
	Private Function WriteUserStringPref(ByVal intProfileID As Integer, ByVal venmProduct As GalvoTra.genmProduct, ByVal venmPrefType As Integer, ByVal strPrefValue As String, ByRef objDatabase As Database) As Boolean
		'Purpose:   Writes the specified string preference to the specified database, for the specified profile ID and app ID
		'Inputs:    intProfileID - ID of user profile
		'           venmProduct - product ID
		'           venmPrefType - preference number
		'               strPrefValue - string value
		'               objDatabase - database to be written to
		'Return:    True if successful, False otherwise

		Dim blnSuccess As Boolean
		Dim strSQL As String = String.Empty

		On Error GoTo ErrorHandler

		blnSuccess = False

		If objDatabase Is Nothing Then
			Exit Function
		End If

		strSQL = "INSERT INTO Prefs (ProfileID, AppID, PrefType, PrefIndex, PrefDataType, PrefValue, InstantSave, ParentPrefType, ParentPrefIndex) VALUES (" & CStr(intProfileID) & ", " & CStr(venmProduct) & ", " & CStr(venmPrefType) & ", " & CStr(0) & ", " & CStr(1) & ", '" & mobjFTWin32.FormatForSQL(strPrefValue) & "', " & CStr(0) & ", " & CStr(0) & ", " & CStr(0) & ")"
		objDatabase.Execute(strSQL)
		blnSuccess = True

TidyAndExit:
		On Error Resume Next

		WriteUserStringPref = blnSuccess

		Exit Function

ErrorHandler:

		PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod(), Err.Number, Err.Description)

		GoTo TidyAndExit
	End Function
End Class
