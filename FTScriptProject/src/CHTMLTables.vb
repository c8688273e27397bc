#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region 'Option Statements

#Region " Imports Statements "

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports mshtml
Imports EvlaRo
Imports CyleNo

#End Region 'Imports Statements

<ComClass()>
Partial Public Class CHTMLTables
	Inherits FTCollection.CGeneric_Collection
    Implements IDisposable

#Region " Public Constants "

#End Region 'Public Constants

#Region " Events & Member Variables "

    '=====================================================================================================
    '== CHTMLTable objects have a REFERENCE to the Diagnostics object, so it is IMPORTANT that
    '== all CHTMLTable objects are DESTROYED in this Class's Terminate event in order to remove the 
    '== Circular Reference to the Diagnostics object. This is important for making sure the object gets
    '== destroyed as WinForms forms will NOT close if there are any Circular References to a Form 
    '== from objects that were created from the Form!
    '=====================================================================================================

    Private mobjDiagnostics As CDiag
    Private mobjTargetBrowserHelper As CyleNo.CTargetBrowserHelper

    'Location where we were in the DOM where we initially started searching for Tables.
    Private mstrParentBrowserKey As String
    Private mstrParentDocKey As String

    Private mblnDisposedValue As Boolean

#End Region 'Events & MemberVariables

#Region " Events "

    Public Event FTError(strMsg As String, strMsgTitle As String, intErrNum As Integer, intFlags As Integer)

#End Region 'Events

#Region " Public Properties "

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Variable to store a reference to our Diagnostics Object. This property allows access to the main object AFTER it has been created.
    ''' </summary>
    Public Property Diagnostics As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(value As CDiag)
            ' Every child table shares the collection's diagnostics object, so a new value is
            ' pushed to all of the tables already loaded.
            mobjDiagnostics = value

            For Each objTable As CHTMLTable In Me
                objTable.Diagnostics = value
            Next objTable
        End Set
    End Property

    ''' <summary>
    ''' A missing position returns Nothing rather than raising an error.
    ''' </summary>
    Public ReadOnly Property HTMLTable(intPositionIndex As Integer) As CHTMLTable
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return DirectCast(MyBase.ItemByIndex(intPositionIndex), CHTMLTable)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Keys are the position strings "1", "2", … assigned by GetTables.
    ''' </summary>
    Public ReadOnly Property HTMLTable(strKey As String) As CHTMLTable
        Get
            If MyBase.ItemExists(strKey) Then
                Return DirectCast(MyBase.ItemByKey(strKey), CHTMLTable)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' As the default property, this lets scripts write Tables(1). It behaves the same as HTMLTable
    ''' by position.
    ''' </summary>
    Default Public ReadOnly Property Item(intPositionIndex As Integer) As CHTMLTable
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return DirectCast(MyBase.ItemByIndex(intPositionIndex), CHTMLTable)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Property to store the Browser key of the Tables to find.
    ''' </summary>
    Public Property ParentBrowserKey As String
        Get
            Return mstrParentBrowserKey
        End Get
        Set(value As String)
            mstrParentBrowserKey = value
        End Set
    End Property

    ''' <summary>
    ''' Property to store the Document key of the Tables to find.
    ''' </summary>
    Public Property ParentDocKey As String
        Get
            Return mstrParentDocKey
        End Get
        Set(value As String)
            mstrParentDocKey = value
        End Set
    End Property

    ''' <summary>
    ''' Variable to store a reference to our Target Browser Helper class object. This property allows access to the main object AFTER 
    ''' it has been created.
    ''' </summary>
    <ComVisible(False)>
    Public Property TargetBrowserHelper As CTargetBrowserHelper
        Get
            Return mobjTargetBrowserHelper
        End Get
        Set(value As CTargetBrowserHelper)
            ' The helper is likewise kept the same across all loaded tables.
            mobjTargetBrowserHelper = value

            For Each objTable As CHTMLTable In Me
                objTable.TargetBrowserHelper = value
            Next objTable
        End Set
    End Property

#End Region 'Public Properties

#Region " Constructor / Destructor "

    ''' <summary>
    ''' The Class_Initialize event is fired when the object is created.
    ''' </summary>
    Public Sub New()
        '=======================================================================================
        '== Purpose: Initialize all variables for this object.
        '== Inputs : None
        '== Outputs: None
        '== Notes  : None
        '=======================================================================================
        Try

            ' The keys start as empty strings, so tables built before these are set receive ""
            ' rather than Nothing.
            mstrParentBrowserKey = ""
            mstrParentDocKey = ""

        Catch objEx As Exception

            ' Do Nothing

        End Try
    End Sub

    ''' <summary>
    ''' if the Dispose() method is NOT called by the Client explicitly and the object variable goes out of scope or is set to nothing
    ''' and the VB Garbage Collector gets called, this Finalize() method will get called automatically by Garbage Collector. It would
    ''' only get called once.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(blnDisposing As Boolean)
        '=======================================================================================
        '== Purpose: 
        '== Inputs : blnDisposing = TRUE  -> Dispose() called explicitly by the program.
        '==          blnDisposing = FALSE -> Dispose() called as part of Garbage Collection.
        '== Outputs: 
        '== Notes  : 
        '=======================================================================================
        On Error GoTo PROC_ERR

        ' Once this flag is set, later calls do nothing, so the children are disposed and the
        ' references dropped only once, whether Dispose comes first or the finalizer does.
        If Not mblnDisposedValue Then
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0)

                If blnDisposing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically")
                Else
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method")
                End If
            End If

            '===================================================================================
            '== These are the "Clean-up Actions".
            '===================================================================================
            ClearCollection(True)

            mobjTargetBrowserHelper = Nothing

            ' Diagnostics is released only after the children are disposed and this exit trace is
            ' written, because both still log through it. The child tables hold this same
            ' reference, so it must be cleared here and in each child to end the circular
            ' reference to the form.
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0)
            End If

            '===================================================================================
            '== These are the "Free-up Actions".
            '===================================================================================
            mobjDiagnostics = Nothing
        End If

        mblnDisposedValue = True

        On Error Resume Next

        Exit Sub
