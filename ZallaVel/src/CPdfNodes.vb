''' <summary>
''' Keeps an ordered collection of CPdfNode wrappers around live Acrobat DOM nodes, built on a
''' generic base collection. AddPdfNode wraps each node, lookups by position or key give Nothing
''' instead of failing when the item is absent, and RemovePdfNodeByObject removes the wrapper
''' holding a given live node. A diagnostics object set on the collection is copied to the nodes
''' held at that moment and is used to write trace entries when tracing is on.
''' </summary>
<Microsoft.VisualBasic.ComClass()> _
Public Class CPdfNodes
    Inherits FTCollection.CGeneric_Collection

#Region " Class Level Data "
    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.


#End Region

#Region " Private Enums, Types And Properies "


#End Region

#Region " Public Events "
 
#End Region

#Region " Class Level Data "
    ''' <summary>
    ''' Nothing here means no tracing, so every trace call first checks for Nothing and then
    ''' IsTraceOn.
    ''' </summary>
    Private mobjDiagnostics As EvlaRo.CDiag
#End Region

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property
    
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            ' Errors are ignored so that one node refusing the value does not stop the others from
            ' getting it.
            On Error Resume Next
            mobjDiagnostics = Value
            ' Only nodes already in the collection get the value, and each item is treated as a
            ' CPdfNode.
            For Each objPdfNode As CPdfNode In Me
                objPdfNode.Diagnostics = Value
            Next
        End Set
    End Property
    
    ''' <summary>
    ''' Gives Nothing for a position that does not exist instead of raising an error.
    ''' </summary>
    Default Public ReadOnly Property PdfNode(ByVal intPositionIndex As Integer) As CPdfNode
        Get
            If (Me.ItemExists(intPositionIndex) = True) Then
                Return Me.ItemByIndex(intPositionIndex)
            Else
                Return Nothing
            End If
        End Get
    End Property
    
    Default Public ReadOnly Property PdfNode(ByVal strKey As String) As CPdfNode
        Get
            If (Me.ItemExists(strKey) = True) Then
                Return Me.ItemByKey(strKey)
            Else
                Return Nothing
            End If
        End Get
    End Property
    
    ''' <summary>
    ''' Uses the same lookup as the default indexer, so a missing position also gives Nothing here.
    ''' </summary>
    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CPdfNode
        Get
            If (Me.ItemExists(intPositionIndex) = True) Then
                Return Me.ItemByIndex(intPositionIndex)
            Else
                Return Nothing
            End If
        End Get
    End Property
    
    Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CPdfNode
        Get
            If (Me.ItemExists(strKey) = True) Then
                Return Me.ItemByKey(strKey)
            Else
                Return Nothing
            End If
        End Get
    End Property
    
    Public Sub New()
        
        MyBase.New()

    End Sub
    
    'ADDS NEW NODE TO COLLECTION.
    Public Sub AddPdfNode(ByVal objLiveIPDDomNode As AcrobatAccessLib.IPDDomNode)
        Dim objPdfNode As CPdfNode = Nothing
        
        On Error GoTo RoutineError                              'Turn on error trap.

        ' The inbound trace records only whether the node is Nothing, not the node's contents.
        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                'Call DLL.
                Call mobjDiagnostics.AddTraceEnter(Reflection.MethodBase.GetCurrentMethod, 2)
                Call mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Inbound params -> " & _
                      "(objLiveIPDDomNode=" & IIf((objLiveIPDDomNode Is Nothing), "Nothing", "Something").ToString & ")", 2)
            End If
        End If
        
        ' A Nothing node is still wrapped and added, because nothing rejects it.
        objPdfNode = New CPdfNode
        With objPdfNode
            .LiveIPDDomNode = objLiveIPDDomNode
        End With
        Me.Add(objPdfNode)
        ' The With block is safe when the diagnostics object is Nothing, because its members are
        ' used only inside the IsNot Nothing check.
        With mobjDiagnostics
            If (mobjDiagnostics IsNot Nothing) Then
                If (mobjDiagnostics.IsTraceOn = True) Then
                    'Call DLL.
                    Call .AddTraceDivider("-", 2)
                    Call .AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Add objPdfNode to " & _
                         "collection -> 'mcolPdfNodes.Add(objPdfNode)'.", 2, 0, False)
                    Call .AddTraceDivider("-", 2)
                End If
            End If
        End With

        ' From here on, failures during cleanup and the exit trace are ignored.
        On Error Resume Next                                    'OK TO FAIL.
        objPdfNode = Nothing
        
        If (mobjDiagnostics Is Nothing) Then GoTo RoutineExit
        If (mobjDiagnostics.IsTraceOn = True) Then
            'Call DLL.
            Call mobjDiagnostics.AddTraceExit(Reflection.MethodBase.GetCurrentMethod, 2)
        End If
RoutineExit:
        ' Without this exit, the normal path would fall into the error handler below.
        Exit Sub                                                'Bye!
        
RoutineError:
        ' Err is copied first, so the trace calls cannot change the values before they are logged.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        
        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                'Call DLL.
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 2)
            End If
        End If

        ' Execution goes on after the failing statement, so a failed Add still reaches cleanup and
        ' returns normally.
        Resume Next

    End Sub
    
    ''' <summary>
    ''' Any exception from the base Clear is discarded, and the caller is not told about it.
    ''' </summary>
    Public Overrides Sub Clear()
        Try
            MyBase.Clear()
        Catch objException As Exception
        End Try
    End Sub
    
    ''' <summary>
    ''' If the base check throws, the function ends without a Return, so the caller gets False.
    ''' </summary>
    Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Try
            Return MyBase.ItemExists(intPositionIndex)
        Catch objException As Exception
        End Try
    End Function
    
    Public Function RemovePdfNodeByObject(ByVal objIPDDomNode As AcrobatAccessLib.IPDDomNode) As Boolean
        Dim intPdfNodeIdx As Integer
        Dim objPdfNode As CPdfNode
        Dim blnPdfNodeRemoved As Boolean = False

        On Error GoTo RoutineError                              'Turn on error trap.

        ' Only the first wrapper whose node is the same reference (Is) is removed, and Exit For
        ' stops the loop before the shifted positions matter.
        For intPdfNodeIdx = 1 To Me.Count
            objPdfNode = Me.PdfNode(intPdfNodeIdx)
            If (objIPDDomNode Is objPdfNode.LiveIPDDomNode) Then
                Me.RemoveAt(intPdfNodeIdx)
                blnPdfNodeRemoved = True
                Exit For
            End If
        Next intPdfNodeIdx

        On Error Resume Next                                    'OK TO FAIL.
        objPdfNode = Nothing
        ' This Return keeps the normal path out of the error handler below.
        Return blnPdfNodeRemoved

RoutineError:
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        If (mobjDiagnostics IsNot Nothing) Then
            If (mobjDiagnostics.IsTraceOn = True) Then
                'Call DLL.
                Call mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, intErrNumber, strErrDescription, 0)
            End If
        End If

        ' The error is traced at level 0 and execution continues, so the result shows only whether
        ' a removal happened.
        Resume Next

    End Function

End Class
