Option Strict On
Option Explicit On

Imports FTCollection.CGeneric_Collection
Imports EvlaRo.CDiag
Imports GalvoTra

''' <summary>
''' Typed list of CEditionInfo items over CGeneric_Collection, exposed to COM. Lookups by position
''' or key return Nothing instead of raising when the item is missing.
''' </summary>
<ComClass()> Public Class CEditionInfos
	Inherits FTCollection.CGeneric_Collection

	Private mobjDiagnostics As EvlaRo.CDiag


	'SUBOBJECT ACCESS
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property
    ''' <summary>
    ''' When Diagnostics is Nothing, every trace call in this class is skipped, so tracing is
    ''' optional.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'''''''''''     INDEXED (BY POSITION OR BY KEY) ACCESS TO SUBOBJECTS    '''''''''''''''''''
	'''''''''''  They return Nothing if the object doesn't exist.          '''''''''''''''''''
	'''''''''''  You have to test if return value is Nothing               '''''''''''''''''''
	'''''''''''  BEFORE any use of the returned object!                    '''''''''''''''''''
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public ReadOnly Property EditionInfo(ByVal intPositionIndex As Integer) As CEditionInfo
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), CEditionInfo)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property EditionInfo(ByVal strKey As String) As CEditionInfo
        Get
            If MyBase.ItemExists(strKey) Then
                Return CType(MyBase.ItemByKey(strKey), CEditionInfo)
            Else
                Return Nothing
            End If
        End Get
    End Property


    '''''''''''''''''''''''''''''''''''''''''''''
    'NEW SUBCOLLECTION
    'NO NEED TO CREATE A NEW SUBCOLLECTION
    '''''''''''''''''''
    '''''''''''''''''''''''''''''''''''''''''''''
	'''''''''''''''''''''''''''''''''''''''''
	'''''''''''' ITEM ACCESS METHODS '''''''''''
	'''''''''''''''''''''''''''''''''''''''''
    'INDEXING method
	'Usually, define intPositionIndex
    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CEditionInfo
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Return CType(MyBase.ItemByIndex(intPositionIndex), CEditionInfo)
            Else
                Return Nothing
            End If
        End Get
    End Property
    'GET ITEM BY KEY METHOD (if there is a key collection)
    'Usually, define strKey as the real key collection
    Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CEditionInfo
        Get
            If MyBase.ItemExists(strKey) Then
                Return CType(MyBase.ItemByKey(strKey), CEditionInfo)
            Else
                Return Nothing
            End If
        End Get
    End Property
	'EXISTENCIAL methods
    Public ReadOnly Property ItemExistsByKey(ByVal strKey As String) As Boolean
        Get
            Return MyBase.ItemExists(strKey)
        End Get
    End Property
    Public ReadOnly Property ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Get
            Return MyBase.ItemExists(intPositionIndex)
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''
    '''''''''' CLASS CONSTRUCTOR '''''''''
    '''''''''''''''''''''''''''''''''''''''
    Public Sub New()
        'Constructor of the class
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''' COLLECTION OPERATIONS '''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''
	Public Function AddItemByObject(ByVal objEditionInfo As CEditionInfo) As Boolean
        Dim blnResult As Boolean = False

        On Error GoTo ProcError

        MyBase.Add(objEditionInfo)
		blnResult = True

ProcExit:
        On Error Resume Next
        AddItemByObject = blnResult
        Exit Function

ProcError:
        Resume ProcExit
    End Function
	Public Overrides Sub Clear()
        Try
            ' Any exception from the base Clear is swallowed, so Copy goes on even if clearing
            ' fails.
            MyBase.Clear()
        Catch err As Exception
        End Try
	End Sub
	'This method copies the incoming objSourceObjects structure into the class
    Public Overloads Sub Copy(ByRef objSourceObjects As CEditionInfos, _
            ByVal blnClearDestinationBefCopy As Boolean) 'IN
        Dim lngErrNumber As Integer
        Dim strErrDesc As String
        Dim objCurr As CEditionInfo

        On Error GoTo ProcError

        ' A Nothing source only writes a trace; the destination is left untouched even when
        ' blnClearDestinationBefCopy is True.
        If objSourceObjects Is Nothing Then
            If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                'Send a TraceSync message
                mobjDiagnostics.AddTraceItem(Reflection.MethodBase.GetCurrentMethod, "Incoming objSourceObjects (CEditionInfos) is NOTHING -> Exit Funct")
            End If
        Else
            ' Without clearing, copied items are appended after the existing ones, so 3 existing
            ' items plus 2 copied ones give a Count of 5.
            If blnClearDestinationBefCopy Then
                Me.Clear()
            End If

            For Each objSource As CEditionInfo In objSourceObjects
                ' Each source item is copied into a new CEditionInfo, so the destination never
                ' holds the source's own item objects.
                objCurr = New CEditionInfo
                objCurr.Copy(objSource)
                'Insert the copied object into the INTERNAL Data Collection
                MyBase.Add(objCurr)
            Next
        End If

ProcExit:
        'Clean up and Exit
        On Error Resume Next
        objCurr = Nothing
        Exit Sub

ProcError:
        lngErrNumber = Err.Number
        strErrDesc = Err.Description

        If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            'Add the error to the Tracing process
            mobjDiagnostics.AddTraceErr(Reflection.MethodBase.GetCurrentMethod, lngErrNumber, strErrDesc)
        End If

        ' Resume Next continues at the statement after the one that raised, so an error inside the
        ' loop does not stop the remaining items.
        Resume Next
	End Sub

    '''''''''''''''''''''''''''''''''''''''''''''
	'FILE PROCESSING
    'Only FILE PROCESSING -> NO FILE PROCESSING CODE NEEDED
    '''''''''''''''''''''''''''''''''''''''''''''

End Class
