' Builds a fixed catalogue of tip-of-the-day entries and serves them as a typed, COM-visible
' collection on top of the generic collection base. Construction creates the constants object and
' then fills the collection through SetupTips, which calls AddTip once per tip; AddTip wraps each
' text and category in a CTip and appends it. Some tip texts are assembled at run time from values
' in the constants object and from action display names looked up through CActionDefs. Lookups by
' position or by key first check ItemExists and return Nothing instead of raising when nothing
' matches. Errors in either builder are traced through the optional Diagnostics object when
' tracing is on, and are then skipped so that the remaining tips still load.
Option Strict On
Option Explicit On
Imports EvlaRo
Imports FTCollection
Imports MiraRex.CConstants
Imports FTScriptProject
Imports GalvoTra
Imports System.Reflection.MethodBase
Imports MiraRex

''' <summary>
''' ComClass needs a public parameterless constructor, and New below is that constructor; creating
''' the object is enough to get a filled collection, with no separate setup call for the caller to
''' make.
''' </summary>
<ComClass()> _
Public Class CTips
    Inherits CGeneric_Collection

    'Private declarations
    Private mobjDiagnostics As CDiag
    ''' <summary>
    ''' Created in New before SetupTips runs; SetupTips reads the target application names from it,
    ''' so it has to exist before any tip text is built.
    ''' </summary>
    Private mobjConst As MiraRex.CConstants

    'Public Properties
    Public Overrides ReadOnly Property Count() As Integer
        Get
            ' Delegates to the base count; when setup raised no errors, this equals the number of
            ' AddTip calls in SetupTips.
            Return MyBase.Count
        End Get
    End Property
    ''' <summary>
    ''' Can be set or cleared at any time; each error handler tests it for Nothing and then for
    ''' IsTraceOn before writing a trace line, so leaving it unset is allowed.
    ''' </summary>
    Public Property Diagnostics As CDiag
        Get
            Return Me.mobjDiagnostics
        End Get
        Set(value As CDiag)
            mobjDiagnostics = value
        End Set
    End Property
    ''' <summary>
    ''' Position lookup guarded by ItemExists, so a position with no entry yields Nothing rather
    ''' than an error. Positions follow insertion order from SetupTips, where the enm_General tips
    ''' come first.
    ''' </summary>
    Public ReadOnly Property Tip(intPositionIndex As Integer) As CTip
        Get
            If Me.ItemExists(intPositionIndex) Then
                ' The cast relies on the stored items being CTip objects, which is what AddTip
                ' appends.
                Return CType(Me.ItemByIndex(intPositionIndex), CTip)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Key overload of Tip with the same Nothing-on-miss rule. AddTip hands Add only the tip
    ''' object, so whatever key a tip is found under is decided by the collection base.
    ''' </summary>
    Public ReadOnly Property Tip(strKey As String) As CTip
        Get
            If Me.ItemExists(strKey) Then
                Return CType(Me.ItemByKey(strKey), CTip)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Default property, so callers can index the collection directly; it behaves exactly like
    ''' Tip(intPositionIndex), including the Nothing result for a missing position.
    ''' </summary>
    Default Public ReadOnly Property Item(intPositionIndex As Integer) As CTip
        Get
            If Me.ItemExists(intPositionIndex) Then
                Return CType(Me.ItemByIndex(intPositionIndex), CTip)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same lookup as Tip(strKey) under a separate name, returning Nothing when ItemExists reports
    ''' no match for the key.
    ''' </summary>
    Public ReadOnly Property ItemByStrKey(strKey As String) As CTip
        Get
            If Me.ItemExists(strKey) Then
                Return CType(Me.ItemByKey(strKey), CTip)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Gives the key check its own name by passing straight to the base ItemExists overload for
    ''' strings.
    ''' </summary>
    Public ReadOnly Property ItemExistsByKey(strKey As String) As Boolean
        Get
            Return Me.ItemExists(strKey)
        End Get
    End Property
    ''' <summary>
    ''' Position counterpart of ItemExistsByKey; callers can test before indexing, although the
    ''' getters above already return Nothing on a miss.
    ''' </summary>
    Public ReadOnly Property ItemExistsByPosIndex(intPositionIndex As Integer) As Boolean
        Get
            Return Me.ItemExists(intPositionIndex)
        End Get
    End Property

    'Public Methods - CCollection
    Public Overrides Sub Clear()
        ' Any exception from the base clear is caught and discarded, so the caller sees no error.
        ' The collection is not refilled afterwards, because only New calls SetupTips.
        Try
            MyBase.Clear()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Wraps one text and its category in a new CTip and appends it. Tips are appended in call
    ''' order, so the order of calls in SetupTips fixes each tip's position.
    ''' </summary>
    Private Sub AddTip(venmTipType As genmTipType, strTipText As String)

        ' An error anywhere below jumps to ErrorHandler, which traces it and resumes at the
        ' statement after the failing one; a failed Add therefore drops only this tip, and
        ' SetupTips carries on with the next.
        On Error GoTo ErrorHandler

        Dim objTip As New CTip

        With objTip
            .TipType = venmTipType
            .TipText = strTipText
        End With

        ' Add is inherited from the collection base and receives only the object.
        Add(objTip)

        ' Turns off the jump to ErrorHandler for the cleanup, so nothing after a successful Add
        ' can send control back into the handler.
        On Error Resume Next

        ' Releases only the local reference; the collection still holds the tip.
        objTip = Nothing

        ' Stops the success path from falling through into the handler label below.
        Exit Sub

