Option Explicit On

Namespace Global.FOXClientLicense

    ''' <summary>
    ''' One item declared to the licence: a site or application (declared-items licence) or a
    ''' botflow (botflow licence), as the licence server lists it.
    ''' </summary>
    Public Class CDeclaredItem
        Public Property ItemID As Integer
        Public Property Name As String = String.Empty
        Public Property IsBotflow As Boolean
        Public Property Published As Boolean
        Public Property MachineName As String = String.Empty
        Public Property ProjectPath As String = String.Empty
        Public Property LastChanged As String = String.Empty

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' The declarations the licence server keeps for this product key: declare a site or a
    ''' botflow, list them, remove one. The server is the licence's host (the stand-in in
    ''' stubs/Licensing refuses every request); a refusal returns False with its reason.
    ''' </summary>
    Partial Public Class CLicense

        ''' <summary>
        ''' Declares a site/application (blnIsBotflow False) or a botflow with its signature. On
        ''' success intItemID is the ID the server gave it.
        ''' </summary>
        Public Function DeclareItem(ByVal strName As String, ByVal strSignature As String, ByVal blnIsBotflow As Boolean, ByVal blnIsEmbeddedBrowser As Boolean,
                                    ByRef intItemID As Integer, ByRef intErrNo As Integer, ByRef strErrDesc As String) As Boolean
            Dim lstRows As List(Of IDictionary(Of String, String)) = Nothing
            Dim objArgs As New Dictionary(Of String, String) From {
                {"Name", strName}, {"Signature", strSignature}, {"Botflow", blnIsBotflow.ToString()}, {"EmbeddedBrowser", blnIsEmbeddedBrowser.ToString()},
                {"Machine", Environment.MachineName}, {"Domain", LocalDomainName}}
            intItemID = 0
            If Not Query("DeclareItem", objArgs, lstRows, intErrNo, strErrDesc) Then Return False
            If lstRows Is Nothing OrElse lstRows.Count = 0 OrElse Not lstRows(0).ContainsKey("ID") OrElse Not Integer.TryParse(lstRows(0)("ID"), intItemID) Then
                intErrNo = -1
                strErrDesc = "The licence server did not return an ID for '" & strName & "'."
                Return False
            End If
            Return True
        End Function

        ''' <summary>The sites/applications (blnBotflows False) or the botflows declared for this product key.</summary>
        Public Function GetDeclaredItems(ByVal blnBotflows As Boolean, ByRef lstItems As List(Of CDeclaredItem), ByRef intErrNo As Integer, ByRef strErrDesc As String) As Boolean
            Dim lstRows As List(Of IDictionary(Of String, String)) = Nothing
            lstItems = New List(Of CDeclaredItem)
            If Not Query("GetDeclaredItems", New Dictionary(Of String, String) From {{"Botflow", blnBotflows.ToString()}}, lstRows, intErrNo, strErrDesc) Then Return False
            If lstRows Is Nothing Then Return True
            For Each objRow As IDictionary(Of String, String) In lstRows
                Dim objItem As New CDeclaredItem With {.IsBotflow = blnBotflows}
                Dim intID As Integer
                Dim blnPublished As Boolean
                Dim strValue As String = Nothing
                If objRow.TryGetValue("ID", strValue) AndAlso Integer.TryParse(strValue, intID) Then objItem.ItemID = intID
                If objRow.TryGetValue("Name", strValue) Then objItem.Name = strValue
                If objRow.TryGetValue("Published", strValue) AndAlso Boolean.TryParse(strValue, blnPublished) Then objItem.Published = blnPublished
                If objRow.TryGetValue("Machine", strValue) Then objItem.MachineName = strValue
                If objRow.TryGetValue("Path", strValue) Then objItem.ProjectPath = strValue
                If objRow.TryGetValue("LastChanged", strValue) Then objItem.LastChanged = strValue
                lstItems.Add(objItem)
            Next
            Return True
        End Function

        ''' <summary>Removes a declared site/application or botflow.</summary>
        Public Function RemoveDeclaredItem(ByVal blnIsBotflow As Boolean, ByVal intItemID As Integer, ByRef intErrNo As Integer, ByRef strErrDesc As String) As Boolean
            Return Send("RemoveDeclaredItem", New Dictionary(Of String, String) From {{"ID", intItemID.ToString()}, {"Botflow", blnIsBotflow.ToString()}}, intErrNo, strErrDesc)
        End Function

        ''' <summary>Sends one request whose answer carries rows (lists, new IDs) and traces the answer.</summary>
        Friend Function Query(ByVal strCommand As String, ByVal objArgs As IDictionary(Of String, String), ByRef lstRows As List(Of IDictionary(Of String, String)),
                              ByRef intErrNo As Integer, ByRef strErrDesc As String) As Boolean
            Dim objServer As New Global.Licensing.CLicenseServer(GetFullAspUrl())
            Dim blnResult As Boolean = objServer.Query(strCommand, objArgs, lstRows, intErrNo, strErrDesc)
            If ServerDiagnosticTraceIsOn AndAlso mobjDiag IsNot Nothing AndAlso mobjDiag.IsTraceOn Then
                mobjDiag.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), strCommand & " -> " & GetFullAspUrl() & " -> " & If(blnResult, "OK", "(" & intErrNo & ") " & strErrDesc))
            End If
            Return blnResult
        End Function

    End Class

End Namespace
