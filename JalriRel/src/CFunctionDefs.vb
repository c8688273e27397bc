' Builds a catalog of formula function definitions when the object is constructed, then answers
' lookups into it by name or by position. Each entry records a name, a category, a group, a
' description, example text, a return type and an ordered list of parameters. The constructor
' first creates the helper whose QuoteWrap composes many example strings, then runs
' SetupFunctionDefs, which configures one CFunctionDef at a time and adds it to the inherited
' collection under its own name. The read members check ItemExists before fetching, directly or
' through FunctionDef or Item, and return Nothing when a key or position is absent. Failures are
' absorbed rather than raised: empty Catch blocks and On Error handlers that Resume Next turn
' errors into Nothing, False or a skipped statement.
Option Strict On
Option Explicit On
Imports FTCollection
Imports GalvoTra
Imports FTWin32

''' <summary>
''' A COM-visible collection of CFunctionDef objects whose public members are exposed to COM
''' clients. All storage is left to CGeneric_Collection, reached only through Add, ItemExists,
''' ItemByIndex, ItemByKey, Clear and Count.
''' </summary>
<ComClass()> _
Public Class CFunctionDefs
    Inherits CGeneric_Collection

#Region "Class /Module /Procedure Level Variables"

    ''' <summary>
    ''' Created in the constructor before the catalog is filled. It is read only by
    ''' SetupFunctionDefs, where many Example assignments call its QuoteWrap with True, so it has to
    ''' exist before that routine runs.
    ''' </summary>
    Private mobjFTWin32 As CWin32Helper


#End Region

#Region "Constructors / Destructors"
    ''' <summary>
    ''' Constructing the object is what fills the catalog: base setup, then the helper, then every
    ''' definition. Any exception is swallowed, so a caller can get an object that holds fewer
    ''' definitions than SetupFunctionDefs lists, or none, and no error is reported.
    ''' </summary>
    Public Sub New()
        ' Base construction runs first so that the inherited storage is ready for the MyBase.Add
        ' calls made during setup.
        MyBase.New
        Try
            ' If creating the helper throws, control jumps straight to the Catch,
            ' SetupFunctionDefs is never called, and the collection stays empty.
            mobjFTWin32 = New CWin32Helper
            ' Errors raised inside this call are caught by its own On Error handler rather than by
            ' this Catch, so one failing statement there does not stop the entries that follow it.
            SetupFunctionDefs()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Empties the inherited storage. SetupFunctionDefs is private and is called only from the
    ''' constructor, so nothing in this class adds the definitions back after a Clear.
    ''' </summary>
    Public Overloads Overrides Sub Clear()
        Try
            ' Any exception from the base Clear is discarded, so the caller cannot tell a failed
            ' clear from a successful one.
            MyBase.Clear()
        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "Private Methods"

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Looks a definition up by name. The String argument binds to the String overload of
    ''' FunctionDef, so the name is used as the collection key exactly as it was registered in
    ''' SetupFunctionDefs, for example "Abs" or "ZeroFillDate".
    ''' </summary>
    Public Function GetFunctionDefByName(ByVal strFunctionName As String) As CFunctionDef
        ' If the lookup raises, control moves to L0 instead of passing the error up to the caller.
        On Error GoTo L0
        GetFunctionDefByName = FunctionDef(strFunctionName)
        Exit Function
    L0:
        ' Resume Next continues at the statement after the failing assignment, which is Exit
        ' Function. The function therefore returns its default value, Nothing, just as it does for
        ' a name that is not registered.
        Resume Next
    End Function

    ''' <summary>
    ''' Reports whether a definition is stored under the given key by asking the base ItemExists.
    ''' blnDidExist starts as False and changes only after a successful call, so an exception in the
    ''' base gives the same False as a missing key.
    ''' </summary>
    Public Function ItemExistsByKey(ByVal strKey As String) As Boolean
        Dim blnDidExist As Boolean = False
        Try
            blnDidExist = MyBase.ItemExists(strKey)
            ItemExistsByKey = blnDidExist
        Catch ex As Exception
            ' Reached only when the base call throws. The assignment to blnDidExist never
            ' completed in that case, so it still holds its initial False.
            ItemExistsByKey = blnDidExist
        End Try
    End Function

    ''' <summary>
    ''' Position-based version of ItemExistsByKey that uses the Integer overload of ItemExists.
    ''' Whether positions start at 0 or 1 is decided by the base collection, not here. A call that
    ''' throws reports False.
    ''' </summary>
    Public Function ItemExistsByPosIndex(ByVal intPositionIndex As Integer) As Boolean
        Dim blnDidExist As Boolean = False
        Try
            blnDidExist = MyBase.ItemExists(intPositionIndex)
            ItemExistsByPosIndex = blnDidExist
        Catch ex As Exception
            ItemExistsByPosIndex = blnDidExist

        End Try
    End Function

    'Purpose:	Returns the passed value wrapped in quotes
    'Inputs:	strIn.
    'Returns:	String containing the passed text wrapped in quotes.
    Public Function ReturnQuoted(ByVal strIn As String) As String
        ' Same handler pattern as GetFunctionDefByName: an error resumes at Exit Function and
        ' leaves the default result in place.
        On Error GoTo L0
        ' Each four-quote literal is a single double-quote character. An input of abc therefore
        ' gives a five-character result with one quote at each end, and a Nothing input joins as
        ' empty text, giving just the two quotes.
        ReturnQuoted = """" & strIn & """"
        Exit Function
    L0:
        Resume Next
    End Function


