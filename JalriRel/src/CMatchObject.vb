Imports GalvoTra
Imports EvlaRo
Imports FTWin32
Imports System.Runtime.InteropServices

''' <summary>
''' A versatile class to use for both Name and Instance matching.  Contains expanded information regarding the
'''     string comparison results.
''' </summary>
''' <remarks></remarks>
<ComClass()> _
Public Class CMatchObject
    Implements [IDisposable]

    ''' <summary>
    ''' The constructor does not set this. Assigning the Diagnostics property is the only way to
    ''' attach it, and that also passes it on to the helper.
    ''' </summary>
    Private mobjDiagnostics As CDiag
    ''' <summary>
    ''' Created in the constructor and released in Dispose; every comparison is delegated to it.
    ''' </summary>
    Private mobjTargetHelper As CTarget_Helper
    ''' <summary>
    ''' The running totals are only added to in AddComparisonString and are zeroed when the
    ''' arrays are resized without preserving. The indexed setters never touch them.
    ''' </summary>
    Private mintTotalMatchedCharCount As Integer
    Private mintTotalUnmatchedCharCount As Integer
    ''' <summary>
    ''' mintArraySize is both the number of stored comparisons and the upper bound of every
    ''' parallel array below. Rows live at indexes 1 to mintArraySize and index 0 is an unused
    ''' slot, so after three AddComparisonString calls each array has bound 3 and four elements.
    ''' </summary>
    Private mintArraySize As Integer
    ''' <summary>
    ''' All nine arrays are resized together in SetArraySizes and must keep the same upper
    ''' bound, because one index ties an object string, target, method, counts and description
    ''' into a single comparison.
    ''' </summary>
    Private maryComparisonMethod() As genmMatchComparisonMethod    'the comparison method used to 
    Private maryObjectString() As String
    Private maryTargetString() As String
    Private maryMatchString() As String    'the largest substring that was matched between the object and target
    Private maryIsExactMatch() As Boolean
    Private maryMinMatchedCharCount() As Integer
    Private maryMatchedCharCount() As Integer
    Private maryUnmatchedCharCount() As Integer
    Private maryDescription() As String

    'these properties are used for several purposes such as Instance Matching
    Private mblnMarkedForDeletion As Boolean
    ''' <summary>
    ''' Initialize sets this to 0, which lies outside the 1-based range and so marks no
    ''' associated item.
    ''' </summary>
    Private mintExtCollectionIndex As Integer  'this is mainly for referencing & retreaving the external object/item that this CMatchObject is referencing

    ''' <summary>
    ''' Set once Dispose(Boolean) has run, so later calls skip the tracing and teardown.
    ''' </summary>
    Private mblnDisposedValue As Boolean

#Region "Properties"

    ''' <summary>
    ''' Returns the number of arrays used to store numerical data
    ''' </summary>
    Public ReadOnly Property ArraySize() As Integer
        Get
            ' This is the count of stored comparisons; each array holds one element more
            ' because of slot 0.
            ArraySize = mintArraySize
        End Get
    End Property

    Public Property ComparisonMethod(ByVal intAryIndex As Integer) As genmMatchComparisonMethod
        Get
            ' Index 0 and anything above the upper bound are rejected here, as in every
            ' indexed property, so slot 0 is never read or written through the public
            ' properties.
            If intAryIndex > 0 And intAryIndex <= maryComparisonMethod.GetUpperBound(0) Then
                ComparisonMethod = maryComparisonMethod(intAryIndex)
            Else
                ' Nothing converts to the enum's zero value, which cannot be told apart from a
                ' stored method with that value.
                ComparisonMethod = Nothing
            End If
        End Get
        Set(ByVal value As genmMatchComparisonMethod)
            ' An out-of-range index is ignored without any error or trace.
            If intAryIndex > 0 And intAryIndex <= maryComparisonMethod.GetUpperBound(0) Then
                maryComparisonMethod(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(ComparisonMethod)
    ''' </summary>
    Public ReadOnly Property ComparisonMethod_ArrayUBound() As Integer
        Get
            ComparisonMethod_ArrayUBound = maryComparisonMethod.GetUpperBound(0)
        End Get
    End Property

    Public Property Description(ByVal intAryIndex As Integer) As String
        Get
            If intAryIndex > 0 And intAryIndex <= maryDescription.GetUpperBound(0) Then
                Description = maryDescription(intAryIndex)
            Else
                Description = ""    'not found, so return an empty string instead of nothing (nothing looks like an error and empty string looks like not found)
            End If
        End Get
        Set(ByVal value As String)
            If intAryIndex > 0 And intAryIndex <= maryDescription.GetUpperBound(0) Then
                maryDescription(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(Description)
    ''' </summary>
    Public ReadOnly Property Description_ArrayUBound() As Integer
        Get
            Description_ArrayUBound = maryDescription.GetUpperBound(0)
        End Get
    End Property

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal value As CDiag)
            'enable the diagnostics for CMatchObject and its members
            mobjDiagnostics = value
            ' The same CDiag is handed to the helper, so the helper must exist. After Dispose
            ' it is Nothing and setting this property raises an exception.
            mobjTargetHelper.Diagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' this property allows the developer to associate this match object with an object/item in an external
    '''     collection associated with a 3rd party object.  This is mainly intended for instance or object match testing.
    ''' </summary>
    ''' <value>The external collections Item index (1 based index)</value>
    ''' <remarks></remarks>
    Public Property ExtCollectionIndex() As Integer
        Get
            ExtCollectionIndex = mintExtCollectionIndex
        End Get
        Set(ByVal value As Integer)
            mintExtCollectionIndex = value
        End Set
    End Property

    ''' <summary>
    '''  true if the comparision method resulted in complete matching all the characters in object string
    ''' </summary>
    Public Property IsExactMatch(ByVal intAryIndex As Integer) As Boolean
        Get
            If intAryIndex > 0 And intAryIndex <= maryIsExactMatch.GetUpperBound(0) Then
                IsExactMatch = maryIsExactMatch(intAryIndex)
            Else
                IsExactMatch = False
            End If
        End Get
        Set(ByVal value As Boolean)
            If intAryIndex > 0 And intAryIndex <= maryIsExactMatch.GetUpperBound(0) Then
                maryIsExactMatch(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(IsExactMatch)
    ''' </summary>
    Public ReadOnly Property IsExactMatch_ArrayUBound() As Integer
        Get
            IsExactMatch_ArrayUBound = maryIsExactMatch.GetUpperBound(0)
        End Get
    End Property

    Public Property MarkedForDeletion() As Boolean
        Get
            MarkedForDeletion = mblnMarkedForDeletion
        End Get
        Set(ByVal value As Boolean)
            mblnMarkedForDeletion = value
        End Set
    End Property

    Public Property MatchedCharCount(ByVal intAryIndex As Integer) As Integer
        Get
            If intAryIndex > 0 And intAryIndex <= maryMatchedCharCount.GetUpperBound(0) Then
                MatchedCharCount = maryMatchedCharCount(intAryIndex)
            Else
                ' Nothing converts to 0 for Integer, so an out-of-range index reads the same
                ' as a stored count of zero.
                MatchedCharCount = Nothing
            End If
        End Get
        Set(ByVal value As Integer)
            If intAryIndex > 0 And intAryIndex <= maryMatchedCharCount.GetUpperBound(0) Then
                maryMatchedCharCount(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(MatchedCharCount)
    ''' </summary>
    Public ReadOnly Property MatchedCharCount_ArrayUBound() As Integer
        Get
            MatchedCharCount_ArrayUBound = maryMatchedCharCount.GetUpperBound(0)
        End Get
    End Property

    Public Property MatchString(ByVal intAryIndex As Integer) As String
        Get
            If intAryIndex > 0 And intAryIndex <= maryMatchString.GetUpperBound(0) Then
                MatchString = maryMatchString(intAryIndex)
            Else
                MatchString = ""    'not found, so return an empty string instead of nothing (nothing looks like an error and empty string looks like not found)
            End If
        End Get
        Set(ByVal value As String)
            If intAryIndex > 0 And intAryIndex <= maryMatchString.GetUpperBound(0) Then
                maryMatchString(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(MatchString)
    ''' </summary>
    Public ReadOnly Property MatchString_ArrayUBound() As Integer
        Get
            MatchString_ArrayUBound = maryMatchString.GetUpperBound(0)
        End Get
    End Property

    Public Property MinMatchedCharCount(ByVal intAryIndex As Integer) As Integer
        Get
            If intAryIndex > 0 And intAryIndex <= maryMinMatchedCharCount.GetUpperBound(0) Then
                MinMatchedCharCount = maryMinMatchedCharCount(intAryIndex)
            Else
                MinMatchedCharCount = Nothing
            End If
        End Get
        Set(ByVal value As Integer)
            If intAryIndex > 0 And intAryIndex <= maryMinMatchedCharCount.GetUpperBound(0) Then
                maryMinMatchedCharCount(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(MinMatchedCharCount)
    ''' </summary>
    Public ReadOnly Property MinMatchedCharCount_ArrayUBound() As Integer
        Get
            MinMatchedCharCount_ArrayUBound = maryMinMatchedCharCount.GetUpperBound(0)
        End Get
    End Property

    Public Property ObjectString(ByVal intAryIndex As Integer) As String
        Get
            If intAryIndex > 0 And intAryIndex <= maryObjectString.GetUpperBound(0) Then
                ObjectString = maryObjectString(intAryIndex)
            Else
                ObjectString = ""    'not found, so return an empty string instead of nothing (nothing looks like an error and empty string looks like not found)
            End If
        End Get
        Set(ByVal value As String)
            If intAryIndex > 0 And intAryIndex <= maryObjectString.GetUpperBound(0) Then
                maryObjectString(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(ObjectString)
    ''' </summary>
    Public ReadOnly Property ObjectString_ArrayUBound() As Integer
        Get
            ObjectString_ArrayUBound = maryObjectString.GetUpperBound(0)
        End Get
    End Property

    Public Property TargetString(ByVal intAryIndex As Integer) As String
        Get
            If intAryIndex > 0 And intAryIndex <= maryTargetString.GetUpperBound(0) Then
                TargetString = maryTargetString(intAryIndex)
            Else
                TargetString = ""    'not found, so return an empty string instead of nothing (nothing looks like an error and empty string looks like not found)
            End If
        End Get
        Set(ByVal value As String)
            If intAryIndex > 0 And intAryIndex <= maryTargetString.GetUpperBound(0) Then
                maryTargetString(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(TargetString)
    ''' </summary>
    Public ReadOnly Property TargetString_ArrayUBound() As Integer
        Get
            TargetString_ArrayUBound = maryTargetString.GetUpperBound(0)
        End Get
    End Property

    ''' <summary>
    ''' This is the sum of matched counts from comparisons whose matched count reached their
    ''' minimum. It is not refreshed when the indexed setters change stored counts, so it can
    ''' differ from CalculateTotalMatchedCharCount.
    ''' </summary>
    Public ReadOnly Property TotalMatchedCharCount() As Integer
        Get
            TotalMatchedCharCount = mintTotalMatchedCharCount
        End Get
    End Property

    ''' <summary>
    ''' this property is the sum of all UnMatchedCharCount data points that were not matching
    ''' </summary>
    Public ReadOnly Property TotalUnmatchedCharCount() As Integer
        Get
            TotalUnmatchedCharCount = mintTotalUnmatchedCharCount
        End Get
    End Property

    Public Property UnmatchedCharCount(ByVal intAryIndex As Integer) As Integer
        Get
            If intAryIndex > 0 And intAryIndex <= maryUnmatchedCharCount.GetUpperBound(0) Then
                UnmatchedCharCount = maryUnmatchedCharCount(intAryIndex)
            Else
                UnmatchedCharCount = Nothing
            End If

        End Get
        Set(ByVal value As Integer)
            If intAryIndex > 0 And intAryIndex <= maryUnmatchedCharCount.GetUpperBound(0) Then
                maryUnmatchedCharCount(intAryIndex) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' returns the array's upper bound via Ubound(UnmatchedCharCount)
    ''' </summary>
    Public ReadOnly Property UnmatchedCharCount_ArrayUBound() As Integer
        Get
            UnmatchedCharCount_ArrayUBound = maryUnmatchedCharCount.GetUpperBound(0)
        End Get
    End Property

#End Region


    Public Sub New()

        ' Exceptions from creating the helper or from Initialize are swallowed. No diagnostics
        ' are attached yet, so a failure here leaves no trace.
        Try
            'create a helper object
            mobjTargetHelper = New CTarget_Helper(False)

            'initialize this object
            Initialize()

            'dont set the diag object, allow the setting of the
            'property to do it for the class and its members

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Disposal only drops the references to the helper and the diagnostics object; it does not
    ''' call Dispose on either of them.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)

        On Error GoTo ErrHandler

        If Me.mblnDisposedValue = False Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn = True Then
                    Me.mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod())
                    If blnDisposing = True Then
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnDisposing = True -> " & "Explicitly called programmatically")
                    Else
                        Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnDisposing = False -> " & "Called by Garbage Collection via Finalize() method")
                    End If
                End If
            End If

            'Target_Helper()/Diagnostic collaboration -
            Me.mobjTargetHelper = Nothing

            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn = True Then
                    Me.mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod())
                End If
            End If
            ' The diagnostics reference is cleared last so the enter and exit traces above can
            ' still use it.
            Me.mobjDiagnostics = Nothing
        End If
        ' This runs outside the If, so a second call only sets the flag again and does nothing
        ' else.
        Me.mblnDisposedValue = True
        On Error Resume Next
        Return

' Resume Next skips the failing statement and disposal carries on, so the disposed flag still ends
' up set.
ErrHandler:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
            End If

        End If
        Resume Next

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Finalization is suppressed because the explicit call has already done the teardown.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The objectstring is matched against the target string and then values are recorded and stored in this object
    ''' </summary>
    ''' <param name="strObject">the object string</param>
    ''' <param name="strTarget">the target string</param>
    ''' <param name="intMinMatchedCharCount">the minimum character count required for a successful match</param>
    ''' <param name="venmComparisonMethod">the string comparison method</param>
    ''' <param name="strDescription">a description for this particular comparison</param>
    ''' <remarks></remarks>
    Public Sub AddComparisonString(ByVal strObject As String, _
                                 ByVal strTarget As String, _
                                 ByVal intMinMatchedCharCount As Integer, _
                                 ByVal venmComparisonMethod As genmMatchComparisonMethod, _
                                 ByVal strDescription As String)

        'these are temp variables used in this funct
        Dim strMatchString As String = ""
        Dim intMatchedCharCount As Integer = 0
        Dim intUnmatchedCharCount As Integer = 0

        ' Any runtime error in this method is traced when tracing is on and then skipped by
        ' Resume Next. It is never raised to the caller, so a row can be stored with only part
        ' of its data.
        On Error GoTo ErrHandler

        'set the array sizes
        SetArraySizes(mintArraySize + 1, True)

        'fill the arrays with data so that they can be manipulated below
        maryObjectString(mintArraySize) = strObject
        ' The arrays have just grown by one with data preserved, so mintArraySize now points
        ' at the new row, for example moving from 2 to 3. Inputs are stored before the helper
        ' runs, so the row exists even if the comparison fails.
        maryTargetString(mintArraySize) = strTarget
        maryMinMatchedCharCount(mintArraySize) = intMinMatchedCharCount
        maryComparisonMethod(mintArraySize) = venmComparisonMethod
        maryDescription(mintArraySize) = strDescription

        'switch on the comparison method
        Select Case venmComparisonMethod
            ' Any other method value falls through, leaving a matched count of 0, an unmatched
            ' count of 0 and an empty match string.
            Case genmMatchComparisonMethod.PartialMatch
                'get the best match
                intMatchedCharCount = mobjTargetHelper.GetBestStringMatch(strObject, strTarget, strMatchString, intUnmatchedCharCount)
            Case genmMatchComparisonMethod.MatchingFrontChars
                'get the best match from the front chars
                intMatchedCharCount = mobjTargetHelper.GetMatchingFrontChars(strObject, strTarget, strMatchString, intUnmatchedCharCount)
            Case genmMatchComparisonMethod.MatchingTrailingChars
                'get the best match from the trailing chars
                intMatchedCharCount = mobjTargetHelper.GetMatchingTrailingChars(strObject, strTarget, strMatchString, intUnmatchedCharCount)
        End Select

        'set the exact match property
        If intMatchedCharCount = Len(strTarget) And intUnmatchedCharCount = 0 Then
            ' Exactness is measured against the target's length, not the object's. Target
            ' "ABC" with 3 matched and 0 unmatched is exact, but 3 matched and 1 unmatched is
            ' not. Len of an empty or Nothing target is 0, so a comparison that matched
            ' nothing with no unmatched characters also counts as exact.
            maryIsExactMatch(mintArraySize) = True
        Else
            maryIsExactMatch(mintArraySize) = False
        End If

        maryMatchString(mintArraySize) = strMatchString
        maryMatchedCharCount(mintArraySize) = intMatchedCharCount
        maryUnmatchedCharCount(mintArraySize) = intUnmatchedCharCount

        'only record accumulate the matched and unmatched char counts if the comparison was successful
        If intMatchedCharCount >= intMinMatchedCharCount Then
            ' Only comparisons that reach their own minimum are accumulated. With a minimum of
            ' 3, a result of 2 matched still stores the row but adds nothing to either total.
            mintTotalMatchedCharCount += intMatchedCharCount
            mintTotalUnmatchedCharCount += intUnmatchedCharCount
        End If

        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Successfully Added -> " & GetDiagInfoStr(mintArraySize), 4)
            End If
        End If

        On Error Resume Next
        Exit Sub

ErrHandler:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
            End If

        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the total sum of maryMatchedCharCount().  This data value stores the individual 
    '''     MatchedCharCount returned from the most recent AddComparisonString(). If the next set of
    '''     values generate a new MatchedCharCount then the new value is ADDED to the TotalMatchedCharCount.
    ''' </summary>
    ''' <param name="blnApplyMinMatchedCharCount">Optional flag to either consider or ignore that MinMatchedCharCount data
    '''     point.  True == 'Inlude in the total; False = 'Dont include in the total'. Optional, default = True</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculateTotalMatchedCharCount(Optional ByVal blnApplyMinMatchedCharCount As Boolean = True) As Integer

        Dim intTotalMatchedCharCount As Integer = Nothing
        Dim intTemp As Integer = Nothing
        Dim intIndex As Integer = Nothing

        On Error GoTo ErrHandler

        'get all the matchedcharlen values and sum them up
        With Me.maryMatchedCharCount
            ' The loop starts at 1 because slot 0 holds no comparison.
            For intIndex = 1 To .GetUpperBound(0)
                If blnApplyMinMatchedCharCount = True Then
                    ' Each row is checked against its own stored minimum, so with the default
                    ' True the result equals the running total as long as no setter changed
                    ' the counts. With False, failed comparisons are added too: counts 5 and 2
                    ' with minimums 3 and 3 give 5 with True and 7 with False.
                    If Me.maryMatchedCharCount(intIndex) >= Me.maryMinMatchedCharCount(intIndex) Then
                        intTemp = intTemp + Me.maryMatchedCharCount(intIndex)
                    End If
                Else
                    intTemp = intTemp + Me.maryMatchedCharCount(intIndex)
                End If
            Next intIndex
        End With

        CalculateTotalMatchedCharCount = intTemp
        On Error Resume Next
        Exit Function

ErrHandler:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
            End If

        End If
        Resume Next

    End Function

    Public Sub Clear()

    End Sub

    ''' <summary>
    ''' Copies every row, both running totals and ExtCollectionIndex from objSource.
    ''' MarkedForDeletion keeps this object's own value, and a Nothing source leaves this object
    ''' unchanged.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CMatchObject)

        On Error GoTo ErrHandler

        Dim intIndex As Integer

        If objSource Is Nothing Then
            If Me.mobjDiagnostics IsNot Nothing Then
                If Me.mobjDiagnostics.IsTraceOn = True Then
                    Me.mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Incoming objSource (CMatchObject) is NOTHING -> Exit Funct")
                End If
            End If
            Exit Sub
        End If

        ' Diagnostics is taken over first so that errors in the rest of the copy are traced
        ' through the source's CDiag.
        Me.Diagnostics = objSource.Diagnostics

        ' Resizing without preserving zeroes both running totals, so the totals must be copied
        ' after this call, never before it.
        Me.SetArraySizes(objSource.ArraySize, False)

        Me.mintTotalMatchedCharCount = objSource.TotalMatchedCharCount
        Me.mintTotalUnmatchedCharCount = objSource.TotalUnmatchedCharCount

        'fill the arrays with data so that they can be manipulated below
        For intIndex = 0 To objSource.ComparisonMethod_ArrayUBound
            ' The loops start at 0, but the source's getters reject index 0, so slot 0 here
            ' receives Nothing, "", False or 0 rather than the source's raw slot.
            Me.maryComparisonMethod(intIndex) = objSource.ComparisonMethod(intIndex)
        Next

        For intIndex = 0 To objSource.ObjectString_ArrayUBound
            Me.maryObjectString(intIndex) = objSource.ObjectString(intIndex)
        Next

        For intIndex = 0 To objSource.TargetString_ArrayUBound
            Me.maryTargetString(intIndex) = objSource.TargetString(intIndex)
        Next

        For intIndex = 0 To objSource.MatchString_ArrayUBound
            Me.maryMatchString(intIndex) = objSource.MatchString(intIndex)
        Next

        For intIndex = 0 To objSource.IsExactMatch_ArrayUBound
            Me.maryIsExactMatch(intIndex) = objSource.IsExactMatch(intIndex)
        Next

        For intIndex = 0 To objSource.MinMatchedCharCount_ArrayUBound
            Me.maryMinMatchedCharCount(intIndex) = objSource.MinMatchedCharCount(intIndex)
        Next

        For intIndex = 0 To objSource.MatchedCharCount_ArrayUBound
            Me.maryMatchedCharCount(intIndex) = objSource.MatchedCharCount(intIndex)
        Next

        For intIndex = 0 To objSource.UnmatchedCharCount_ArrayUBound
            Me.maryUnmatchedCharCount(intIndex) = objSource.UnmatchedCharCount(intIndex)
        Next

        For intIndex = 0 To objSource.Description_ArrayUBound
            Me.maryDescription(intIndex) = objSource.Description(intIndex)
        Next

        Me.ExtCollectionIndex = objSource.ExtCollectionIndex


        On Error Resume Next
        Exit Sub
ErrHandler:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns a formated string contaning info regarding the specified ArrayIndex
    ''' </summary>
    ''' <param name="intAryIndex">The specified ArrayIndex</param>
    ''' <returns>the string</returns>
    ''' <remarks></remarks>
    Public Function GetDiagInfoStr(ByVal intAryIndex As Integer) As String

        Dim strTemp As String = ""

        On Error GoTo ErrHandler

        GetDiagInfoStr = ""

        strTemp = "Comparison(" & intAryIndex & ") -> "
        ' Unlike the indexed properties, this reads the arrays directly. Index 0 therefore
        ' gives the empty slot's values, and an index above the bound makes each line raise.
        ' Those lines are skipped, so the returned text simply lacks their fields.
        strTemp = strTemp & "Desc[" & maryDescription(intAryIndex) & "]; "

        If maryIsExactMatch(intAryIndex) = True Then
            strTemp = strTemp & "Exact[T]; "
        Else
            strTemp = strTemp & "Exact[F]; "
        End If

        strTemp = strTemp & "Matched[" & maryMatchedCharCount(intAryIndex) & "]; "
        strTemp = strTemp & "Unmatched[" & maryUnmatchedCharCount(intAryIndex) & "]; "

        strTemp = strTemp & "MatchStr[" & maryMatchString(intAryIndex) & "]; "
        strTemp = strTemp & "ObjectStr[" & maryObjectString(intAryIndex) & "]; "
        strTemp = strTemp & "TargetStr[" & maryTargetString(intAryIndex) & "]; "

        ' ToString gives the enum member's name, or its number if the value has no name.
        strTemp = strTemp & "Method[" & maryComparisonMethod(intAryIndex).ToString & "]; "

        strTemp = strTemp & "MinMatchedCount[" & maryMinMatchedCharCount(intAryIndex) & "]"

        On Error Resume Next

        'return the value
        GetDiagInfoStr = strTemp


        Exit Function

ErrHandler:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
            End If
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the MatchString data point identified by the specified Description
    ''' </summary>
    ''' <param name="strDescription">the specified Description value</param>
    ''' <returns>the MatchString value</returns>
    ''' <remarks></remarks>
    Public Function GetMatchStringByDescription(ByVal strDescription As String) As String

        Dim intIndex As Integer = Nothing

        On Error GoTo ErrHandler

        ' This "" is the result when no description matches or no comparisons are stored.
        GetMatchStringByDescription = ""

        'cycle thru the array until a match
        For intIndex = 1 To maryDescription.GetUpperBound(0)
            ' The first row with an equal description wins and later duplicates are never
            ' returned. VB's = treats Nothing and "" as equal, so an empty search text also
            ' matches descriptions stored as Nothing.
            If maryDescription(intIndex) = strDescription Then
                'get the matchstring
                GetMatchStringByDescription = Me.MatchString(intIndex)
                Exit For
            End If
        Next intIndex

        On Error Resume Next
        Exit Function
ErrHandler:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
            End If
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Resets to no comparisons: single-slot arrays with bound 0, totals zeroed through
    ''' SetArraySizes, MarkedForDeletion False and ExtCollectionIndex 0. The diagnostics object
    ''' and the helper are kept.
    ''' </summary>
    Public Sub Initialize()

        On Error GoTo ErrHandler

        'dont set the diag object, allow the setting of the
        'property to do it for the class and its members

        'set the arrays to zero size
        SetArraySizes(0, False)


        'mblnMarkedForDeletion - by default it is Nothing
        mblnMarkedForDeletion = False

        'set the ExtCollectionIndex to nothing
        mintExtCollectionIndex = Nothing

        On Error Resume Next
        Exit Sub

ErrHandler:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
            End If
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Preserves data when the intArySize is increased and preserverArrayData is TRUE
    ''' </summary>
    ''' <param name="intArySize">the integer value for the Array Size</param>
    ''' <param name="blnPreserveArrayData">a boolean (vbTrue/vbFalse) flag to preserver array data when it is being resized</param>
    Public Sub SetArraySizes(ByVal intArySize As Integer, ByVal blnPreserveArrayData As Boolean)

        ' intArySize becomes the upper bound of every array and the comparison count, so
        ' SetArraySizes(3, ...) yields four elements with rows 1 to 3.
        On Error GoTo ErrHandler

        'set the array size
        mintArraySize = intArySize

        ' With preservation the totals are left as they are. Shrinking then drops rows above
        ' the new bound while the totals still include them.
        If blnPreserveArrayData = True Then
            'redialate the arrays and KEEP the existing dta
            ReDim Preserve maryComparisonMethod(intArySize)
            ReDim Preserve maryObjectString(intArySize)
            ReDim Preserve maryTargetString(intArySize)
            ReDim Preserve maryMatchString(intArySize)
            ReDim Preserve maryIsExactMatch(intArySize)
            ReDim Preserve maryMinMatchedCharCount(intArySize)
            ReDim Preserve maryMatchedCharCount(intArySize)
            ReDim Preserve maryUnmatchedCharCount(intArySize)
            ReDim Preserve maryDescription(intArySize)
        Else
            'reset this data
            mintTotalMatchedCharCount = 0
            ' Without preservation every row and both totals are wiped; Initialize and Copy
            ' rely on this.
            mintTotalUnmatchedCharCount = 0

            'redimension the arrays and erase the data
            ReDim maryComparisonMethod(intArySize)
            ReDim maryObjectString(intArySize)
            ReDim maryTargetString(intArySize)
            ReDim maryMatchString(intArySize)
            ReDim maryIsExactMatch(intArySize)
            ReDim maryMinMatchedCharCount(intArySize)
            ReDim maryMatchedCharCount(intArySize)
            ReDim maryUnmatchedCharCount(intArySize)
            ReDim maryDescription(intArySize)
        End If

        On Error Resume Next
        Exit Sub

ErrHandler:
        If Me.mobjDiagnostics IsNot Nothing Then
            If Me.mobjDiagnostics.IsTraceOn = True Then
                Me.mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), Err.Number, Err.Description)
            End If
        End If
        Resume Next
    End Sub

End Class