ErrorHandler:

        ' Err is copied into locals first because later calls, such as the diagnostics ones, can
        ' reset the Err object before its values are used.
        Dim lngErrNo As Integer
        lngErrNo = Err.Number

        Dim strErrDescription As String
        strErrDescription = Err.Description

        ' Both checks are needed: with no Diagnostics assigned, or with tracing switched off, the
        ' error is dropped without any record.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' GetCurrentMethod reports the method running here, so the trace line names AddTip
                ' as the source; the 0 and red colour arguments match those passed by the
                ' SetupTips handler.
                mobjDiagnostics.AddTraceErr(GetCurrentMethod, lngErrNo, strErrDescription, 0, genmTraceLineColor.enm_Red)
            End If
        End If

        ' Resumes at the statement after the one that raised; if that was Add, the run continues
        ' into the cleanup and Exit Sub and returns normally to SetupTips.
        Resume Next

    End Sub

#Region " Private Methods - Initialization "

    ''' <summary>
    ''' Fills the collection with every tip in a fixed order, grouped by category: the enm_General
    ''' tips first, then enm_GeneraImportant, then enm_GeneraImportant2. It is called only from New,
    ''' so the tips exist as soon as the object does.
    ''' </summary>
    Private Sub SetupTips()

        ' An error while building one tip's text, such as a failing GetConst or action-name
        ' lookup, lands in the handler below, and Resume Next moves on to the following AddTip
        ' line, so only that one tip is lost.
        On Error GoTo ErrorHandler

        ' Used only to turn action-type enum values into their display names, so the tip texts
        ' match whatever names the action definitions return; it is released at the end.
        Dim objSpell As New CActionDefs

            ' Tip texts carry bold and italic HTML tags, so whatever displays them has to render
            ' or strip those tags.
            AddTip(genmTipType.enm_General, "To cancel after you begin dragging the Selector to a target, simply right-click before releasing the left mouse button.")
            ' The application name is not written into the text but read from the constants object
            ' with ToString and prefixed to the sentence; this depends on New having created
            ' mobjConst before calling here.
            AddTip(genmTipType.enm_General, mobjConst.GetConst(genm.enm_TargetApp).ToString & " can interact with web applications.  Simply open Internet Explorer and start targeting.")
            AddTip(genmTipType.enm_General, mobjConst.GetConst(genm.enm_TargetApp).ToString & " is capable of interacting with Internet Explorer.  Other browsers are not supported such as Mozilla Firefox, Google Chrome and Opera.")
            AddTip(genmTipType.enm_General, "Variables, including their values, are saved with the Script Project.")
            AddTip(genmTipType.enm_General, "You can easily re-order the Actions in a Task by using the <b>Move Up</b> and <b>Move Down</b> buttons on the toolbar or <b>Edit</b> menu.")
            AddTip(genmTipType.enm_General, "You can bring up the Welcome Screen anytime by clicking the <b>Welcome Screen</b> option on the <b>Help</b> menu.")
            AddTip(genmTipType.enm_General, "The crosshair icon used to select a target is called the <b>Selector</b>.")
            AddTip(genmTipType.enm_General, "The act of dragging and dropping the Selector on a target is called <b>targeting</b>.")
            AddTip(genmTipType.enm_General, "The program with which your script interacts is called the <b>target application</b>.")
            AddTip(genmTipType.enm_General, "The yellow arrow in the gutter of the Task Editor is known as the <b>Execution Arrow</b>.  It always points to the Action that will be executed next.")
            AddTip(genmTipType.enm_General, "Breakpoints are saved with the Project.")
            AddTip(genmTipType.enm_General, "To increase the viewing area of your script, collapse the Tasks Bar by clicking its <b>minus</b> button.  The <b>plus</b> button will become available allowing you to expand it again later.")
            AddTip(genmTipType.enm_General, "Clicking <b>Stop</b> while the script is running will allow the current iteration of the script to complete before stopping.  To stop immediately, click the <b>Pause</b> button.")
            AddTip(genmTipType.enm_General, "Click the <b>Options</b> button on the Run Bar to expose additional settings.")
            AddTip(genmTipType.enm_General, "Click the <b>Stats</b> button on the Run Bar to view statistics as the script runs.")
            ' RetrieveActionNameFromActionType returns the display name for enm_EndTask and the
            ' concatenation places it between the bold tags, so renaming an action changes this
            ' tip without editing the literal text.
            AddTip(genmTipType.enm_General, "When a Task is added to the Project, it automatically includes an <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_EndTask) & "</b> Action which represents the end of that Task.  It cannot be moved, edited or deleted.")
            AddTip(genmTipType.enm_General, "Actions can be color-coded for organizational purposes by selecting a color from the toolbar or Edit menu.")
            AddTip(genmTipType.enm_General, "To locate the Execution Arrow, click <b>Show Next Action</b> on the toolbar or <b>Edit</b> menu.")
            AddTip(genmTipType.enm_General, "Click <b>Reset Window</b> on the <b>Window</b> menu to quickly restore " & mobjConst.GetConst(genm.enm_TargetApp).ToString & " to its default layout.")
            AddTip(genmTipType.enm_General, "When " & mobjConst.GetConst(genm.enm_TargetApp).ToString & " is started, the window is always placed on the right 60% of the screen.")
            AddTip(genmTipType.enm_General, "Additional Actions are available when targeting the titlebar of an Internet Explorer window.")
            AddTip(genmTipType.enm_General, "Additional Actions are available when targeting the titlebar of a target application.")
            AddTip(genmTipType.enm_General, "To mute, unmute, or toggle the mute state of the computer speakers, add a <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_SetMuteValue) & "</b> Action to the script.")
            AddTip(genmTipType.enm_General, "The <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Sound) & "</b> Action allows you to add audible cues or indicators to your script.  Sounds are an easy way to announce success or to report an error.")
            AddTip(genmTipType.enm_General, "A Project can contain many Tasks, however, only one can be set as the <b>Startup Task</b>, which is the script's starting point.")
            AddTip(genmTipType.enm_General, "Because " & mobjConst.GetConst(genm.enm_TargetApp).ToString & " uses the keyboard and mouse, you should not attempt to use them while a script is running.")
            AddTip(genmTipType.enm_General, "The <b>Rewind Task</b> button on the Run Bar rewinds the script to the top of the <i>Current Task</i>, while the <b>Rewind Script</b> button rewinds the script to the top of the <i>Startup Task</i>.")
            AddTip(genmTipType.enm_General, "Quickly add another Task to the Project by right-clicking any existing Task name, then click <b>Add Task</b> on the popup menu.")
            ' Two separate lookups, one per action type, build a sentence naming both the start
            ' and end actions; each lookup is evaluated before AddTip runs, so a failure in either
            ' drops the whole tip.
            AddTip(genmTipType.enm_General, "When an <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_CallStart) & "</b> Action is created, a corresponding <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_CallEnd) & "</b> Action is created automatically.")
            AddTip(genmTipType.enm_General, "When an <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_CallStart) & "</b> Action is deleted, any corresponding <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Call) & "</b> and <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_CallEnd) & "</b> Actions are also deleted automatically.")
            AddTip(genmTipType.enm_General, "The <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Rewind) & "</b> Action rewinds the script to the top of the <i>Current Task</i> or the top of the <i>Startup Task</i>.  This is useful when a specific database record needs to be re-run.")
            AddTip(genmTipType.enm_General, "Throughout " & mobjConst.GetConst(genm.enm_TargetApp).ToString & ", you will see several places where a button is available having a magic wand icon.  Press this button to open to the <b>Expression Builder</b> for quick access to fields, variables, and other useful pieces of information.")
            AddTip(genmTipType.enm_General, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_UserInput) & "</b> Action to ask the user to enter information without having to stop the script.")
            AddTip(genmTipType.enm_General, "Hovering the <b>Selector</b> over buttons on the Windows Taskbar causes those applications to reveal themselves for quicker targeting. (This behavior can be turned off in <b>Preferences</b>.)")
            AddTip(genmTipType.enm_General, "To print out a hard copy of your script, select the <b>Script Report</b> option from the <b>Reports</b> menu, then click the <b>Print</b> button.")
            AddTip(genmTipType.enm_General, "When building an Action, click the <b>Help</b> button to view the help article for that particular Action.")
            AddTip(genmTipType.enm_General, "When creating an Action, add an explanation in the <b>Note</b> field to document each step. This makes it easier to understand and modify the project in the future.")
            AddTip(genmTipType.enm_General, "Clicking <b>Tip of the Day</b> on the <b>Help</b> menu will show the Tip of the Day view in the View Center.")
            AddTip(genmTipType.enm_General, "To customize the look of your <b>Selector</b>, click <b>Preferences</b> on the <b>Tools</b> menu. Go to the <b>Targeting</b> Section and select your custom bullseye.")
            ' The category changes here; every tip from this line through the end-loop tip is
            ' tagged enm_GeneraImportant, so moving a line between blocks changes its TipType as
            ' well as its position.
            AddTip(genmTipType.enm_GeneraImportant, "If there is an Action in the script that should not be executed, rather than deleting the Action, try using the <b>Disable Action</b> option on the toolbar or <b>Edit</b> menu.")
            AddTip(genmTipType.enm_GeneraImportant, "The <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_SendEncryptedKeystrokes) & "</b> Action provides the ability to encrypt data that is being sent.  For security purposes, once the data is encrypted it cannot be revealed or changed.  To change the data, the Action must be recreated.")
            AddTip(genmTipType.enm_GeneraImportant, "Right-clicking " & mobjConst.GetConst(genm.enm_TargetApp).ToString & " on the Windows Taskbar displays a menu with a <b>Pause</b> and <b>Stop</b> option to easily stop a running script.")
            AddTip(genmTipType.enm_GeneraImportant, "Before the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_LoadFileUsingTemplate) & "</b> Action can be used, a File Template must first be created.  To create a File Template, go to the <b>File Templates</b> view in the View Center.")
            AddTip(genmTipType.enm_GeneraImportant, "The <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action provides over 100 powerful functions to easily manipulate text, numbers, dates and more.")
            AddTip(genmTipType.enm_GeneraImportant, "Rather than targeting the Address Bar of Internet Explorer to navigate to a specific webpage, target the titlebar of Internet Explorer and create a <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_BrowseURL) & "</b> Action.")
            AddTip(genmTipType.enm_GeneraImportant, "Quickly move the yellow Execution Arrow within a Task by dragging it to the desired Action.")
            ' Doubled quotes inside a VB string literal each produce one quote character, so the
            ' shown text has the abbreviation and the state name in quotes.
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>StateName</b> function to convert a state abbreviation (""FL"") to the full state name (""Florida"").")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>DateDiff</b> function to calculate the number of days between two dates.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>FormatNumber</b> function to insert commas into a number.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>Round</b> function to automatically round a number.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>Join</b> function to connect up to 5 separate pieces of text.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>UCase</b> function to quickly convert any text, variable or field to all uppercase letters.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>LCase</b> function to quickly convert any text, variable or field to all lowercase letters.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>Trim</b> function to remove the leading and trailing spaces of a value in a field or variable.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>FormatDateTime</b> function to convert a date such as <b>March 4, 1980</b> to <b>3/4/80</b> or vice versa.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>Len</b> formula to count the number of total characters and spaces of any variable or field value.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>Drop</b> function to quickly drop a specific number of characters from the beginning or end of a value in a field or variable.")
            AddTip(genmTipType.enm_GeneraImportant, "Use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Formulas) & "</b> Action's <b>ZeroFill</b> function to automatically zero-fill the beginning of a number to a specific length.")
            AddTip(genmTipType.enm_GeneraImportant, "To select more than one Action, press and hold the <b>Ctrl</b> key on your keyboard as you click each Action you want to be selected.")
            AddTip(genmTipType.enm_GeneraImportant, "To begin selecting a range of Actions, click to highlight the first Action.  Then, while pressing the <b>Shift</b> key, select the last Action to be highlighted.")
            AddTip(genmTipType.enm_GeneraImportant, "The first time an Excel workbook is targeted, you will be prompted to create a workbook connection.  Once a connection is created, you can target cells, columns, rows, and sheets as well as the entire workbook to create Excel-specific Actions.")
            AddTip(genmTipType.enm_GeneraImportant, "In addition to sending characters, a <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_SendEncryptedKeystrokes) & "</b> Action can send keystroke combinations, such as <b>Ctrl+C</b> or <b>Shift+End</b>.  Be sure to set  the Behavior setting to <b>None</b> in these scenarios to avoid clearing any existing text.")
            AddTip(genmTipType.enm_GeneraImportant, "To setup the email settings for your project, select <b>Project Properties</b> from the <b>Project</b> menu, then click <b>Email Settings</b>.")
            ' The same two action names are each looked up twice while this one string is built.
            AddTip(genmTipType.enm_GeneraImportant, "Using a <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_WaitForTarget) & "</b> Action can be more efficient that using a <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Wait) & "</b> Action. The <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_WaitForTarget) & "</b> Action waits until a specific target appears (or disappears) while the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Wait) & "</b> Action always waits for a specific amount of time even if the target app is ready to proceed.")
            AddTip(genmTipType.enm_GeneraImportant, "Use an <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_SendEmail) & "</b> Action to send a notification when an Error occurs, or simply to inform that the script ran successfully.")
            AddTip(genmTipType.enm_GeneraImportant, "Right-click a <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_EndLoop) & "</b> Action to access the <b>Adjust Loop</b> menu.  This provides options for controlling the current loop number, such as <b>Restart Loop</b> and <b>Go To Loop</b>.")
            ' Final block: the remaining tips are tagged enm_GeneraImportant2.
            AddTip(genmTipType.enm_GeneraImportant2, "You can embed <b>If</b> statements within other <b>If</b> statements to create complex logic.")
            AddTip(genmTipType.enm_GeneraImportant2, mobjConst.GetConst(genm.enm_TargetApp).ToString & " supports command line automation.  Refer to the <b>Advanced</b> section of the help file for a list of supported switches.")
            AddTip(genmTipType.enm_GeneraImportant2, "When creating a <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Click) & "</b> Action for a webpage target, check the <b>Bypass the mouse for a faster click</b> option to increase the speed of the script.")
            AddTip(genmTipType.enm_GeneraImportant2, "A variable can be nested within a field name to dynamically change that field name.  The following example shows how a number variable can be used to control the desired field name:  <b>[!MyField[%MyNumber]]</b>")
            ' This tip reads the enm_TargetAppAssist constant instead of enm_TargetApp, so it
            ' names a different program from the other tips.
            AddTip(genmTipType.enm_GeneraImportant2, "Use the Deployment View to set up buttons that will run a Task when clicked.  Buttons can be added to nearly any application.  Once the button is saved with the Project, load the Project file into " & mobjConst.GetConst(genm.enm_TargetAppAssist).ToString & " and watch as the buttons suddenly appear.")
            AddTip(genmTipType.enm_GeneraImportant2, "The <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_Script) & "</b> Action is intended for advanced users having the need to run VBScript to programmatically integrate with other custom built applications.")
            AddTip(genmTipType.enm_GeneraImportant2, "Click <b>Import</b> on the <b>File</b> menu to open the Import Wizard allowing you to import data, tasks, file templates, lists, variables, Emulator connections, Excel connections, and FTP connections from other Project files.")
            AddTip(genmTipType.enm_GeneraImportant2, "When copying data from the cells of a table in a web application, use the <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_BrowseTableGoToNextCell) & "</b> and <b>" & objSpell.RetrieveActionNameFromActionType(genmAction.enm_BrowseTableCopyCellValue) & "</b> Actions to navigate the rows and columns.")

        ' Cleanup runs with errors ignored, so releasing objSpell cannot re-enter the handler.
        On Error Resume Next

        objSpell = Nothing

        Exit Sub

' Same handling as in AddTip, but it catches failures raised here while the argument strings are
' built; failures inside AddTip are handled and cleared there and never reach this handler.
ErrorHandler:

        Dim lngErrNo As Integer
        lngErrNo = Err.Number

        Dim strErrDescription As String
        strErrDescription = Err.Description

        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceErr(GetCurrentMethod, lngErrNo, strErrDescription, 0, genmTraceLineColor.enm_Red)
            End If
        End If

        ' Execution resumes after the failing statement, normally the next AddTip line, so the
        ' later tips are still added.
        Resume Next

    End Sub

#End Region

#Region "Public Method(s)- Class Implementation"


    ''' <summary>
    ''' Creates the constants object, then fills the tips. Any exception that escapes is caught and
    ''' ignored, so the body does not make construction fail, though the collection can end up with
    ''' fewer tips than SetupTips lists.
    ''' </summary>
    Public Sub New()

        Try

            ' Has to run before SetupTips, because the tip texts read from it.
            mobjConst = New MiraRex.CConstants()

            SetupTips()

        Catch ex As Exception

        End Try

    End Sub

#End Region



End Class
