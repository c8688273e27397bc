' Stand-in for the Windows Script Host object model (IWshRuntimeLibrary, ProgId "WScript.Shell"),
' a part of Windows. A plain stand-in with the members Foxtrot Extender calls: the special folder
' "Startup" and shortcuts (.lnk) made there. Where the system names no start-up folder (Mono on
' Linux), "Startup" is the desktop session's autostart folder (~/.config/autostart). A shortcut is
' saved as a small text file of its fields, not in the binary .lnk format of Windows.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace IWshRuntimeLibrary

    <ProgId("WScript.Shell")>
    Public Class WshShell

        ''' <summary>Path of a special folder by its WSH name ("Startup", "Desktop", ...); "" when unknown.</summary>
        Public ReadOnly Property SpecialFolders(ByVal strName As String) As String
            Get
                Dim enmFolder As Environment.SpecialFolder
                If Not [Enum].TryParse(strName, True, enmFolder) Then Return ""
                Dim strPath As String = Environment.GetFolderPath(enmFolder)
                If strPath = "" AndAlso enmFolder = Environment.SpecialFolder.Startup Then
                    strPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart")
                    Directory.CreateDirectory(strPath)
                End If
                Return strPath
            End Get
        End Property

        ''' <summary>A shortcut object for the given path; nothing is written until Save.</summary>
        Public Function CreateShortcut(ByVal strPathLink As String) As IWshShortcut
            Return New WshShortcut(strPathLink)
        End Function

    End Class

    Public Interface IWshShortcut
        Property TargetPath As String
        Property WindowStyle As Integer
        Property Description As String
        Property IconLocation As String
        Sub Save()
    End Interface

    Public Class WshShortcut
        Implements IWshShortcut

        Private ReadOnly mstrFullName As String

        Public Sub New(ByVal strPathLink As String)
            mstrFullName = strPathLink.Replace("\"c, Path.DirectorySeparatorChar)
            WindowStyle = 1
        End Sub

        Public Property TargetPath As String Implements IWshShortcut.TargetPath
        Public Property WindowStyle As Integer Implements IWshShortcut.WindowStyle
        Public Property Description As String Implements IWshShortcut.Description
        Public Property IconLocation As String Implements IWshShortcut.IconLocation

        ''' <summary>Writes the shortcut's fields, one "Name=value" line each.</summary>
        Public Sub Save() Implements IWshShortcut.Save
            File.WriteAllText(mstrFullName,
                "[Shortcut]" & vbCrLf &
                "TargetPath=" & TargetPath & vbCrLf &
                "WindowStyle=" & WindowStyle & vbCrLf &
                "Description=" & Description & vbCrLf &
                "IconLocation=" & IconLocation & vbCrLf)
        End Sub
    End Class

End Namespace