#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Returns the base count unchanged, which is the number of definitions currently held.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' The default property, so callers can index the object directly, for example objDefs(2). It
    ''' delegates to Item and so returns Nothing for any position that ItemExists rejects.
    ''' </summary>
    Default Public ReadOnly Property Func(ByVal intPositionIndex As Integer) As CFunctionDef
        Get
            Return Item(intPositionIndex)
        End Get
    End Property

    ''' <summary>
    ''' Position lookup. It asks ItemExists before ItemByIndex so that a bad index gives Nothing
    ''' instead of reaching the base indexer. CType casts the stored item back to CFunctionDef, and
    ''' this class only ever adds CFunctionDef instances.
    ''' </summary>
    Public ReadOnly Property FunctionDef(ByVal intPositionIndex As Integer) As CFunctionDef
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                FunctionDef = CType(MyBase.ItemByIndex(intPositionIndex), CFunctionDef)
            Else
                FunctionDef = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Key overload used by GetFunctionDefByName, with the same check-then-fetch pattern. A name
    ''' that was never registered returns Nothing; "Mod", for instance, finds nothing, because that
    ''' entry is stored under "Remainder".
    ''' </summary>
    Public ReadOnly Property FunctionDef(ByVal strKey As String) As CFunctionDef
        Get
            If MyBase.ItemExists(strKey) Then
                FunctionDef = CType(MyBase.ItemByKey(strKey), CFunctionDef)
            Else
                FunctionDef = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Behaves the same as the Integer FunctionDef overload under another name; the default Func
    ''' property routes through here.
    ''' </summary>
    Public ReadOnly Property Item(ByVal intPositionIndex As Integer) As CFunctionDef
        Get
            If MyBase.ItemExists(intPositionIndex) Then
                Item = CType(MyBase.ItemByIndex(intPositionIndex), CFunctionDef)
            Else
                Item = Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Key-based counterpart of Item. It matches FunctionDef(String) but is not wrapped in
    ''' GetFunctionDefByName's handler, so an exception raised by the base reaches the caller.
    ''' </summary>
    Public ReadOnly Property ItemByStrKey(ByVal strKey As String) As CFunctionDef
        Get
            If MyBase.ItemExists(strKey) Then
                ItemByStrKey = CType(MyBase.ItemByKey(strKey), CFunctionDef)
            Else
                ItemByStrKey = Nothing
            End If
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Each entry follows the same steps: create a new CFunctionDef; set Category, CommonFunction,
    ''' FunctionName, GroupName, Description, Example and ReturnType; append its parameters; then
    ''' add it to the base collection. FunctionName and the key are both taken from strName in each
    ''' block, so an entry's key always equals its name, and all the names used here are distinct.
    ''' </summary>
    Private Sub SetupFunctionDefs()
        ' With this handler in place, a failing statement below jumps to L0, and Resume Next
        ' returns to the statement after it. One bad assignment or Add is skipped, the remaining
        ' definitions are still built, and nothing is reported.
        On Error GoTo L0


        ' Reused for every entry. Each block assigns a fresh New CFunctionDef before configuring
        ' it, so objects that were already added are not changed by later blocks.
        Dim objFunctionDef As CFunctionDef
        ' Holds the current entry's name. It is read for FunctionName, at the start of Example and
        ' as the Add key, so renaming a function means changing only its strName assignment.
        Dim strName As String


        'Abs
        objFunctionDef = New CFunctionDef
        ' An Expression-category math entry that takes one numeric argument flagged False and
        ' returns a number. In the example the sign is dropped, so -50.3 gives 50.3.
        strName = "Abs"
        With objFunctionDef
            ' Category and CommonFunction are set separately. Later entries combine them in every
            ' way: Expression with CommonFunction True, as in DateAdd, and Common with
            ' CommonFunction False, as in And. Neither value can be worked out from the other.
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the absolute value of a number."
            .Example = strName & "(-50.3) = 50.3"
            .ReturnType = genmParameterType.NumericParameter
            ' The pattern used for every parameter: display name, help text, expected parameter
            ' type, then a flag. The flag is False here because this single argument has no stated
            ' default.
            .AddParameter("Number", "Any valid numeric expression.", genmParameterType.NumericParameter, False)
        End With
        ' Added only after it is fully configured, under the same text stored in FunctionName. A
        ' new entry needs a name that is not already used in this routine, because that name is
        ' its key.
        MyBase.Add(objFunctionDef, strName)

        'Add
        objFunctionDef = New CFunctionDef
        ' A Common-category entry that also sets CommonFunction to True. Two numbers are flagged
        ' False; three more addends and a Precision are flagged True. Example trace: 1 + 2 + 3 =
        ' 6.
        strName = "Add"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the sum of two or more numbers."
            .Example = strName & "(1, 2, 3) = 6"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "A number to include in the sum.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "A number to include in the sum.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "A number to include in the sum.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "A number to include in the sum.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "A number to include in the sum.", genmParameterType.NumericParameter, True)
            ' Precision is listed sixth, after all five number slots. Its help text gives 0 to 16
            ' places as the range and 2 as the default, and Divide, Multiply, Subtract and
            ' Remainder repeat the same text.
            .AddParameter("Precision", "The number of decimal places (0 - 16) to round the return value. (Default is 2)", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'And
        objFunctionDef = New CFunctionDef
        ' A logical entry that takes two to six Boolean items, with items 3 to 6 flagged True, and
        ' returns a Boolean. None and Or below use the same six-item layout. In the example True,
        ' True gives True.
        strName = "And"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if all items evaluate as True."
            .Example = strName & "(True, True) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item 1", "A value to check.", genmParameterType.BooleanParameter, False)
            .AddParameter("Item 2", "A value to check.", genmParameterType.BooleanParameter, False)
            .AddParameter("Item 3", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 4", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 5", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 6", "A value to check.", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Asc
        objFunctionDef = New CFunctionDef
        ' A text entry whose example builds the quoted argument with the helper's QuoteWrap rather
        ' than a literal, with 97 given as the result for the letter a.
        strName = "Asc"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the ANSI character code corresponding to the first letter in a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("a", True) & ") = 97"
            .ReturnType = genmParameterType.NumericParameter
            ' The argument is typed CharacterParameter while the result is NumericParameter. The
            ' help text warns that empty text raises an error.
            .AddParameter("Text", "Any valid text expression. If the text contains no characters, an error occurs.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Atn
        objFunctionDef = New CFunctionDef
        ' One numeric argument in, a number out. The example result is a fixed literal stored in
        ' the definition, not something computed here.
        strName = "Atn"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the arctangent of a specified number."
            .Example = strName & "(4) = 1.32581766366803"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid numeric expression.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Average
        objFunctionDef = New CFunctionDef
        ' Has the same layout as Max, Min and Range: two required numbers and four flagged True.
        ' Trace: (10 + 30) / 2 = 20.
        strName = "Average"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the average mean of the provided numbers."
            .Example = strName & "(10, 30) = 20"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "A numeric value to be included in the average.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "A numeric value to be included in the average.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "A numeric value to be included in the average.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "A numeric value to be included in the average.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "A numeric value to be included in the average.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 6", "A numeric value to be included in the average.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Between
        objFunctionDef = New CFunctionDef
        ' Three required text arguments, followed by a numeric start position and a Boolean
        ' direction, both flagged True. Trace: in MyText the start value My ends at character 2
        ' and xt begins at character 5, so characters 3 and 4, Te, are returned.
        strName = "Between"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the text found between two values."
            ' One expression spread over continuation lines. Four QuoteWrap calls let every string
            ' argument and the result appear wrapped in the stored example.
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", " & _
                mobjFTWin32.QuoteWrap("My", True) & ", " & mobjFTWin32.QuoteWrap("xt", True) & ") = " & _
                mobjFTWin32.QuoteWrap("Te", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Original Text", "The original text to be searched.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start Value", "The value marking the beginning of (but not included in) the text to keep.", genmParameterType.CharacterParameter, False)
            .AddParameter("End Value", "The value marking the end of (but not included in) the text to keep.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start Position", "The character number (from the left) for the search of the Start Value.", genmParameterType.NumericParameter, True)
            .AddParameter("Left to Right", "If True (default), the text will be searched from Left to Right for the End Value. If False, Right to Left.", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'BetweenRev
        objFunctionDef = New CFunctionDef
        ' Mirror of Between that searches from the right. Its example swaps the values, x then My,
        ' and still returns Te: searching backwards meets x at character 5 first, then My at
        ' characters 1 and 2, which leaves characters 3 and 4.
        strName = "BetweenRev"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Working backwards, returns the text found between two values."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", " & _
                mobjFTWin32.QuoteWrap("x", True) & ", " & mobjFTWin32.QuoteWrap("My", True) & _
                ") = " & mobjFTWin32.QuoteWrap("Te", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Original Text", "The original text to be searched.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start Value", "The value marking the beginning of (but not included in) the text to keep.", genmParameterType.CharacterParameter, False)
            .AddParameter("End Value", "The value marking the end of (but not included in) the text to keep.", genmParameterType.CharacterParameter, False)
            ' The start position here counts from the right, unlike Between's, which counts from
            ' the left.
            .AddParameter("Start Position", "The character number (from the right) for the search of the Start Value.", genmParameterType.NumericParameter, True)
            ' The direction flag here defaults to right to left, the reverse of the default of
            ' Between's flag.
            .AddParameter("Right to Left", "If True (default), the text will be searched from Right to Left for the End Value. If False, Left to Right.", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CBool
        objFunctionDef = New CFunctionDef
        ' First of the conversion group. Its argument is typed AnyParameter, so the parameter list
        ' accepts an expression of any kind, and the result is Boolean. The example turns the
        ' comparison 1=1 into True.
        strName = "CBool"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to a Boolean."
            .Example = strName & "(1=1) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Expression", "Any valid expression.", genmParameterType.AnyParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CByte
        objFunctionDef = New CFunctionDef
        ' Trace: 125.6 is rounded to the nearest whole number, 126, which fits in a byte.
        strName = "CByte"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to a Byte."
            .Example = strName & "(125.6) = 126"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Expression", "Any valid expression.", genmParameterType.AnyParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CCur
        objFunctionDef = New CFunctionDef
        ' Trace: 1225.2343232 keeps four decimal places and becomes 1225.2343. The parameter is
        ' typed AnyParameter, like the other C-prefixed conversions.
        strName = "CCur"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to Currency."
            .Example = strName & "(1225.2343232) = 1225.2343"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Expression", "Any valid numeric expression.", genmParameterType.AnyParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CDate
        objFunctionDef = New CFunctionDef
        ' Both the argument and the result are CharacterParameter here. The date group below also
        ' passes dates as text, and most of its date-valued results are CharacterParameter as
        ' well.
        strName = "CDate"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to a Date."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("December 7, 1941", True) & ") = 12/7/1941"
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Date", "Any valid date expression.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CDbl
        objFunctionDef = New CFunctionDef
        ' The example shows a long literal cut to the 15 significant digits a Double displays.
        strName = "CDbl"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to a Double."
            .Example = strName & "(3.14159265358979323846264) = 3.14159265358979"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Expression", "Any valid expression.", genmParameterType.AnyParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Chr
        objFunctionDef = New CFunctionDef
        ' Counterpart of Asc. Trace: code 66 gives B. The help text limits the numeric argument to
        ' 1 through 255.
        strName = "Chr"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the character associated with the specified ANSI character code."
            .Example = strName & "(66) = " & mobjFTWin32.QuoteWrap("B", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("CharCode", "A number that identifies a character (1-255).", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CInt
        objFunctionDef = New CFunctionDef
        ' Trace: 3.14159 loses its fraction and becomes 3.
        strName = "CInt"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to an Integer."
            .Example = strName & "(3.14159) = 3"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Expression", "Any valid expression.", genmParameterType.AnyParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Clean
        objFunctionDef = New CFunctionDef
        ' A Common-category text entry. The required text comes first, and an optional replacement
        ' string is flagged True.
        strName = "Clean"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Removes all hidden and non-printable characters that prevent a formula from evaluating properly."
            ' The doubled quotes inside the literal put quote characters into the stored example.
            ' Chr(127) is appended three times, so the example input really contains those
            ' characters, and the expected result is the same words without them.
            .Example = strName & "(""Example Text" & Chr(127) & Chr(127) & Chr(127) & """) = ""Example Text"""
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Item A", "Any valid text expression. If the text contains no characters in it an error occurs.", genmParameterType.CharacterParameter, False)
            ' Flagged True. It lets callers name the replacement text that the hidden characters
            ' are swapped for.
            .AddParameter("Replace With", "The character(s) with which to replace the hidden and non-printable charaters.", genmParameterType.CharacterParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CLng
        objFunctionDef = New CFunctionDef
        ' Trace: 2.6 rounds up to 3.
        strName = "CLng"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to a Long."
            .Example = strName & "(2.6) = 3"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Expression", "Any valid expression.", genmParameterType.AnyParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Contains
        objFunctionDef = New CFunctionDef
        ' A logical entry: two required text arguments, then a Boolean Ignore Case flag whose help
        ' text gives False as the default. Trace: FL occurs inside Orlando, FL, so the result is
        ' True.
        strName = "Contains"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is found in the text."
            .Example = strName & "(""Orlando, FL"", ""FL"") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Text", "The value to search.", genmParameterType.CharacterParameter, False)
            .AddParameter("Find", "The value to find.", genmParameterType.CharacterParameter, False)
            .AddParameter("Ignore Case", "If True the comparison will ignore case. (Default is False.)", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'ContainsAlpha
        objFunctionDef = New CFunctionDef
        ' Trace: 123 contains no letter in A-Z or a-z, so the result is False. Takes a single
        ' required text argument.
        strName = "ContainsAlpha"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value contains an alpha character (A-Z or a-z)."
            .Example = strName & "(""123"") = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Expression", "Any expression that may contain an alpha character.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'ContainsLCase
        objFunctionDef = New CFunctionDef
        ' Looks for at least one lowercase letter. ABC has none, so the result is False.
        strName = "ContainsLCase"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value contains at least one lowercase character (a-z)."
            .Example = strName & "(""ABC"") = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'ContainsNumber
        objFunctionDef = New CFunctionDef
        ' Trace: ABC1 contains the digit 1, so the result is True.
        strName = "ContainsNumber"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value contains a numeric character (0-9)."
            .Example = strName & "(""ABC1"") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'ContainsUCase
        objFunctionDef = New CFunctionDef
        ' Trace: abc has no uppercase letter, so the result is False.
        strName = "ContainsUCase"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value contains at least one uppercase character (A-Z)."
            .Example = strName & "(""abc"") = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Cos
        objFunctionDef = New CFunctionDef
        ' The help text states the argument is in radians. The example result is a stored literal.
        strName = "Cos"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the cosine of an angle."
            .Example = strName & "(45) = 0.52532198881773"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid numeric expression that expresses an angle in radians.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CSng
        objFunctionDef = New CFunctionDef
        ' The example shows a value cut to seven significant digits: 75.342115 becomes 75.34211.
        strName = "CSng"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to a Single."
            .Example = strName & "(75.342115) = 75.34211"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Expression", "Any valid expression.", genmParameterType.AnyParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'CStr
        objFunctionDef = New CFunctionDef
        ' The result type is CharacterParameter, and the example wraps the converted 123123 with
        ' QuoteWrap so that it reads as text.
        strName = "CStr"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns an expression that has been converted to a String."
            .Example = strName & "(123123) = " & mobjFTWin32.QuoteWrap("123123", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Expression", "Any valid expression.", genmParameterType.AnyParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Date
        objFunctionDef = New CFunctionDef
        ' A parameterless entry: no AddParameter call is made, and its example uses empty
        ' parentheses. Now, Time, True and False are built the same way.
        strName = "Date"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the current system date."
            .Example = strName & "() = 12/10/2005"
            .ReturnType = genmParameterType.CharacterParameter
        End With
        MyBase.Add(objFunctionDef, strName)

        'DateAdd
        objFunctionDef = New CFunctionDef
        ' CommonFunction is True here while Category is Expression. All three arguments are
        ' flagged False: an interval code, a count that the help text says may be negative for
        ' earlier dates, and a date passed as text.
        strName = "DateAdd"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a date to which a specified time interval has been added."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("d", True) & _
                ", 2148, " & mobjFTWin32.QuoteWrap("June 18, 1815", True) & _
                ") = 5/5/1821"
            .ReturnType = genmParameterType.CharacterParameter
            ' The interval codes are one or two letters. m means month and n means minute, a
            ' difference that is easy to lose when editing this text.
            .AddParameter("Interval", "A string expression that is the interval you want to add: yyyy = Year, m = Month, q = Quarter, d = Day, y = Day of Year, w = Weekday, ww = Week of Year, h = Hour, n = Minute, s = Second.", genmParameterType.CharacterParameter, False)
            .AddParameter("Number", "A numeric expression that is the number of intervals you want to add. The numeric expression can be either position, for dates in the future, or negative, for dates in the past.", genmParameterType.NumericParameter, False)
            .AddParameter("Date", "The date to which the interval is added.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'DateDiff
        objFunctionDef = New CFunctionDef
        ' Three required arguments, then two numeric settings flagged True for the week start and
        ' the first week of the year. The example gives 2148, the same count the DateAdd example
        ' adds between the same two dates, so each example is the inverse of the other.
        strName = "DateDiff"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the number of intervals between two dates."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("d", True) & ", " & _
                mobjFTWin32.QuoteWrap("June 18, 1815", True) & ", " & _
                mobjFTWin32.QuoteWrap("May 5, 1821", True) & ") = 2148"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Interval", "A string expression that is the interval you want to use to calculate the differences between Date1 and Date2:  yyyy = Year, m = Month, q = Quarter, d = Day, y = Day of Year, w = Weekday, ww = Week of Year, h = Hour, n = Minute, s = Second.", genmParameterType.CharacterParameter, False)
            .AddParameter("Date1", "The first (or earlier) date to compare.", genmParameterType.CharacterParameter, False)
            .AddParameter("Date2", "The second (or later) date to compare.", genmParameterType.CharacterParameter, False)
            .AddParameter("FirstWeekday", "The number specifying first day of the week. If not specified, Sunday is assumed.  1-7 for Sunday through Saturday.", genmParameterType.NumericParameter, True)
            .AddParameter("FirstWeekofYear", "The numeric specifying the first week of the year: 0 = PC setting, 1 = January 1, 2 = First week with at least 4 days, and 3 = First full 7-day week.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'DatePart
        objFunctionDef = New CFunctionDef
        ' Uses the same interval codes as DateAdd, and its two trailing numeric settings are
        ' flagged True. The example asks for y, the day-of-year part, and expects 110.
        strName = "DatePart"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the specified part of a given date."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("y", True) & ", " & _
                mobjFTWin32.QuoteWrap("April 20, 1889", True) & ") = 110"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Interval", "A string expression that is the interval of time you want to return: yyyy = Year, m = Month, q = Quarter, d = Day, y = Day of Year, w = Weekday, ww = Week of Year, h = Hour, n = Minute, s = Second.", genmParameterType.CharacterParameter, False)
            .AddParameter("Date", "The date expression you want to evaluate.", genmParameterType.CharacterParameter, False)
            .AddParameter("FirstDayofYear", "The number representing the first day of the week: 0 = PC settings, or 1-7 for Sunday through Saturday.", genmParameterType.NumericParameter, True)
            .AddParameter("FirstWeekofYear", "The number representing the first week of the year: 0 = PC setting, 1 = January 1, 2 = First week with at least 4 days, and 3 = First full 7-day week.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'DateSerial
        objFunctionDef = New CFunctionDef
        ' Three numbers flagged False, in year, month, day order. The help text gives their ranges
        ' as 1000 to 9999, 1 to 12 and 1 to 31, and the result is text.
        strName = "DateSerial"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the date for a specified year, month, and day."
            .Example = strName & "(1945, 8, 6) = 8/6/1945"
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Year", "A number between 1000 and 9999 representing the year.", genmParameterType.NumericParameter, False)
            .AddParameter("Month", "A number between 1 and 12 representing the month.", genmParameterType.NumericParameter, False)
            .AddParameter("Day", "A number between 1 and 31 representing te day.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'DateValue
        objFunctionDef = New CFunctionDef
        ' One required text date. The span its help text accepts, years 1000 to 9999, matches
        ' DateSerial's year bound.
        strName = "DateValue"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a date."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("July 20, 1969", True) & _
                ") = 7/20/1969"
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Date", "A string expression representing a date from January 1, 1000 through December 31, 9999.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Day
        objFunctionDef = New CFunctionDef
        ' Gives a number from 1 to 31 taken from a text date; the example expects the day of the
        ' month, 9.
        strName = "Day"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a number (between 1 and 31) representing the day of the month."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("August 9, 1974", True) & _
                ") = 9"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Date", "A string representing a date.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Divide
        objFunctionDef = New CFunctionDef
        ' Per the parameter text, each extra number divides the running result in turn: Number 1 /
        ' Number 2, then that result / Number 3, and so on. Trace: 3 / 2 = 1.5, which fits within
        ' the default Precision of 2 places.
        strName = "Divide"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the quotient of two or more numbers."
            .Example = strName & "(3, 2) = 1.5"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "The first number that will be divided into.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "The number to divide into number 1.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "The number to divide into the results of the first division.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "The number to divide into the results of the second division.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "The number to divide into the results of the third division.", genmParameterType.NumericParameter, True)
            .AddParameter("Precision", "The number of decimal places (0 - 16) to round the return value. (Default is 2)", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Drop
        objFunctionDef = New CFunctionDef
        ' Trace: MyBook has 6 characters. Dropping 4 from the right side, which Right selects at
        ' its stated default of True, leaves My.
        strName = "Drop"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Drops a specific number of characters from the beginning or end of a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyBook", True) & ", 4) = " & mobjFTWin32.QuoteWrap("My", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Text", "The text to manipulate.", genmParameterType.CharacterParameter, False)
            .AddParameter("Drop Count", "The number of characters to drop.", genmParameterType.NumericParameter, False)
            .AddParameter("Right", "True if characters should be dropped from the right side of the string.  False if from the left. (Default is True)", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Exp
        objFunctionDef = New CFunctionDef
        ' The help text caps the argument at about 709.78, roughly the natural logarithm of the
        ' largest Double, so a larger power would overflow.
        strName = "Exp"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns e (the base of natural logarithms) raised to a power."
            .Example = strName & "(1.23) = 3.42122953628967"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid numeric expression, up to 709.782712893", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'False
        objFunctionDef = New CFunctionDef
        ' A parameterless Boolean constant with no AddParameter call; it pairs with the True entry
        ' further down.
        strName = "False"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns the logical value False."
            .Example = strName & "() = " & mobjFTWin32.QuoteWrap("False", True)
            .ReturnType = genmParameterType.BooleanParameter
        End With
        MyBase.Add(objFunctionDef, strName)

        'FormatCurrency
        objFunctionDef = New CFunctionDef
        ' The number is required, and four formatting settings are flagged True. IncludeZero,
        ' Parens and Group are typed NumericParameter rather than Boolean so they can carry the
        ' three-way codes -1, 0 and -2. Trace: 1234.40 becomes $1,234.40, grouped and with two
        ' places.
        strName = "FormatCurrency"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns an expression formatted as a currency value using the currency symbol defined in the system control panel."
            .Example = strName & "(1234.40) = " & mobjFTWin32.QuoteWrap("$1,234.40", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Number", "The number to be formatted as currency.", genmParameterType.NumericParameter, False)
            .AddParameter("DecimalPlaces", "A number indicating how many places to the right of the decimal should be returned.", genmParameterType.NumericParameter, True)
            .AddParameter("IncludeZero", "A number indicating whether or not to include a leading zero: -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
            .AddParameter("Parens", "A number indicating whether or not to use parenthesis for negative numbers: -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
            .AddParameter("Group", "A number indicating whether or not to group numbers (e.g., use commas): -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'FormatDateTime
        objFunctionDef = New CFunctionDef
        ' Its example stops after the call and gives no result.
        strName = "FormatDateTime"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns an expression formatted as a date or time."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("May 6, 1910", True) & ")"
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Date", "A date expression to be formatted.", genmParameterType.CharacterParameter, False)
            ' The format code, from 0 to 4, is a number flagged True, so the date alone fills
            ' every parameter flagged False.
            .AddParameter("FormatNumber", "A number indicating the date/time format: 0 = Generate Date, 1 = Long Date, 2 = Short Date, 3 = Long Time, 4 = Time using 24-hour format (hh:mm).", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'FormatNumber
        objFunctionDef = New CFunctionDef
        ' Takes the same five arguments as FormatCurrency and FormatPercent. Trace: 1234.323432
        ' with 3 decimal places gives 1,234.323 once grouped. Its ReturnType is NumericParameter,
        ' whereas the other two use CharacterParameter.
        strName = "FormatNumber"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns an expression formatted as a number."
            .Example = strName & "(1234.323432, 3) = " & mobjFTWin32.QuoteWrap("1,234.323", True)
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "The number to be formatted.", genmParameterType.NumericParameter, False)
            .AddParameter("DecimalPlaces", "A number indicating how many places to the right of the decimal should be returned.", genmParameterType.NumericParameter, True)
            .AddParameter("IncludeZero", "A number indicating whether or not to include a leading zero: -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
            .AddParameter("Parens", "A number indicating whether or not to use parenthesis for negative numbers: -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
            .AddParameter("Group", "A number indicating whether or not to group numbers (e.g., use commas): -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'FormatPercent
        objFunctionDef = New CFunctionDef
        ' Trace: .233 times 100 is 23.3, shown with two decimal places as 23.30%.
        strName = "FormatPercent"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns an expression formatted as a percentage."
            .Example = strName & "(.233) = " & mobjFTWin32.QuoteWrap("23.30%", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Number", "The number to be formatted.", genmParameterType.NumericParameter, False)
            .AddParameter("DecimalPlaces", "A number indicating how many places to the right of the decimal should be returned.", genmParameterType.NumericParameter, True)
            .AddParameter("IncludeZero", "A number indicating whether or not to include a leading zero: -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
            .AddParameter("Parens", "A number indicating whether or not to use parenthesis for negative numbers: -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
            .AddParameter("Group", "A number indicating whether or not to group numbers (e.g., use commas): -1 = True, 0 = False, -2 = Use system default.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Hex
        objFunctionDef = New CFunctionDef
        ' Trace: 1870 = 7*256 + 4*16 + 14, and 14 is written E, giving 74E. The result is returned
        ' as text.
        strName = "Hex"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns the hexadecimal value of a number."
            .Example = strName & "(1870) = " & mobjFTWin32.QuoteWrap("74E", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Number", "Any valid expression.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Hour
        objFunctionDef = New CFunctionDef
        ' A text date-time in, a number from 0 to 23 out. The example's leading time, 12:10:13,
        ' gives 12.
        strName = "Hour"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a number that represents the hour of the day (between 0 and 23)"
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("12:10:13 June 28, 1914", True) & _
                ") = 12"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("DateTime", "A date/time from which the hour will be extracted.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'If
        objFunctionDef = New CFunctionDef
        ' The condition is typed Boolean, but both branch values and the result are
        ' CharacterParameter. Trace: condition True returns the True Value, 12.
        strName = "If"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Checks whether a condition is met, and returns one value if True, and another value if False."
            .Example = strName & "(True, 12, 5) = 12"
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Condition", "The value that is to be evaluated.", genmParameterType.BooleanParameter, False)
            .AddParameter("True Value", "The value that will be returned if the condition is True.", genmParameterType.CharacterParameter, False)
            .AddParameter("False Value", "The value that will be returned if the condition is False.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'InStr
        objFunctionDef = New CFunctionDef
        ' Start comes first and is flagged False, unlike in InStrRev, where it comes third and is
        ' flagged True. Trace: Text begins at character 3 of MyText.
        strName = "InStr"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the position of the first occurrence of one string within another. The search begins at the first character of the string."
            .Example = strName & "(1, " & mobjFTWin32.QuoteWrap("MyText", True) & ", " & mobjFTWin32.QuoteWrap("Text", True) & ") = 3"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Start", "The position where the search will begin.", genmParameterType.NumericParameter, False)
            .AddParameter("String1", "The string expression to be examined.", genmParameterType.CharacterParameter, False)
            .AddParameter("String2", "The string expression searched for.", genmParameterType.CharacterParameter, False)
            .AddParameter("CompareAs", "A numeric value indicating the kind of comparison to use when evaluting: 0 = binary comparison, 1 = textual comparison.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'InStrRev
        objFunctionDef = New CFunctionDef
        ' The argument order differs from InStr: the two strings first, then Start and CompareAs,
        ' both flagged True. The example again finds Text at position 3, because positions still
        ' count from the left.
        strName = "InStrRev"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the position of the first occurrence of one string within another. The search begins at the last character of the string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", " & mobjFTWin32.QuoteWrap("Text", True) & ") = 3"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("String1", "The string expression to be examined.", genmParameterType.CharacterParameter, False)
            .AddParameter("String2", "The string expression searched for.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start", "The position where the search will begin.", genmParameterType.NumericParameter, True)
            .AddParameter("CompareAs", "A numeric value indicating the kind of comparison to use when evaluting: 0 = binary comparison, 1 = textual comparison.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Int
        objFunctionDef = New CFunctionDef
        ' Trace: 121.1456 keeps only its integer part, 121.
        strName = "Int"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the integer part of a specified number."
            .Example = strName & "(121.1456) = 121"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid numeric expression.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsAlpha
        objFunctionDef = New CFunctionDef
        ' Space counts as an alpha character according to the description. abc123 fails because of
        ' its digits.
        strName = "IsAlpha"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns True if all characters in the provided value are alpha characters (A-Z, a-z, or space)."
            .Example = strName & "(""abc123"") = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsAlphaNumeric
        objFunctionDef = New CFunctionDef
        ' Trace: abc 123 holds only letters, digits and one space, all of which are allowed, so
        ' the result is True.
        strName = "IsAlphaNumeric"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns True if all characters in the provided value are alphanumeric characters (A-Z, a-z, 0-9, or space)."
            .Example = strName & "(""abc 123"") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsBlank
        objFunctionDef = New CFunctionDef
        ' Only empty text qualifies. A single space fails here but passes IsBlankOrSpaces, the
        ' next entry.
        strName = "IsBlank"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is empty (no characters or spaces)."
            .Example = strName & "("""") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsBlankOrSpaces
        objFunctionDef = New CFunctionDef
        ' Trace: a lone space counts as empty-or-spaces, so the result is True.
        strName = "IsBlankOrSpaces"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is empty or contains only spaces."
            .Example = strName & "("" "") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsDate
        objFunctionDef = New CFunctionDef
        ' An Expression-category logical test on a text value. The example passes a quoted date
        ' and expects True.
        strName = "IsDate"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is a Date."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("January 21, 1901", True) & ") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsEqual
        objFunctionDef = New CFunctionDef
        ' Both items are typed CharacterParameter, so the example's numbers go through a
        ' text-typed slot. 1 and 2 differ, giving False.
        strName = "IsEqual"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if Item A and Item B are equal."
            .Example = strName & "(1, 2) = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item A", "The first value to use in the comparison.", genmParameterType.CharacterParameter, False)
            .AddParameter("Item B", "The second value to use in the comparison.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsEven
        objFunctionDef = New CFunctionDef
        ' The value is typed NumericParameter, like IsOdd, while most of the Is checks around it
        ' take text. Trace: 6 divides evenly by 2, so the result is True.
        strName = "IsEven"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is an even number."
            .Example = strName & "(6) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsGreater
        objFunctionDef = New CFunctionDef
        ' The description says non-numeric values are compared as text. IsGreaterOrEqual, IsLess
        ' and IsLessOrEqual take the same two text-typed items. Trace: 3 > 2 gives True.
        strName = "IsGreater"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if Item A is greater than Item B. Non-numeric values are compared as Text."
            .Example = strName & "(3, 2) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item A", "The first value to use in the comparison.", genmParameterType.CharacterParameter, False)
            .AddParameter("Item B", "The second value to use in the comparison.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsGreaterOrEqual
        objFunctionDef = New CFunctionDef
        strName = "IsGreaterOrEqual"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if Item A is greater than or equal to Item B. Non-numeric values are compared as Text."
            ' The example string holds two calls joined by the word and, showing that both the
            ' equal case 3, 3 and the greater case 4, 3 return True.
            .Example = strName & "(3, 3) = True and " & strName & "(4, 3) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item A", "The first value to use in the comparison.", genmParameterType.CharacterParameter, False)
            .AddParameter("Item B", "The second value to use in the comparison.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsLCase
        objFunctionDef = New CFunctionDef
        ' According to the description only alpha characters are judged, so digits and spaces do
        ' not affect the result. abc gives True.
        strName = "IsLCase"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if all alpha characters in the provided value are lowercase."
            .Example = strName & "(""abc"") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsLess
        objFunctionDef = New CFunctionDef
        ' Trace: 3 is not less than 2, so the result is False.
        strName = "IsLess"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if Item A is less than Item B. Non-numeric values are compared as Text."
            .Example = strName & "(3, 2) = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item A", "The first value to use in the comparison.", genmParameterType.CharacterParameter, False)
            .AddParameter("Item B", "The second value to use in the comparison.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsLessOrEqual
        objFunctionDef = New CFunctionDef
        ' Trace: 2 is at most 3, so the result is True.
        strName = "IsLessOrEqual"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if Item A is less than or equal to Item B. Non-numeric values are compared as Text."
            .Example = strName & "(2, 3) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item A", "The first value to use in the comparison.", genmParameterType.CharacterParameter, False)
            .AddParameter("Item B", "The second value to use in the comparison.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsNegative
        objFunctionDef = New CFunctionDef
        ' The value is typed as text, so non-numeric input can be passed, and the description says
        ' such input returns False. The example passes the quoted text -1 and expects True.
        strName = "IsNegative"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is less than zero.  Non-numeric values will return False."
            .Example = strName & "(""-1"") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsNotEqual
        objFunctionDef = New CFunctionDef
        ' The opposite of IsEqual, with the same argument layout. 1 and 2 differ, so the result is
        ' True.
        strName = "IsNotEqual"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if Item A and Item B are not equal."
            .Example = strName & "(1, 2) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item A", "The first value to use in the comparison.", genmParameterType.CharacterParameter, False)
            .AddParameter("Item B", "The second value to use in the comparison.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsNumeric
        objFunctionDef = New CFunctionDef
        ' The example's argument is the bracketed token [%Variable1] rather than a literal value.
        strName = "IsNumeric"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is a number."
            .Example = strName & "([%Variable1]) = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsOdd
        objFunctionDef = New CFunctionDef
        ' Typed as a number, like IsEven. 3 leaves a remainder of 1 when divided by 2, so the
        ' result is True.
        strName = "IsOdd"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is an odd number."
            .Example = strName & "(3) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsPositive
        objFunctionDef = New CFunctionDef
        ' By its description zero counts as positive, so a value of 0 satisfies both this entry
        ' and IsZero.
        strName = "IsPositive"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is greater than or equal to zero.  Non-numeric values will return False."
            .Example = strName & "(""1"") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsProper
        objFunctionDef = New CFunctionDef
        ' Takes a single text argument and returns a Boolean; it is the test that goes with the
        ' Proper text function below.
        strName = "IsProper"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is proper cased."
            .Example = strName & "(""My Name is Bob."") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsQuoteWrapped
        objFunctionDef = New CFunctionDef
        ' Doubled quotes inside the literal make the stored example show the sentence wrapped in
        ' quote characters.
        strName = "IsQuoteWrapped"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is quote wrapped."
            .Example = strName & "(""This sentence is quotewrapped."") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsSpaces
        objFunctionDef = New CFunctionDef
        ' Needs one or more spaces. Unlike IsBlankOrSpaces, empty text does not qualify according
        ' to the description.
        strName = "IsSpaces"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value contains one or more space characters only."
            .Example = strName & "(""    "") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsUCase
        objFunctionDef = New CFunctionDef
        ' Counterpart of IsLCase; ABC gives True.
        strName = "IsUCase"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if all alpha characters in the provided value are uppercase."
            .Example = strName & "(""ABC"") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsWeekDay
        objFunctionDef = New CFunctionDef
        ' The date is passed through a text-typed value, and the example's argument is written
        ' without quotes.
        strName = "IsWeekDay"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided date is a week day (Mon-Fri)."
            .Example = strName & "(1/1/1901) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsWeekendDay
        objFunctionDef = New CFunctionDef
        ' Uses the same example argument as IsWeekDay with the opposite expected answer, since a
        ' day is either a weekday or a weekend day.
        strName = "IsWeekendDay"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is a weekend day (Sat-Sun)."
            .Example = strName & "(1/1/1901) = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsWholeNumber
        objFunctionDef = New CFunctionDef
        ' Trace: 1.1 has a fractional part, so the result is False. The value is typed as text.
        strName = "IsWholeNumber"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is a whole number."
            .Example = strName & "(""1.1"") = False"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'IsZero
        objFunctionDef = New CFunctionDef
        ' A text-typed value; the quoted 0 gives True.
        strName = "IsZero"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if the provided value is zero."
            .Example = strName & "(""0"") = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to check.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Join
        objFunctionDef = New CFunctionDef
        ' Two strings are required and three more are flagged True. They are joined with no
        ' separator, so abc, def and ghi give abcdefghi.
        strName = "Join"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Joins items together to form a line of text."
            .Example = strName & "(""abc"", ""def"", ""ghi"") = " & mobjFTWin32.QuoteWrap("abcdefghi", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String 1", "The string to join.", genmParameterType.CharacterParameter, False)
            .AddParameter("String 2", "The string to join.", genmParameterType.CharacterParameter, False)
            .AddParameter("String 3", "The string to join.", genmParameterType.CharacterParameter, True)
            .AddParameter("String 4", "The string to join.", genmParameterType.CharacterParameter, True)
            .AddParameter("String 5", "The string to join.", genmParameterType.CharacterParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'LCase
        objFunctionDef = New CFunctionDef
        ' Trace: MyText becomes mytext. One required string in, text out.
        strName = "LCase"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Converts text to lowercase."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ") = " & _
                mobjFTWin32.QuoteWrap("mytext", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Text", "Any valid string expression.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Left
        objFunctionDef = New CFunctionDef
        ' Both arguments are flagged False. Trace: the first 2 characters of MyText are My.
        strName = "Left"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns a specified number of characters from the left side of a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & _
                ", 2) = " & mobjFTWin32.QuoteWrap("My", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String", "A string expression from which the leftmost characters are returned.", genmParameterType.CharacterParameter, False)
            .AddParameter("Length", "A number indicating how many characters to return.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'LeftOf
        objFunctionDef = New CFunctionDef
        ' Keeps the text before an end value. The help text gives Start Position a default of 1
        ' and Left to Right a default of True. Trace: Text starts at character 3 of MyText, so
        ' characters 1 and 2, My, are kept.
        strName = "LeftOf"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the text to the left of a specified value."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", " & _
                mobjFTWin32.QuoteWrap("Text", True) & ") = " & mobjFTWin32.QuoteWrap("My", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Original Text", "The original text to be searched.", genmParameterType.CharacterParameter, False)
            .AddParameter("End Value", "The value marking the end of (but not included in) the text to keep.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start Position", "The starting position of the search (follows 'Left to Right' setting). (Default is 1)", genmParameterType.NumericParameter, True)
            .AddParameter("Left to Right", "If True (default), the text will be searched from Left to Right for the End Value. If False, Right to Left.", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Len
        objFunctionDef = New CFunctionDef
        ' Trace: the characters M, y, T, e, x, t count to 6.
        strName = "Len"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the number of characters in a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ") = 6"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("String", "Any valid string expression.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Log
        objFunctionDef = New CFunctionDef
        ' The help text requires an argument greater than 0. The example result is a stored
        ' literal.
        strName = "Log"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the natural logarithm of a number."
            .Example = strName & "(23) = 3.13549421592915"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid numeric expression greater than 0.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Lookup
        objFunctionDef = New CFunctionDef
        ' Four text arguments, all flagged False: a list name, a search value, the column to
        ' search and the column to return. Its Description, Example and parameter help fields are
        ' all assigned empty text.
        strName = "Lookup"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = ""
            .Example = ""
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("ListName", "", genmParameterType.CharacterParameter, False)
            .AddParameter("SearchValue", "", genmParameterType.CharacterParameter, False)
            .AddParameter("ColumnToSearch", "", genmParameterType.CharacterParameter, False)
            .AddParameter("ColumnToReturn", "", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'LTrim
        objFunctionDef = New CFunctionDef
        ' Trace: the two leading spaces are removed and the two trailing spaces are kept.
        strName = "LTrim"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Removes spaces on the left side of a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("  MyText  ", True) & ") = " & _
                mobjFTWin32.QuoteWrap("MyText  ", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String", "Any valid string expression.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Max
        objFunctionDef = New CFunctionDef
        ' Trace: the larger of 5 and 10 is 10.
        strName = "Max"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the largest of the provided numbers."
            .Example = strName & "(5, 10) = 10"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "A numeric value to be compared.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "A numeric value to be compared.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "A numeric value to be compared.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "A numeric value to be compared.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "A numeric value to be compared.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 6", "A numeric value to be compared.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Median
        objFunctionDef = New CFunctionDef
        ' Five number slots plus a Tie Break code for an even count of values: 0 averages the two
        ' middle values, 1 keeps the larger and 2 the smaller. Trace: 13, 51, 4 sorts to 4, 13,
        ' 51, and the middle is 13. With only 4 and 13 and code 0, the result would be 8.5.
        strName = "Median"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Sorts the provided numbers from smallest to largest and returns the middle value."
            .Example = strName & "(13, 51, 4) = 13"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "A numeric value to be considered.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "A numeric value to be considered.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "A numeric value to be considered.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "A numeric value to be considered.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "A numeric value to be considered.", genmParameterType.NumericParameter, True)
            .AddParameter("Tie Break", "The method to use when an even number of values are list: 0 = Average (default), 1 = Keep larger number, 2 = Keep smaller number", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Mid
        objFunctionDef = New CFunctionDef
        ' Start is flagged False and Length True. Trace: MyText from position 4 for 2 characters
        ' is e then x, giving ex.
        strName = "Mid"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns a specified number of characters from a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", 4, 2) = " & _
                mobjFTWin32.QuoteWrap("ex", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String", "The string expression from which characters are returned.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start", "The position at which the part to be taken begins.", genmParameterType.NumericParameter, False)
            .AddParameter("Length", "The number of characters to return.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Min
        objFunctionDef = New CFunctionDef
        ' Trace: 5 is smaller than 10, so the result is 5.
        strName = "Min"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the smallest of the provided numbers."
            .Example = strName & "(10, 5) = 5"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "A numeric value to be compared.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "A numeric value to be compared.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "A numeric value to be compared.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "A numeric value to be compared.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "A numeric value to be compared.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 6", "A numeric value to be compared.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Minute
        objFunctionDef = New CFunctionDef
        ' The example text holds a full date-time, and the minute field, 36, is returned.
        strName = "Minute"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a whole number (between 0 and 59) representing the minute of the hour."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("10/25/2005 9:36:41 AM", True) & _
                ") = 36"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Time", "Any expression that can represent a time.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Month
        objFunctionDef = New CFunctionDef
        ' Uses the same example text as Minute and returns its month field, 10.
        strName = "Month"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a number (1-12) representing the month of the year."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("10/25/2005 9:36:41 AM", True) & _
                ") = 10"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Date", "Any expression that can represent a date.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'MonthName
        objFunctionDef = New CFunctionDef
        ' Abbreviate is a BooleanParameter here, while WeekdayName further down takes its
        ' Abbreviate as a -1 or 0 number. Trace: 10 gives October.
        strName = "MonthName"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the name of a specified month."
            .Example = strName & "(10, False) = " & mobjFTWin32.QuoteWrap("October", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Month", "The numeric designation of the month. For example, January is 1, February is 2, and so on.", genmParameterType.NumericParameter, False)
            .AddParameter("Abbreviate", "A Boolean value that indicates if the month name is to be abbreviated. (Default is False)", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Multiply
        objFunctionDef = New CFunctionDef
        ' Trace: 3 * 2 = 6. Up to five factors are accepted, followed by a trailing Precision.
        strName = "Multiply"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the product of two or more numbers."
            .Example = strName & "(3, 2) = 6"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "A starting number for the multiplication.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "A number to multiply by.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "A number to multiply by.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "A number to multiply by.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "A number to multiply by.", genmParameterType.NumericParameter, True)
            .AddParameter("Precision", "The number of decimal places (0 - 16) to round the return value. (Default is 2)", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Not
        objFunctionDef = New CFunctionDef
        ' One Boolean argument. The help text says any value other than True or False raises an
        ' error.
        strName = "Not"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Changes False to True, or True to False."
            .Example = strName & "(False) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Value", "The value to change.  If the provided value is not True or False, an error occurs.", genmParameterType.BooleanParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'None
        objFunctionDef = New CFunctionDef
        ' Same item layout as And and Or. True only when every item is False, so False, False
        ' gives True.
        strName = "None"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if all items are False."
            .Example = strName & "(False, False) = True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item 1", "A value to check.", genmParameterType.BooleanParameter, False)
            .AddParameter("Item 2", "A value to check.", genmParameterType.BooleanParameter, False)
            .AddParameter("Item 3", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 4", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 5", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 6", "A value to check.", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Now
        objFunctionDef = New CFunctionDef
        ' Parameterless; the example result is a fixed date-time string passed through QuoteWrap.
        strName = "Now"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the current system date and time."
            .Example = strName & "() = " & mobjFTWin32.QuoteWrap("10/25/2005 9:36:41 AM", True)
            .ReturnType = genmParameterType.CharacterParameter
        End With
        MyBase.Add(objFunctionDef, strName)

        'Oct
        objFunctionDef = New CFunctionDef
        ' Trace: 123 = 1*64 + 7*8 + 3, giving the octal digits 173. The ReturnType here is
        ' NumericParameter, while Hex returns CharacterParameter.
        strName = "Oct"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.ConversionFunctions
            .Description = "Returns the octal value of a number."
            .Example = strName & "(123) = 173"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid expression.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Or
        objFunctionDef = New CFunctionDef
        ' Trace: one True among False, True is enough, so the result is True.
        strName = "Or"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns True if one or more items evaluate as True."
            .Example = strName & "(False, True) =  True"
            .ReturnType = genmParameterType.BooleanParameter
            .AddParameter("Item 1", "A value to check.", genmParameterType.BooleanParameter, False)
            .AddParameter("Item 2", "A value to check.", genmParameterType.BooleanParameter, False)
            .AddParameter("Item 3", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 4", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 5", "A value to check.", genmParameterType.BooleanParameter, True)
            .AddParameter("Item 6", "A value to check.", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'PadText
        objFunctionDef = New CFunctionDef
        ' Trace: with FixedLength True, Length 6 is the final width. TEST has 4 characters, so 2
        ' dashes are added at the beginning, giving --TEST. With FixedLength False, 6 dashes would
        ' be added instead.
        strName = "PadText"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Pads an expression with the specified character."
            .Example = strName & "(""TEST"", ""-"", 6) = " & mobjFTWin32.QuoteWrap("--TEST", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Expression", "The expression to which padding will be added.", genmParameterType.CharacterParameter, False)
            .AddParameter("Character", "The character used to pad the expression.", genmParameterType.CharacterParameter, False)
            .AddParameter("Length", "A number indicating the pad length.", genmParameterType.NumericParameter, False)
            .AddParameter("FixedLength", "If True, the 'length' is the total length of the expression after padding is added. If False, the 'length' is the total number of pad characters that will be added. (Default is True)", genmParameterType.BooleanParameter, True)
            .AddParameter("Beginning", "If True, the padding is added to the beginning of the expression. If False, the padding is added to the end of the expression. (Default is True)", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Pi
        objFunctionDef = New CFunctionDef
        ' Its single parameter is flagged True. Decimal Places accepts 0 to 14 and defaults to 2,
        ' so Pi(2) shows 3.14.
        strName = "Pi"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the ratio of the circumference of a circle to its diameter."
            .Example = strName & "(2) = 3.14"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Decimal Places", "The number (0 - 14) of desired decimal places (defaults to 2).", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Power
        objFunctionDef = New CFunctionDef
        ' Trace: 2 raised to 3 is 8. The Precision range here is 0 to 15, one less than the 0 to
        ' 16 that Add and Divide state.
        strName = "Power"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns a number raised to the specified power."
            .Example = strName & "(2, 3) = 8"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "The number to be raised to a power.", genmParameterType.NumericParameter, False)
            .AddParameter("Power", "The number that specifies a power.", genmParameterType.NumericParameter, False)
            .AddParameter("Precision", "The number of decimal places (0 - 15) to round the return value. (Default is 2)", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Proper
        objFunctionDef = New CFunctionDef
        ' Trace: NEW YORK is lowercased to new york, then the first letter of each word is
        ' capitalized, giving New York.
        strName = "Proper"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Capitalizes the first letter in each word.  All other characters are converted to lowercase."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("NEW YORK", True) & ") = " & mobjFTWin32.QuoteWrap("New York", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Text", "The text to which proper case will be applied.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'QuoteWrap
        objFunctionDef = New CFunctionDef
        ' The catalog entry for the formula function of this name. Its Force Wrap flag defaults to
        ' True, and the example passes MyValue without quotes.
        strName = "QuoteWrap"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the original text wrapped in quotes."
            .Example = strName & "(MyValue) = " & mobjFTWin32.QuoteWrap("MyValue", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Original Text", "The original text to be wrapped in quotes.", genmParameterType.CharacterParameter, False)
            .AddParameter("Force Wrap", "If True (default), the value will always be wrapped in quotes.  If False, the value will not be wrapped if it is already quote wrapped.", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Range
        objFunctionDef = New CFunctionDef
        ' Trace: highest 7 minus lowest 1 gives 6. Two numbers are required and four are flagged
        ' True.
        strName = "Range"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the difference between the highest and lowest numbers provided."
            .Example = strName & "(3,1,7) = 6"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "A number to be considered.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "A number to be considered.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "A number to be considered.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "A number to be considered.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "A number to be considered.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 6", "A number to be considered.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Mod()
        objFunctionDef = New CFunctionDef
        ' Stored and looked up as Remainder, not by the Mod() label in the comment above it.
        ' Trace: 3 divided by 2 leaves 1.
        strName = "Remainder"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the remainder of the division between two numbers."
            .Example = strName & "(3, 2) = 1"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "The beginning number to Divide.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "The number to Divide into Number 1.", genmParameterType.NumericParameter, False)
            .AddParameter("Precision", "The number of decimal places (0 - 16) to round the return value. (Default is 2)", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Remove
        objFunctionDef = New CFunctionDef
        ' CommonFunction is True. Trace: with RemoveAlpha False and RemoveNumbers True, the digit
        ' 1 is removed from B1 Company, leaving B Company.
        strName = "Remove"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Removes all non-alphanumeric characters from a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("B1 Company", True) & _
                ", False, True) = " & mobjFTWin32.QuoteWrap("B Company", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("OriginalString", "The string expression to modify.", genmParameterType.CharacterParameter, False)
            .AddParameter("RemoveAlpha", "True or False indicating whether alpha characters should be removed. (Default is False)", genmParameterType.BooleanParameter, True)
            .AddParameter("RemoveNumbers", "True or False indicating whether numbers should be removed. (Default is False)", genmParameterType.BooleanParameter, True)
            .AddParameter("RemoveSpaces", "True or False indicating whether spaces should be removed. (Default is False)", genmParameterType.BooleanParameter, True)
            .AddParameter("RemoveAllOther", "True or False indicating whether all non-alphanumeric characters should be removed. (Default is False)", genmParameterType.BooleanParameter, True)
            ' Keep is text listing the characters that are exempt from removal. It is the sixth
            ' argument, coming after the four Boolean switches.
            .AddParameter("Keep", "A list of characters to keep.", genmParameterType.CharacterParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Replace
        objFunctionDef = New CFunctionDef
        ' Three required strings, then Start, Count and Compare, all flagged True. Count's help
        ' text gives -1, which means every match is replaced. Trace: Text in MyText replaced with
        ' Book gives MyBook.
        strName = "Replace"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Replaces a specified part of a string with another string a specified number of times."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", " & mobjFTWin32.QuoteWrap("Text", True) & ", " & mobjFTWin32.QuoteWrap("Book", True) & ") = " & mobjFTWin32.QuoteWrap("MyBook", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Expression", "A string expression to be searched.", genmParameterType.CharacterParameter, False)
            .AddParameter("Find", "A substring being searched for.", genmParameterType.CharacterParameter, False)
            .AddParameter("ReplaceWith", "The replacement substring.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start", "The position where the search is to begin.", genmParameterType.NumericParameter, True)
            .AddParameter("Count", "The number of substitutions to perform.  If omitted, the default value is -1, which means make all possible substitutions.", genmParameterType.NumericParameter, True)
            .AddParameter("Compare", "The numeric value indicating the kind of comparison: 0 = binary comparison, 1 = textual comparison.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Right
        objFunctionDef = New CFunctionDef
        ' Trace: the last 4 characters of MyText are Text.
        strName = "Right"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns a specified number of characters from the right side of a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", 4) = " & _
                mobjFTWin32.QuoteWrap("Text", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String", "A string expression from which the leftmost characters are returned.", genmParameterType.CharacterParameter, False)
            .AddParameter("Length", "A number indicating how many characters to return.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'RightOf
        objFunctionDef = New CFunctionDef
        ' Counterpart of LeftOf that takes a Start Value instead of an End Value. Trace: My ends
        ' at character 2, so characters 3 to 6, Text, are kept.
        strName = "RightOf"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns the text to the right of a specified value."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", " & mobjFTWin32.QuoteWrap("My", True) & ") = " & mobjFTWin32.QuoteWrap("Text", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Original Text", "The original text to be searched.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start Value", "The value marking the beginning of (but not included in) the text to keep.", genmParameterType.CharacterParameter, False)
            .AddParameter("Start Position", "The starting position of the search (follows 'Left to Right' setting). (Default is 1)", genmParameterType.NumericParameter, True)
            .AddParameter("Left To Right", "If True (default), the text will be searched from Left to Right for the End Value. If False, Right to Left.", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Rnd
        objFunctionDef = New CFunctionDef
        ' The seed argument is flagged False here. The example output is a fixed literal, not a
        ' generated value.
        strName = "Rnd"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns a random number less than 1 but greater than or equal to 0."
            .Example = strName & "(123) = 0.7055475"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "A seed number for the random number generator.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Round
        objFunctionDef = New CFunctionDef
        ' Trace: 123.3432 rounded to 2 places is 123.34, because the dropped digits, 32, are below
        ' half.
        strName = "Round"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns a number rounded to a specified number of decimal places."
            .Example = strName & "(123.3432, 2) = 123.34"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "A numeric expression to be rounded.", genmParameterType.NumericParameter, False)
            .AddParameter("DecimalPlaces", "A number indicating how many places to the right of the decimal are included in the rounding.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'RTrim
        objFunctionDef = New CFunctionDef
        ' Trace: the two trailing spaces are removed and the two leading ones are kept, the mirror
        ' image of the LTrim example.
        strName = "RTrim"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Removes spaces on the right side of a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("  MyText  ", True) & ") = " & _
                mobjFTWin32.QuoteWrap("  MyText", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String", "Any valid string expression.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Second
        objFunctionDef = New CFunctionDef
        ' Trace: the seconds field of 1:01:22 is 22.
        strName = "Second"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a whole number (between 0 and 59) representing the second of the minute."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("10/25/2005 1:01:22 PM", True) & ") = 22"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Time", "Any expression that can represent a time.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Sgn
        objFunctionDef = New CFunctionDef
        ' Trace: -5 is negative, so the result is -1.
        strName = "Sgn"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns an integer indicating the sign of a number."
            .Example = strName & "(-5) = -1"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid numeric expression.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Sin
        objFunctionDef = New CFunctionDef
        ' Takes a radian argument; the example result is a stored literal.
        strName = "Sin"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the sine of an angle."
            .Example = strName & "(3) = 0.141120008"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid numeric expression that expresses an angle in radians.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Space
        objFunctionDef = New CFunctionDef
        ' The expected value is a literal of twelve spaces passed through QuoteWrap, so changing
        ' the example count means retyping that literal.
        strName = "Space"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns a string consisting of the specified number of spaces."
            .Example = strName & "(12) = " & mobjFTWin32.QuoteWrap("            ", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Number", "The number of spaces to return.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Sqr
        objFunctionDef = New CFunctionDef
        ' The help text requires 0 or more. 22 gives about 4.690.
        strName = "Sqr"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the square root of a number."
            .Example = strName & "(22) = 4.69041575982343"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid numeric expression greater than or equal to 0.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'StateName
        objFunctionDef = New CFunctionDef
        ' Its group, StateFunctions, is shared only with StateAbbrev. Include Standard is flagged
        ' True, defaults to False, and widens the accepted input beyond postal codes.
        strName = "StateName"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.StateFunctions
            .Description = "Takes a state abbreviation and returns the full state name."
            .Example = strName & "(""FL"") = ""Florida"""
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("State Abbrev", "A state abbreviation.", genmParameterType.CharacterParameter, False)
            .AddParameter("Include Standard", "If False (default), only postal abbreviations return a result (ex: ""FL"" returns ""Florida""). If True, standard abbreviations will also return a result (ex: ""Fla."" returns ""Florida"").", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'StateAbbrev
        objFunctionDef = New CFunctionDef
        ' The inverse of StateName. Postal Abbrev defaults to True, choosing postal abbreviations
        ' over standard ones.
        strName = "StateAbbrev"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.StateFunctions
            .Description = "Takes a full state name and returns the state abbreviation."
            .Example = strName & "(""Florida"") = ""FL"""
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("State Name", "A state name.", genmParameterType.CharacterParameter, False)
            .AddParameter("Postal Abbrev", "If True (default), a postal abbreviation will be returned (ex: ""Florida"" returns ""FL""). If False, a standard abbreviation will be returned (ex: ""Florida"" returns ""Fla."").", genmParameterType.BooleanParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'StrComp
        objFunctionDef = New CFunctionDef
        ' Returns -1, 0 or 1. Trace: MyText sorts before YourText because M comes before Y, so the
        ' result is -1.
        strName = "StrComp"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns a value indicating the result of a string comparison. Returns: 0 (if String1 = String2), -1 (if String1 < String2) or 1 (if String1 > String2)."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ", " & mobjFTWin32.QuoteWrap("YourText", True) & ") = -1"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("String1", "The first string to compare.", genmParameterType.CharacterParameter, False)
            .AddParameter("String2", "The second string to compare.", genmParameterType.CharacterParameter, False)
            .AddParameter("Compare", "The numeric value indicating the key of comparison to use when evaulating the strings: 0 = binary comparison, 1 = textual comparison.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'String
        objFunctionDef = New CFunctionDef
        ' The count comes first, then the character. Trace: 6 and B give BBBBBB.
        strName = "String"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns a string of a specified length containing a repeating character."
            .Example = strName & "(6, " & mobjFTWin32.QuoteWrap("B", True) & ") = " & _
                mobjFTWin32.QuoteWrap("BBBBBB", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Number", "The length of the returned string.", genmParameterType.NumericParameter, False)
            .AddParameter("Character", "The character to repeat.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'StrReverse
        objFunctionDef = New CFunctionDef
        ' Trace: ABCD reversed is DCBA.
        strName = "StrReverse"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Reverses a string."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("ABCD", True) & ") = " & _
                mobjFTWin32.QuoteWrap("DCBA", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String", "The string whose characters are to be reversed.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Subtract
        objFunctionDef = New CFunctionDef
        ' Trace: 3 - 2 = 1. Any further numbers are subtracted in turn, and Precision comes last.
        strName = "Subtract"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the difference of two or more numbers."
            .Example = strName & "(3, 2) = 1"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number 1", "A starting number for the subtraction.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 2", "A number to subtract.", genmParameterType.NumericParameter, False)
            .AddParameter("Number 3", "A number to subtract.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 4", "A number to subtract.", genmParameterType.NumericParameter, True)
            .AddParameter("Number 5", "A number to subtract.", genmParameterType.NumericParameter, True)
            .AddParameter("Precision", "The number of decimal places (0 - 16) to round the return value. (Default is 2)", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Tan
        objFunctionDef = New CFunctionDef
        ' Takes radians; the example result is a stored literal.
        strName = "Tan"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns the tangent of an angle."
            .Example = strName & "(1.3) = 3.60210244796798"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Number", "Any valid expression that expresses an angle in radians.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Time
        objFunctionDef = New CFunctionDef
        ' Parameterless; the example result is a fixed time string passed through QuoteWrap.
        strName = "Time"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the current system time."
            .Example = strName & "() = " & mobjFTWin32.QuoteWrap("2:35:36 PM", True)
            .ReturnType = genmParameterType.CharacterParameter
        End With
        MyBase.Add(objFunctionDef, strName)

        'TimeSerial
        objFunctionDef = New CFunctionDef
        ' Three numbers flagged False: hour, minute and second. Trace: 12, 20, 49 gives 12:20:49
        ' PM.
        strName = "TimeSerial"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the time for a specific hour, minute, and second."
            .Example = strName & "(12, 20, 49) = " & mobjFTWin32.QuoteWrap("12:20:49 PM", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Hour", "A number between 0 (12:00 AM) and 23 (11:00 PM).", genmParameterType.NumericParameter, False)
            .AddParameter("Minute", "A number between 0 and 60.", genmParameterType.NumericParameter, False)
            .AddParameter("Second", "A number between 0 and 60.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Trim
        objFunctionDef = New CFunctionDef
        ' Trims both sides, combining the effects shown in the LTrim and RTrim examples on the
        ' same input.
        strName = "Trim"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns a copy of a string without the leading or trailing spaces."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("  MyText  ", True) & ") = " & mobjFTWin32.QuoteWrap("MyText", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String", "Any valid string expression.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'True
        objFunctionDef = New CFunctionDef
        ' A parameterless Boolean constant that pairs with the False entry.
        strName = "True"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.LogicalFunctions
            .Description = "Returns the logical value True."
            .Example = strName & "() = " & mobjFTWin32.QuoteWrap("True", True)
            .ReturnType = genmParameterType.BooleanParameter
        End With
        MyBase.Add(objFunctionDef, strName)

        'UCase
        objFunctionDef = New CFunctionDef
        ' Trace: MyText becomes MYTEXT.
        strName = "UCase"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.TextFunctions
            .Description = "Returns a string that has been converted to uppercase."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("MyText", True) & ") = " & _
                mobjFTWin32.QuoteWrap("MYTEXT", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("String", "Any valid string expression.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Weekday
        objFunctionDef = New CFunctionDef
        ' FirstDayofWeek, flagged True, changes where the numbering starts. The example expects 1.
        strName = "Weekday"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a whole number representing the day of the week (between 1 and 7)."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("December 7, 1941", True) & _
                ") = 1"
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Date", "Any expression that can represent a date.", genmParameterType.CharacterParameter, False)
            .AddParameter("FirstDayofWeek", "A number specifying the first day of the week. 0 = PC setting, 1-7 for Sunday through Saturday.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'WeekdayName
        objFunctionDef = New CFunctionDef
        ' Trace: 3 gives Tuesday when counting starts with Sunday as 1. Abbreviate is numeric
        ' here, unlike MonthName's Boolean flag.
        strName = "WeekdayName"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns the weekday name of a specified day of the week."
            .Example = strName & "(3) = " & mobjFTWin32.QuoteWrap("Tuesday", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Weekday", "A number between 1 and 7 indicating the day of the week.", genmParameterType.NumericParameter, False)
            .AddParameter("Abbreviate", "A Boolean value that indicates if the weekday name is to be abbreviated:  -1 = Abbreviated,  0 = Not abbreviated.", genmParameterType.NumericParameter, True)
            .AddParameter("FirstDayofWeek", "The numeric code for the first day of the week: 0 = PC setting, or 1-7 for Sunday through Saturday.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        'Year
        objFunctionDef = New CFunctionDef
        ' The ReturnType is NumericParameter, and the example result is written through QuoteWrap.
        strName = "Year"
        With objFunctionDef
            .Category = genmFunctionCategory.Expression
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a number that represents the year."
            .Example = strName & "(" & mobjFTWin32.QuoteWrap("March 4, 1980", True) & _
                ") = " & mobjFTWin32.QuoteWrap("1980", True)
            .ReturnType = genmParameterType.NumericParameter
            .AddParameter("Date", "Any expression that can represent a date.", genmParameterType.CharacterParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'ZeroFill
        objFunctionDef = New CFunctionDef
        ' Listed in the math group although it returns text. Trace: 9 padded to Length 2 gives 09.
        strName = "ZeroFill"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = True
            .FunctionName = strName
            .GroupName = genmFunctionGroups.MathFunctions
            .Description = "Returns a string filled with 0 to a certain length."
            .Example = strName & "(9, 2) = " & mobjFTWin32.QuoteWrap("09", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Number", "A string expression to be zero-filled.", genmParameterType.NumericParameter, False)
            .AddParameter("Length", "A number indicating the total length of the result.", genmParameterType.NumericParameter, False)
        End With
        MyBase.Add(objFunctionDef, strName)

        'ZeroFillDate
        objFunctionDef = New CFunctionDef
        ' Separator defaults to /, Year Format defaults to True for two-digit years, and Force
        ' Century sets the century. Trace: 7 becomes 07 and 4 becomes 04, and the two-digit year
        ' stays as it is.
        strName = "ZeroFillDate"
        With objFunctionDef
            .Category = genmFunctionCategory.Common
            .CommonFunction = False
            .FunctionName = strName
            .GroupName = genmFunctionGroups.DateTimeFunctions
            .Description = "Returns a date in number format with each interval zero filled."
            .Example = strName & "(7/4/13) = " & mobjFTWin32.QuoteWrap("07/04/13", True)
            .ReturnType = genmParameterType.CharacterParameter
            .AddParameter("Date", "The date that will be zero filled.", genmParameterType.CharacterParameter, False)
            .AddParameter("Separator", "The separator used to separate the individual date components. (Default value is ""/"")", genmParameterType.CharacterParameter, True)
            .AddParameter("Year Format", "If True the year will be returned in zero filled 2 year format, if False the four year value will be returned. (Default is True)", genmParameterType.BooleanParameter, True)
            .AddParameter("Force Century", "The specific century to use for the year.", genmParameterType.NumericParameter, True)
        End With
        MyBase.Add(objFunctionDef, strName)

        ' The normal exit, so the L0 handler below is reached only after an error.
        Exit Sub
    L0:
        ' Resumes at the statement after the one that failed. A failing setter or Add is skipped,
        ' and the remaining entries are still built; a partly configured definition can still be
        ' added by its own MyBase.Add.
        Resume Next
    End Sub
End Class
