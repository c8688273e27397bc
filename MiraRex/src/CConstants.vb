''' <summary>
''' Hands out the constants of MiraRex by an enum member: GetConst reads the public field of
''' modConstants_Strings whose name is exactly the member's name, so renaming a member here means
''' renaming that field too.
''' </summary>
<ComClass()>
Public Class CConstants

#Region "ENUMERATIONS"
   Public Enum genm
      ' Product names
      enm_TargetApp = 1000
      enm_TargetAppAssist = 1001

      ' System account of a standard profile
      enmUser_User = 2000

      ' Support contacts (the partner build uses the Alvitro ones)
      Email_Fencing_Tools = 3000
      Email_AlvitroSupport_Email = 3001
      Phone_Fencing_Tools = 3002
      Phone_AlvitroSupport_No = 3003
      Website_Fencing_Tools = 3004
      Website_AlvitroSupport = 3005

      ' Token opener of an image in a question's text
      SEN_IMAGE = 4000

      ' Extended properties of the Question action
      strQUESTION = 5000
      strQUESTIONPLAINTEXT = 5001
      strANSWERS = 5002
      strDEFAULTANSWER = 5003
      strCANCELANSWER = 5004

      ' Extended properties of the FTP and Download File actions
      cprConnection_Letter = 6000
      cprDownloadURL = 6001
      cprDownloadTo = 6002
      cprOverwrite_File_Ex = 6003
      cprCreate_Folder_Name = 6004
      cprFile_To_Delete = 6005
      cprFile_To_Download = 6006
      cprDownload_To_Folder = 6007
      cprDownload_Overwrite_File = 6008
      cprGoToFolderNav_Method = 6009
      cprGoToFolderNav_Absolute = 6010
      cprGoToFolderNav_UpLevels = 6011
      cprGoToFolderNav_UpLevels_IncludeRoot = 6012
      cprFile_To_Rename = 6013
      cprFile_Rename_To = 6014
      cprFile_To_Upload = 6015
      cprUpload_Overwrite_File = 6016
   End Enum
#End Region

   Public Sub New()
      MyBase.New()
   End Sub

#Region "PUBLIC METHODS"
   ''' <summary>
   ''' The value of the modConstants_Strings field named as venmConstant, or Nothing when there is
   ''' no such field (a number that is not a member of genm, for example).
   ''' </summary>
   Public Function GetConst(ByVal venmConstant As genm) As Object
      Dim objField As System.Reflection.FieldInfo

      objField = GetType(modConstants_Strings).GetField(venmConstant.ToString)
      If (objField Is Nothing) Then Return Nothing

      Return objField.GetValue(Nothing)
   End Function
#End Region

End Class
