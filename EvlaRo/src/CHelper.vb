Option Explicit On

''' <summary>
'''     Class Module: CHelper
'''     The file and path helpers CDiag needs. EvlaRo sits below FTWin32, so it keeps these few
'''     of its own instead of using FTWin32.CWin32Helper.
''' </summary>
Friend Class CHelper

   ''' <summary>
   ''' The folder of the running executable, without a trailing separator.
   ''' </summary>
   Public ReadOnly Property GetLocalExePath() As String
      Get
         Return System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
      End Get
   End Property

   ''' <summary>
   ''' True when the path is valid and a file exists there. Any error reads as False.
   ''' </summary>
   Public Function FileExists(ByVal strFullPath As String) As Boolean
      Try
         If (Not IsValidFullPath(strFullPath)) Then Return False
         Return System.IO.File.Exists(strFullPath)
      Catch ex As Exception
         Return False
      End Try
   End Function

   ''' <summary>
   ''' True when the path is rooted, its folder exists and it names something below that folder.
   ''' The file itself need not exist.
   ''' </summary>
   Public Function IsValidFullPath(ByVal strPath As String) As Boolean
      Dim strFolder As String

      Try
         If (Trim(strPath) = "") Then Return False
         If (Not System.IO.Path.IsPathRooted(strPath)) Then Return False
         If (System.IO.Path.GetFileName(strPath) = "") Then Return False

         strFolder = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(strPath))
         If (strFolder Is Nothing) Then Return False

         Return System.IO.Directory.Exists(strFolder)
      Catch ex As Exception
         Return False
      End Try
   End Function

End Class
