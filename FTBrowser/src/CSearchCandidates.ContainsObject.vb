Option Explicit On
Option Strict On
Option Infer Off

Partial Public Class CSearchCandidates

''' <summary>
''' True when a table candidate for this table (same browser, document and table keys) is already
''' held, so a table shared by several candidate elements is added once.
''' </summary>
Public Function ContainsObject(ByVal objTable As FTScriptProject.CHTMLTable) As Boolean
	If objTable Is Nothing Then
		Return False
	End If

	For Each objSearchCandidate As CSearchCandidate In Me
		If objSearchCandidate.ParentBrowserKey = objTable.ParentBrowserKey AndAlso
		   objSearchCandidate.HTMLDocKey = objTable.ParentDocKey AndAlso
		   objSearchCandidate.HTMLTableKey = objTable.Key Then
			Return True
		End If
	Next

	Return False
End Function

End Class
