' Writes the settings of one script action into the diagnostics trace, one labelled line per
' property, and does so only while tracing is on. DiagnosticDump_ActionDetails uses the
' class-level mobjDiagnostics when no diagnostics object is passed in. It writes the common fields
' and extended properties first. It then adds browser, window and menu target sections, chosen by
' the action's target technology. The indent levels passed to AddTraceItem nest the output: a
' header, its fields one level deeper, and collection entries deeper again, with everything
' shifted down one level when the action is a sub-action of a sequence. Runtime errors are logged
' by an error handler, and the dump then carries on.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports FTWin32.CImports.User32
Imports JalriRel.CImports.GlobalConstants

Partial Public Class CScriptProject

    'A module level instance of the diag object, so members without access to one can still get at it

#Region "Diagnostic Dump Routines"

    ''' <summary>
    ''' Dumps objAction under a numbered header; intActionIndex appears only in that header text.
    ''' blnIsSequenceSubAction selects the header wording and pushes every following line one indent
    ''' level deeper, so a sub-action nests beneath its parent sequence's dump. Nothing is written
    ''' unless tracing is on.
    ''' </summary>
    Public Sub DiagnosticDump_ActionDetails(ByRef objAction As CAction, intActionIndex As Integer, _
                                            ByRef objDiagnostics As EvlaRo.CDiag, _
                                            blnIsSequenceSubAction As Boolean)

        ' Added to every detail level: 0 for a top-level action, 1 for a sequence sub-action.
        Dim intIndentModifier As Integer
        ' Any runtime error below jumps to ErrHandler, which logs it and resumes at the following
        ' statement.
        On Error GoTo ErrHandler

        ' Because objDiagnostics is ByRef, putting the class-level object in here also updates the
        ' caller's variable.
        If objDiagnostics Is Nothing Then objDiagnostics = mobjDiagnostics
        ' Leaves before any strings are built when there is no diagnostics object or tracing is
        ' off, so a disabled trace costs only this check.
        If objDiagnostics Is Nothing OrElse objDiagnostics.IsTraceOn = False Then Exit Sub

        With objDiagnostics

            If blnIsSequenceSubAction Then
                ' For a sub-action the header is at level 6, fields at 7, extended properties and
                ' target details at 8, and table, parent and menu entries at 9.
                intIndentModifier = 1
                'Sub header
                .AddTraceItem(MethodBase.GetCurrentMethod, "Sequence SubAction (" & intActionIndex & "):", 6)
            Else
                ' For a top-level action the header is at level 5, fields at 6, and nested items
                ' at 7 and 8.
                intIndentModifier = 0
                'Main header
                .AddTraceItem(MethodBase.GetCurrentMethod, "CAction (" & intActionIndex & "):", 5)
            End If

            ' Every field line uses intIndentModifier + 6, which puts it one level below its
            ' header for both kinds of action.
            .AddTraceItem(MethodBase.GetCurrentMethod, "ActionID = " & objAction.ActionID.ToString, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "ActionType = " & objAction.ActionType.ToString, intIndentModifier + 6)
            ' SequenceType is only written for sequence-call actions.
            If objAction.ActionType = GalvoTra.genmAction.enumSequenceCall Then .AddTraceItem(MethodBase.GetCurrentMethod, "SequenceType = " & objAction.SequenceType.ToString, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "Breakpoint = " & objAction.Breakpoint, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "Notes = " & objAction.Notes, intIndentModifier + 6)
            ' The Disabled flag is written under the label Comment.
            .AddTraceItem(MethodBase.GetCurrentMethod, "Comment = " & objAction.Disabled, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "Color = " & objAction.Color.ToString, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "Locked = " & objAction.Locked, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "LineNum = " & objAction.LineNum, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "Version = " & objAction.Version, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "VersionMinor = " & objAction.VersionMinor, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "VersionRevision = " & objAction.VersionRevision, intIndentModifier + 6)
            ' Header for the extended property list; it is written even when the list is empty.
            .AddTraceItem(MethodBase.GetCurrentMethod, "Extended Properties:", intIndentModifier + 6)
            'Extended Props
            Dim pintPropertyCount As Integer
            ' Running 1-based number shown beside each property.
            pintPropertyCount = 0
            For Each objProperty As JalriRel.CProperty In objAction.ExtProp
                pintPropertyCount += 1
                ' Each property is written one level below the list header as its position, its
                ' name in brackets and its value in quotes, so the second entry reads Property (2)
                ' -> [name] = 'value'.
                .AddTraceItem(MethodBase.GetCurrentMethod, "Property (" & pintPropertyCount & ") -> [" & objProperty.Name & "] = '" & CStr(objProperty.Value) & "'", intIndentModifier + 7)
            Next objProperty
            ' The remaining common fields go back to the normal detail level after the property
            ' list.
            .AddTraceItem(MethodBase.GetCurrentMethod, "TargetIsTitleBar = " & objAction.TargetIsTitleBar, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "Caption = " & objAction.Caption, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "CaptionCheckLen = " & objAction.CaptionCheckLen, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "CaptionCheckMode = " & objAction.CaptionCheckMode, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "Modal = " & objAction.Modal, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "MouseX = " & objAction.MouseX, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "MouseY = " & objAction.MouseY, intIndentModifier + 6)
            .AddTraceItem(MethodBase.GetCurrentMethod, "TargetTechnology = " & objAction.TargetTechnology.ToString, intIndentModifier + 6)

            ' An action with no target technology gets no target sections at all, even when
            ' TargetIsTitleBar is set.
            If objAction.TargetTechnology <> GalvoTra.genmTechnology.enumTech_NONE Then

                ' A browser target lists document, element and table-cell details one level below
                ' its section header.
                If objAction.TargetTechnology = GalvoTra.genmTechnology.enumTech_BROWSER Then
                    .AddTraceItem(MethodBase.GetCurrentMethod, "Browser Target Details:", intIndentModifier + 6)
                    'Target Properties
                    .AddTraceItem(MethodBase.GetCurrentMethod, "HTMLDocDomain = " & objAction.HTMLDocDomain, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "HTMLDocFrameName = " & objAction.HTMLDocFrameName, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "HTMLDocNameProp = " & objAction.HTMLDocNameProp, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "HTMLDocURL = " & objAction.HTMLDocURL, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemAlt = " & objAction.ElemAlt, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemHref = " & objAction.ElemHref, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemID = " & objAction.ElemID, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemInnerText = " & objAction.ElemInnerText, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemName = " & objAction.ElemName, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemOptionValue = " & objAction.ElemOptionValue, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemSrc = " & objAction.ElemSrc, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemSrcIndex = " & objAction.ElemSrcIndex, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemTagName = " & objAction.ElemTagName, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemType = " & objAction.ElemType, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemValue = " & objAction.ElemValue, intIndentModifier + 7)
                    ' Element geometry follows as separate client and offset lines, each in left,
                    ' top, width, height order.
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemClientLeft = " & objAction.ElemClientLeft, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemClientTop = " & objAction.ElemClientTop, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemClientWidth = " & objAction.ElemClientWidth, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemClientHeight = " & objAction.ElemClientHeight, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemOffsetLeft = " & objAction.ElemOffsetLeft, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemOffsetTop = " & objAction.ElemOffsetTop, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemOffsetWidth = " & objAction.ElemOffsetWidth, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ElemOffsetHeight = " & objAction.ElemOffsetHeight, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "TableCellRowPos = " & objAction.TableCellRowPos, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "TableCellColPos = " & objAction.TableCellColPos, intIndentModifier + 7)
                    'CAction_BrowserTable
                    .AddTraceItem(MethodBase.GetCurrentMethod, "TreatAsTable = " & objAction.TreatAsTable, intIndentModifier + 7)
                    ' TreatAsTableMode is only written when TreatAsTable is true, one level deeper
                    ' again.
                    If objAction.TreatAsTable Then
                        .AddTraceItem(MethodBase.GetCurrentMethod, "TreatAsTableMode = " & objAction.TreatAsTableMode.ToString, intIndentModifier + 8)
                    End If

                    'Do the parent details
                    Dim intTablePos As Integer
                    ' Numbers each entry of ParentTables from 1, in enumeration order.
                    intTablePos = 0
                    For Each objNewTable As CAction_BrowserTable In objAction.ParentTables
                        intTablePos += 1
                        ' Each table gets a numbered header at the nested level, with its fields
                        ' one level deeper.
                        .AddTraceItem(MethodBase.GetCurrentMethod, "CAction_BrowserTable (" & intTablePos & "):", intIndentModifier + 7)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentLevel = " & objNewTable.ParentLevel, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ColCaptions = " & objNewTable.ColCaptions, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "TotalColCount = " & objNewTable.TotalColCount, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "RequireColMatch = " & objNewTable.RequireColMatch, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "UseAllCols = " & objNewTable.UseAllCols, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "RequiredColCount = " & objNewTable.RequiredColCount, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "PositionIndex = " & objNewTable.PositionIndex, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "IgnoreColCount = " & objNewTable.IgnoreColCount, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "AlwaysUsePosIndex = " & objNewTable.AlwaysUsePosIndex, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "TotalRowCount = " & objNewTable.TotalRowCount, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ChildTableRowPos = " & objNewTable.ChildTableRowPos, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ChildTableColPos = " & objNewTable.ChildTableColPos, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ColSpecifier = " & objNewTable.ColSpecifier, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ClientLeft = " & objNewTable.ClientLeft, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ClientTop = " & objNewTable.ClientTop, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ClientWidth = " & objNewTable.ClientWidth, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ClientHeight = " & objNewTable.ClientHeight, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "OffsetLeft = " & objNewTable.OffsetLeft, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "OffsetTop = " & objNewTable.OffsetTop, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "OffsetWidth = " & objNewTable.OffsetWidth, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "OffsetHeight = " & objNewTable.OffsetHeight, intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "SrcIndex = " & objNewTable.SrcIndex, intIndentModifier + 8)
                    Next objNewTable
                End If

                ' Window details are written for .NET or Win32 targets, and also for a title-bar
                ' target of any other technology. A browser title-bar action therefore gets both
                ' the browser and the window sections. Or evaluates all three operands.
                If objAction.TargetTechnology = GalvoTra.genmTechnology.enumTech_DOTNET Or _
                   objAction.TargetTechnology = GalvoTra.genmTechnology.enumTech_WIN32 Or _
                   objAction.TargetIsTitleBar Then
                    ' Class and root identifiers, then the window offsets, follow at the nested
                    ' level.
                    .AddTraceItem(MethodBase.GetCurrentMethod, "Window's Target Details:", intIndentModifier + 6)

                    .AddTraceItem(MethodBase.GetCurrentMethod, "ClassId = " & objAction.ClassId, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ClassId = " & objAction.ClassId, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "ClassName = " & objAction.ClassName, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "RootCaption = " & objAction.RootCaption, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "RootClassID = " & objAction.RootClassID, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "RootClassName = " & objAction.RootClassName, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "RootOwnerCaption = " & objAction.RootOwnerCaption, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "RootOwnerClassID = " & objAction.RootOwnerClassID, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "RootOwnerClassName = " & objAction.RootOwnerClassName, intIndentModifier + 7)

                    ' Window offsets are written in left, top, right, bottom order.
                    .AddTraceItem(MethodBase.GetCurrentMethod, "WindowOffsetLeft = " & objAction.WindowOffsetLeft, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "WindowOffsetTop = " & objAction.WindowOffsetTop, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "WindowOffsetRight = " & objAction.WindowOffsetRight, intIndentModifier + 7)
                    .AddTraceItem(MethodBase.GetCurrentMethod, "WindowOffsetBottom = " & objAction.WindowOffsetBottom, intIndentModifier + 7)

                    ' The parent list header is written even when ParentageDepth is 0; in that
                    ' case no parent entries follow it.
                    .AddTraceItem(MethodBase.GetCurrentMethod, "Parent Captions:", intIndentModifier + 6)
                    ' Parent indexes run from 1 to ParentageDepth and go straight to each
                    ' GetParent accessor, so those accessors are queried 1-based. For example, a
                    ' depth of 2 writes Parent (1) and Parent (2), each with seven fields.
                    For intParentCounter As Integer = 1 To objAction.ParentageDepth
                        .AddTraceItem(MethodBase.GetCurrentMethod, "Parent (" & intParentCounter & "):", intIndentModifier + 7)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentCaption = " & objAction.GetParentCaption(intParentCounter), intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentClassID = " & objAction.GetParentClassID(intParentCounter), intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentClassName = " & objAction.GetParentClassName(intParentCounter), intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentLeft = " & objAction.GetParentLeft(intParentCounter), intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentTop = " & objAction.GetParentTop(intParentCounter), intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentRight = " & objAction.GetParentRight(intParentCounter), intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentBottom = " & objAction.GetParentBottom(intParentCounter), intIndentModifier + 8)
                    Next intParentCounter
                End If

                ' Menu parentage is only written for Win32 targets, after the window section.
                If objAction.TargetTechnology = GalvoTra.genmTechnology.enumTech_WIN32 Then
                    .AddTraceItem(MethodBase.GetCurrentMethod, "Window Menu Target Details:", intIndentModifier + 6)
                    Dim intMenuCounter As Integer
                    ' Same 1-based walk as the parent list, up to MenuParentageDepth; a depth of 0
                    ' leaves just the section header.
                    For intMenuCounter = 1 To objAction.MenuParentageDepth
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentMenu (" & intMenuCounter & "):", intIndentModifier + 7)
                        ' Each menu level records its caption and the match position stored for
                        ' it.
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentMenuCaption = " & objAction.GetParentMenuCaption(intMenuCounter), intIndentModifier + 8)
                        .AddTraceItem(MethodBase.GetCurrentMethod, "ParentMenuMatchPosition = " & objAction.GetParentMenuMatchPosition(intMenuCounter), intIndentModifier + 8)
                    Next intMenuCounter
                End If

            End If
        End With

        On Error Resume Next
        ' Leaves before the ErrHandler label so that a successful dump never runs the error block.
        Exit Sub

' Reached from any failing statement above, such as an access through a Nothing objAction or a
' property getter that raises.
ErrHandler:
        Dim errNum As Integer
        Dim errDesc As String
        ' The error details are copied before any further calls are made, because those calls can
        ' reset the Err object.
        errNum = Err.Number
        errDesc = Err.Description

        ' Errors are reported through the class-level mobjDiagnostics, not the objDiagnostics
        ' argument, and only when its trace is on.
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                ' Logged at indent 0 with the error colour, so it stands apart from the nested
                ' dump lines.
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, errNum, errDesc, 0, GalvoTra.genmTraceLineColor.traceErr)
            End If
        End If

        ' Resumes at the statement after the one that failed. A single unreadable property
        ' therefore costs one error line and the rest of the dump is still written. Repeated
        ' failures, such as from a Nothing action, each log their own error.
        Resume Next
    End Sub
#End Region
End Class
