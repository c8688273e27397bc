' Event types CBrowsers and CBrowser declare (and FTTarget's CTarget_Browser relays).

''' <summary>
''' An error to show the user: message, title, error number and MsgBox style flags.
''' </summary>
Public Delegate Sub FTErrorEventHandler(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)

''' <summary>
''' The collection's browsers are being cleared: listeners drop the browser they hold as current.
''' </summary>
Public Delegate Sub ClearCurrentBrowserEventHandler()