' Errors are logged only when tracing is on. Resume Next then carries on with the statement after
' the failing one, so one failing cleanup step does not stop the rest.
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If


        Resume Next
    End Sub

    ''' <summary>
    ''' Publically exposed Dispose() sub that can be be called by the Client "explicitly" in their program code for this object to
    ''' manaually free up used resources so that they don't have to wait for the VB .NET Garbage Collector to do it for them
    ''' "automatically" at a later time.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)

        ' All cleanup has already run, so the finalizer is not needed and would only call
        ' Dispose(False) again.
        GC.SuppressFinalize(Me)
    End Sub

#End Region 'Constructor / Destructor

#Region " Event Handlers "

#End Region 'Event Handlers

#Region " Public Methods "

    ''' <summary>
    ''' Removes within this object as long as they are NOT being referenced by a variable created by the Client as the
    ''' Client can make the variable Nothing when they are done with it, but the object ONLY gets released when the last
    ''' object variable referencing it is removed. The object variable within this class removed by the Dispose() method.
    ''' but the object variable created by the Client must be destoyed by the Client, otherwise there ia a memory leak as
    ''' this class was created by the Client or another object and returning a reference back to it, so these objects can 
    ''' only be released by the Client.
    ''' </summary>
    Public Sub ClearCollection(blnDisposeChildObjects As Boolean)
        '=======================================================================================
        '== Purpose: Remove all variables for this object. Also, any class level member variable
        '==          should be declared so their memory is freed AFTER the objects are 'Disposed()'
        '==          due to the circular references that exist for many of the child objects that
        '==          reference this parent object.
        '== Inputs : blnDisposeChildObjects = TRUE -> Dispose each child object before removing it.
        '== Outputs: None
        '== Notes  : None
        '=======================================================================================
        On Error GoTo PROC_ERR

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0)
        End If

        '== Loop though and dispose of all objects in the collection.
        If blnDisposeChildObjects Then
            Do While Me.Count > 0
                ' Removing the last item each pass means the positions of the remaining items
                ' never shift during the loop.
                RemoveByIndex(Me.Count)   'RemoveByIndex calls Dispose() when removing it.
            Loop
        End If

        ' When children are not disposed, this only drops the collection's references. Whoever
        ' else holds the tables then owns their disposal, as the copy in RefreshTables does.
        MyBase.Clear()

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0)
        End If

        Exit Sub
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If


        Resume Next
    End Sub

    ''' <summary>
    ''' Looks up only tables already loaded by InitTables or RefreshTables and never adds one. A
    ''' TABLE is matched directly, and a TD or TH by its nearest enclosing TABLE. Nothing, or any
    ''' other tag, returns Nothing.
    ''' </summary>
    Public Function FindTableFromElem(ByRef objTableElem As IHTMLElement) As CHTMLTable
        '=======================================================================================
        '== Purpose: 
        '== Inputs : 
        '== Outputs: 
        '== Notes  : 
        '=======================================================================================
        On Error GoTo PROC_ERR

        Dim objHTMLTable As CHTMLTable = Nothing

        If objTableElem IsNot Nothing Then
            ' The tag comparison is case-sensitive against upper-case names.
            If objTableElem.tagName = "TABLE" Then

                '== IT'S A TABLE!
                objHTMLTable = GetTableFromTableElem(objTableElem)

            ElseIf objTableElem.tagName = "TD" Or objTableElem.tagName = "TH" Then

                '== Search up thru the element's PARENTS to see if we get to a Table.
                objHTMLTable = GetTableFromTableCell(objTableElem)
            End If
        End If

        On Error Resume Next

        Return objHTMLTable

        Exit Function
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        Resume Next

        Return objHTMLTable
    End Function

    ''' <summary>
    ''' Takes the first intNumOfCols bracketed captions, in order, and joins them with ";". Text
    ''' outside the brackets is skipped. For example, "x[Name] [Age][City]" with 2 gives
    ''' "[Name];[Age]". With 4, or with a count of zero or less, the result is "".
    ''' </summary>
    Public Function GetFirstXColsFromHeaderStr(strTableHeaderCaptions As String, intNumOfCols As Integer) As String
        '=======================================================================================
        '== Purpose: To extract the first Column header captions from a string 
        '== where each caption is enclosed in square brackets (i.e. - '[' and ']').
        '==          
        '== Inputs : strTableHeaderCaptions = the Table's Column Header Caption
        '==                                   string to be parsed.
        '==          intNumOfCols           = the number of column header captions
        '==                                   you'd like to extract from the beginning
        '==                                   of the string.
        '== Outputs: String of semi-colon separated values, or an empty string if
        '==          fewer captions were found.
        '== Notes  : 
        '=======================================================================================
        On Error GoTo PROC_ERR

        Dim strColHeaderCaptions As String = ""

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0)
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Retrieve First " & intNumOfCols & "Column Header Captions from strTableHeaderCaptions='" & strTableHeaderCaptions & "'")
        End If
        '===================================================================================
        '== Loop thru the string and extract out each bracketed Column Header Caption.
        '===================================================================================
        Dim strRemaining As String = strTableHeaderCaptions
        Dim strCurColHeader As String = ""
        Dim intStartBracketPos As Integer
        Dim intEndBracketPos As Integer
        Dim intHeaderCount As Integer = 0

        ' A Nothing input compares as an empty string in VB, so the loop does not run and the
        ' result is "".
        Do While strRemaining > ""
            '----------------------------------------------------------
            '-- look for a begin square bracket.
            '----------------------------------------------------------
            intStartBracketPos = InStr(1, strRemaining, "[", vbTextCompare)

            '== terminate the loop because there are no more captions left in the string.
            If intStartBracketPos = 0 Then Exit Do

            '----------------------------------------------------------
            '-- look for the ending square bracket.
            '----------------------------------------------------------
            intEndBracketPos = InStr(intStartBracketPos, strRemaining, "]", vbTextCompare)

            '== terminate the loop because there are no more captions left in the string.
            If intEndBracketPos = 0 Then Exit Do

            ' Store the string between the square brackets.
            strCurColHeader &= Mid(strRemaining, intStartBracketPos, intEndBracketPos - intStartBracketPos + 1)

            ' The stored caption keeps both brackets, because Mid runs from the "[" to the "]"
            ' inclusive. The "]" search starts at the "[", so a "]" before it is ignored, and
            ' "[a[b]" is taken whole as one caption.
            intHeaderCount += 1

            ' The separator is added only while more captions are still wanted, so there is never
            ' a trailing ";". For example, with 3, the pieces are "[A];" then "[B];" then "[C]",
            ' and the loop stops.
            If intHeaderCount < intNumOfCols Then
                strCurColHeader &= ";"

            ElseIf intHeaderCount = intNumOfCols Then
                Exit Do
            End If

            ' Save the remainder of the string.
            strRemaining = Mid(strRemaining, intEndBracketPos + 1)
        Loop

        ' Any shortfall gives an empty string, not a partial list. For example, "[A][B]" asked for
        ' 3 returns "".
        If intHeaderCount = intNumOfCols Then
            strColHeaderCaptions = strCurColHeader

        End If

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Resulting Column Header Captions => '" & strColHeaderCaptions & "'")
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0)
        End If

        Return strColHeaderCaptions

        Exit Function
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        Resume Next

        Return strColHeaderCaptions
    End Function

    ''' <summary>
    ''' Clears the collection and adds all Tables found in the Document.
    ''' </summary>
    ''' <param name="objDoc">the Document to search for Tables</param> 
    Public Sub InitTables(ByRef objDoc As HTMLDocument)
        '=======================================================================================
        '== Purpose: 
        '== Inputs : 
        '== Outputs: 
        '== Notes  : 
        '=======================================================================================
        On Error GoTo PROC_ERR

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 5)

            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE call to ClearTables(). There are " & CInt(MyBase.Count) & " Tables in the Collection.", 5)
        End If

        '== Remove the current collection and then add all tables.
        Me.ClearCollection(True)

        ' The clear above passes True, so every existing table is disposed, including any that a
        ' script still holds, and all highlights are lost. Use RefreshTables to keep them.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER call to ClearTables(). There are " & CInt(MyBase.Count) & " Tables in the Collection.", 5)
        End If

        '== Search for any Tables to automatically Initialize into the collection.
        GetTables(objDoc)

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER call to GetTables(). There are " & CInt(MyBase.Count) & " Tables in the Collection.", 5)
        End If

        On Error Resume Next

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 5)
        End If

        Exit Sub
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        Resume Next
    End Sub

    ''' <summary>
    ''' Refresh the Tables after we did some action. This is 
    ''' to re-create the tables and keep our current selected tables selected.
    ''' </summary>
    ''' <param name="objDoc">the Document to search for Tables</param>
    Public Sub RefreshTables(ByRef objDoc As HTMLDocument)
        '=======================================================================================
        '== Purpose: 
        '== Inputs : 
        '== Outputs: 
        '== Notes  : 
        '=======================================================================================
        On Error GoTo PROC_ERR

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 1)
        End If

        ' The copy holds the same CHTMLTable instances as this collection, not duplicates, so the
        ' old tables outlive the clear below.
        Dim objCopy As New CHTMLTables()

        With objCopy
            .ParentBrowserKey = mstrParentBrowserKey
            .ParentDocKey = mstrParentDocKey
        End With 'objCopy

        '== Copy the original collection.
        For Each objTable As CHTMLTable In Me
            objCopy.Add(objTable)
        Next objTable

        ' These are set after the tables are added, so the setters push the values onto the old
        ' tables as well. This also lets the copy's own disposal trace.
        With objCopy
            .Diagnostics = mobjDiagnostics
            .TargetBrowserHelper = mobjTargetBrowserHelper
        End With 'objCopy

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER call to CopyCollection(). There are " & CInt(objCopy.Count) & " Tables in the New Collection COPY.", 1)

            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "BEFORE call to ClearTables(). There are " & CInt(MyBase.Count) & " Tables in the Collection.", 1)
        End If

        '== Remove the current collection and then add all tables.
        Me.ClearCollection(False)

        ' The clear above passes False so the old tables are not disposed while their highlights
        ' are still needed for the copy step below.
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER call to ClearTables(). There are " & CInt(MyBase.Count) & " Tables in the Collection.", 1)
        End If

        '== Search for any Tables to automatically Initialize into the collection.
        GetTables(objDoc)

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "AFTER call to GetTables(). There are " & CInt(MyBase.Count) & " Tables in the Collection.", 1)
        End If

        '== Go thru the temporary copy and select the same tables.
        For Each objTable2 As CHTMLTable In objCopy
            ' Only a table with a current cell has a highlight worth carrying over.
            If objTable2.CurCell IsNot Nothing Then
                For Each objTable As CHTMLTable In Me
                    ' Tables are matched by reference to the same DOM table object. A table the
                    ' page replaced with a new element finds no match, and its highlight is
                    ' dropped.
                    If objTable2.Table Is objTable.Table Then
                        objTable.CopyTableHighlight(objTable2)
                    End If 'objTable.Table
                Next objTable
            End If 'objTable2.CurCell
        Next objTable2

        On Error Resume Next

        '== Free the memory from the Temporary collection.
        If objCopy IsNot Nothing Then
            ' The copy is now the only holder of the old tables. Disposing it disposes them,
            ' because ClearCollection(False) above left them undisposed.
            objCopy.Dispose()
        End If
        objCopy = Nothing

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 1)
        End If

        Exit Sub
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        Resume Next
    End Sub

    Public Overloads Overrides Function Remove(strKey As String) As Boolean

        On Error GoTo PROC_ERR
        '== Set our function to False by default.
        Remove = False

        Dim objItem As CHTMLTable = Me.HTMLTable(strKey)

        If Not objItem Is Nothing Then

            objItem.Dispose()
            objItem = Nothing

            ' The table is disposed before it leaves the collection. A missing key returns False,
            ' and nothing is removed.
            Remove = MyBase.Remove(strKey)
        End If

        On Error Resume Next

        objItem = Nothing

        Exit Function
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        Resume Next
    End Function

    Public Overloads Overrides Sub RemoveAt(intPositionIndex As Integer)
        On Error GoTo PROC_ERR

        ' Routing through RemoveByIndex means removal by position always disposes the table as
        ' well.
        RemoveByIndex(intPositionIndex)

        On Error Resume Next
        Exit Sub
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        Resume Next
    End Sub

    Public Function RemoveByIndex(intIndex As Integer) As Boolean

        On Error GoTo PROC_ERR

        '== Set our function to False by default.
        RemoveByIndex = False

        Dim objItem As CHTMLTable = Me.HTMLTable(intIndex)

        If Not objItem Is Nothing Then
            objItem.Dispose()
            objItem = Nothing

            Call MyBase.RemoveAt(intIndex)

            RemoveByIndex = True
        End If

L_Exit:
        On Error Resume Next

        objItem = Nothing

        Exit Function
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        ' Unlike the other handlers, this one jumps to the exit instead of resuming. If Dispose
        ' fails, the item stays in the collection and the result stays False.
        GoTo L_Exit
    End Function

#End Region 'Public Methods

#Region " Friend Methods "

#End Region 'Friend Methods

#Region " Private Methods "

    ''' <summary>
    ''' Walks up from a TD or TH to the nearest TABLE ancestor. With nested tables, that is the
    ''' innermost one. It then returns the loaded CHTMLTable wrapping that element, or Nothing.
    ''' </summary>
    Private Function GetTableFromTableCell(ByRef objTableCellElem As IHTMLElement) As CHTMLTable
        '=======================================================================================
        '== Purpose: 
        '== Inputs : 
        '== Outputs: 
        '== Notes  : 
        '=======================================================================================
        On Error GoTo PROC_ERR

        Dim objHTMLTable As CHTMLTable = Nothing
        Dim objCurTable As IHTMLTable = Nothing
        Dim objDOMNode As IHTMLDOMNode = Nothing
        Dim objDOMTableCellNode As IHTMLDOMNode = Nothing
        Dim objElement As IHTMLElement = Nothing

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0)
        End If

        If objTableCellElem Is Nothing Then
            '-------------------------------------------------------------------
            '== Do Nothing
            '-------------------------------------------------------------------

        ElseIf objTableCellElem.tagName = "TD" Or objTableCellElem.tagName = "TH" Then

            objDOMTableCellNode = CType(objTableCellElem, IHTMLDOMNode)

            '== Search up thru the element's PARENTS to see if we get to a Table.
            objDOMNode = objDOMTableCellNode.parentNode

            '== loop thru each parent until we hit the "TABLE".
            Do While Not objDOMNode Is Nothing
                ' nodeType 1 is an element node. Text and document nodes are stepped over without
                ' a tag check.
                If objDOMNode.nodeType = 1 Then
                    objElement = CType(objDOMNode, mshtml.IHTMLElement)

                    If objElement.tagName = "TABLE" Then

                        Exit Do
                    Else
                        ' Resetting on each non-TABLE element means objElement is non-Nothing
                        ' after the loop only when a TABLE was actually reached.
                        objElement = Nothing
                    End If
                End If  'objDOMNode.nodeType = 1 (element node)

                objDOMNode = objDOMNode.parentNode
            Loop

            If objElement Is Nothing Then
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Could NOT locate a PARENT 'TABLE'.")
                End If
            Else
                '== cast to a IHTMLTable
                objCurTable = CType(objElement, IHTMLTable)

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "FOUND the Target Element's PARENT 'TABLE' -> Parent Table SourceIndex=" &
                                               CInt(objElement.sourceIndex) & "; TagName='" & objElement.tagName & "'")
                End If

                For Each objHTMLTable2 As CHTMLTable In Me
                    If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Analyze current CHTMLTable to see if it's the PARENT Table -> CHTMLTable SourceIndex=" &
                                                       CInt(CType(objHTMLTable2.Table, IHTMLElement).sourceIndex) & "; Total Rows=" & objHTMLTable2.GetTotalRows() &
                                                       "; Total Columns=" & objHTMLTable2.GetTotalColumns() & "; Position Index=" & objHTMLTable2.PositionIndex)
                    End If

                    ' This is reference identity on the DOM table object, so only the same element
                    ' loaded by GetTables matches.
                    If objHTMLTable2.Table Is objCurTable Then
                        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "***** >>> FOUND MATCHING CHTMLTable -> CHTMLTable SourceIndex=" &
                                                           CInt(CType(objHTMLTable2.Table, IHTMLElement).sourceIndex) & "; Total Rows=" & objHTMLTable2.GetTotalRows() &
                                                           "; Total Columns=" & objHTMLTable2.GetTotalColumns() & "; Position Index=" & objHTMLTable2.PositionIndex, 1)
                        End If

                        '== FOUND IT - Exit the loop.
                        objHTMLTable = objHTMLTable2
                        ' Jumping to the exit skips the "not found" trace below.
                        GoTo L_Exit
                    End If 'objHTMLTable2.Table Is objCurTable
                Next objHTMLTable2

                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    If objHTMLTable Is Nothing Then
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Could NOT locate any CHTMLTable objects that match the Target Element's PARENT TABLE!")
                    End If
                End If
            End If
        End If '=== If objTableCellElem Is Nothing
L_Exit:
        On Error Resume Next
        objElement = Nothing
        objDOMNode = Nothing
        objDOMTableCellNode = Nothing
        objCurTable = Nothing

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0)
        End If

        Return objHTMLTable
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        Resume Next
        Return objHTMLTable
    End Function

    ''' <summary>
    ''' Returns the loaded CHTMLTable that wraps this TABLE element, or Nothing. It never creates
    ''' one.
    ''' </summary>
    Private Function GetTableFromTableElem(ByRef objTableElem As IHTMLElement) As CHTMLTable
        '=======================================================================================
        '== Purpose: 
        '== Inputs : 
        '== Outputs: 
        '== Notes  : 
        '=======================================================================================
        On Error GoTo PROC_ERR

        Dim objHTMLTable As CHTMLTable = Nothing
        Dim objCurTable As IHTMLTable = Nothing

        If objTableElem Is Nothing Then
            '-------------------------------------------------------------------
            '== Do Nothing
            '-------------------------------------------------------------------

        ElseIf objTableElem.tagName = "TABLE" Then

            objCurTable = CType(objTableElem, IHTMLTable)

            '== Search in the list of Table's that are initiailized to see if this is a
            '== "new" Table or a Table that we should save the settings on.
            For Each objHTMLTable2 As CHTMLTable In Me
                If objHTMLTable2.Table Is objCurTable Then
                    '== Loop thru all of the INITIALIZED tables to see if this is a "NEW" table 
                    '== or an "OLD" initialized one that we should retain its settings.
                    objHTMLTable = objHTMLTable2
                    GoTo L_Exit
                End If 'objHTMLTable2.Table Is objCurTable
            Next objHTMLTable2

            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                If objHTMLTable Is Nothing Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Could NOT locate any CHTMLTable objects that match the Target Table!")
                End If
            End If
        End If

L_Exit:
        On Error Resume Next

        objCurTable = Nothing

        Return objHTMLTable
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If


        Resume Next

        Return objHTMLTable
    End Function

    ''' <summary>
    ''' Adds one CHTMLTable for every TABLE element in document order, nested tables included, and
    ''' numbers them from 1. Keys restart at "1" on every call, so callers clear the collection
    ''' first. A Nothing document leaves it empty.
    ''' </summary>
    Private Sub GetTables(ByRef objDoc As HTMLDocument)
        '=======================================================================================
        '== Purpose: 
        '== Inputs : 
        '== Outputs: 
        '== Notes  : 
        '=======================================================================================
        On Error GoTo PROC_ERR

        Dim objColl As IHTMLElementCollection = Nothing
        Dim objHTMLTable As CHTMLTable = Nothing

        If objDoc Is Nothing Then
            '-------------------------------------------------------------------
            '== Do Nothing
            '-------------------------------------------------------------------

        Else
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 6)
            End If

            objColl = objDoc.getElementsByTagName("TABLE")

            ' Positions and keys are 1-based.
            Dim intTblIndex As Integer = 1

            If objColl IsNot Nothing Then
                '== Add all TABLEs to the collection.
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to getElementsByTagName() resulted in finding " & CInt(objColl.length) & " 'TABLE' Elements in the Document.", 6)
                End If

                If objColl.length > 0 Then
                    For Each objTable As IHTMLTable In objColl
                        objHTMLTable = New CHTMLTable()

                        With objHTMLTable
                            .Table = objTable
                            .PositionIndex = intTblIndex
                            .Diagnostics = mobjDiagnostics
                            .TargetBrowserHelper = mobjTargetBrowserHelper
                            .ParentBrowserKey = mstrParentBrowserKey
                            .ParentDocKey = mstrParentDocKey
                            ' Key and PositionIndex are the same number, so HTMLTable(3) and
                            ' HTMLTable("3") name the same table. After a refresh, a table keeps
                            ' its key only if its position in the document is unchanged.
                            .Key = CStr(intTblIndex)
                        End With 'objHTMLTable
                        MyBase.Add(objHTMLTable, CStr(intTblIndex))

                        intTblIndex = intTblIndex + 1
                    Next objTable
                End If
            Else
                If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                    '== no tables
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "NO Tables were found in the Document.", 6)
                End If
            End If
        End If

        On Error Resume Next

        objColl = Nothing
        objHTMLTable = Nothing

        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 6)
        End If

        Exit Sub
PROC_ERR:
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod(), Err.Number, Err.Description)
        End If

        Resume Next
    End Sub

#End Region 'Private Methods

End Class 'CHTMLTables
