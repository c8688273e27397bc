Imports EvlaRo
Imports GalvoTra

''' <summary>
''' The CBrowserRemovalThread objects of one CBrowsers collection: each removes one browser from
''' that collection after its delay, on its own thread. Disposing the collection stops them.
''' </summary>
Public Class CBrowserRemovalThreads
    Inherits FTCollection.CGeneric_Collection

    Private mobjBrowsers As CBrowsers

    ''' <summary>
    ''' The collection the browsers are removed from; handed to each new removal thread.
    ''' </summary>
    Public Property Browsers() As CBrowsers
        Get
            Return mobjBrowsers
        End Get
        Set(ByVal value As CBrowsers)
            mobjBrowsers = value
        End Set
    End Property

    ''' <summary>
    ''' Starts a thread that removes the browser named by venmRemoveBrowserBy (its key or window
    ''' handle) after intDelay_Milliseconds. Threads that have finished are dropped first.
    ''' Returns True once the thread is started.
    ''' </summary>
    Public Function AddBrowserForRemoval(ByVal venmRemoveBrowserBy As genmRemoveBrowserBy,
                                         ByVal strBrowserKeyToDelete As String,
                                         ByVal hwndBrowserToDelete As IntPtr,
                                         ByVal intDelay_Milliseconds As Integer) As Boolean

        Dim objRemovalThread As CBrowserRemovalThread

        Try
            For intIndex As Integer = MyBase.Count To 1 Step -1
                objRemovalThread = CType(MyBase.ItemByIndex(intIndex), CBrowserRemovalThread)
                If objRemovalThread.Thread_BrowserRemoval Is Nothing OrElse Not objRemovalThread.Thread_BrowserRemoval.IsAlive Then
                    objRemovalThread.Dispose()
                    MyBase.RemoveAt(intIndex)
                End If
            Next

            objRemovalThread = New CBrowserRemovalThread
            objRemovalThread.Diagnostics = mobjDiagnostics
            objRemovalThread.Browsers = mobjBrowsers
            MyBase.Add(objRemovalThread)
            objRemovalThread.StartRemovalThread(venmRemoveBrowserBy, strBrowserKeyToDelete, hwndBrowserToDelete, intDelay_Milliseconds)

            Return True

        Catch ex As Exception
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = [" & ex.ToString & "]", 1, 0, True)
            End If
            Return False
        End Try

    End Function

End Class
