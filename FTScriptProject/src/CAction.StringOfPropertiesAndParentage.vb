' Keeps an action's window parentage chain (caption, class ID, class name, relative rectangle and
' handle for each level) and its menu parentage chain (caption and match position) in parallel
' 1-based arrays, and turns all of the action's properties into an indented multi-line text block.
' Window setters grow the arrays on demand through SetParentageArySize, and menu setters do the
' same through SetMenuParentageArySize. Getters return an empty string or zero for any index
' outside 1 to the current depth. Each setter marks mobjDirty and raises ItemChanged. Each
' procedure traps errors, logs them through mobjDiagnostics when tracing is on, and resumes at the
' next statement, so no failure reaches the caller.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports FTCollection
Imports JalriRel
Imports EvlaRo
Imports FTEncryption
Imports GalvoTra
Imports MiraRex
Imports CyleNo
Imports ZenveRel
Imports ZenviZa
Imports LansaVik
Imports ZallaVel
Imports FTTimer
Imports FTWin32
Imports FTWin32.modAPI_Windows
Imports ADODB

Partial Public Class CAction

	''' <summary>
	''' Builds the text one label per line, indenting every continuation line by 43 spaces. The two
	''' parentage chains are read back through the Get accessors below, so only levels 1 to each
	''' depth are shown.
	''' </summary>
	Public Function StringOfProperties() As String
		On Error GoTo procError

		Dim strOfProps As String
		Dim I As Integer

		' Each label is padded to 22 characters before ":[", so the values line up in one column.
		' Class IDs go through StrToHexStr and are shown as hex text, and Modal goes through
		' CShort so it prints as a number.
		strOfProps = "Action -> Annotation            :[" & Me.Notes & "]," & vbCrLf _
		 & Space(43) _
		 & "Action Version        :[" & Me.Version & "." & Me.VersionMinor & "." & Me.VersionRevision & "]," & vbCrLf _
		 & Space(43) _
		 & "HTMLDocDomain         :[" & Me.HTMLDocDomain & "]," & vbCrLf _
		 & Space(43) _
		 & "HTMLDocFrameName      :[" & Me.HTMLDocFrameName & "]," & vbCrLf _
		 & Space(43) _
		 & "HTMLDocNameProp       :[" & Me.HTMLDocNameProp & "]," & vbCrLf _
		 & Space(43) _
		 & "HTMLDocURL            :[" & Me.HTMLDocURL & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemName              :[" & Me.ElemName & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemTagName           :[" & Me.ElemTagName & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemType              :[" & Me.ElemType & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemValue             :[" & Me.ElemValue & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemId                :[" & Me.ElemID & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemInnerText         :[" & Me.ElemInnerText & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemHref              :[" & Me.ElemHref & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemAlt               :[" & Me.ElemAlt & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemSrc               :[" & Me.ElemSrc & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemSrcIndex          :[" & Me.ElemSrcIndex & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemOptionValue       :[" & Me.ElemOptionValue & "]," & vbCrLf _
		 & Space(43) _
		 & "ElemClient(L,T)(W,H)  :[(" & Me.ElemClientLeft & "," & Me.ElemClientTop & ")(" & Me.ElemClientWidth & "," & Me.ElemClientHeight & ")]," & vbCrLf _
		 & Space(43) _
		 & "ElemOffset(L,T)(W,H)  :[(" & Me.ElemOffsetLeft & "," & Me.ElemOffsetTop & ")(" & Me.ElemOffsetWidth & "," & Me.ElemOffsetHeight & ")]," & vbCrLf _
		 & Space(43) _
		 & "TreatAsTable          :[" & Me.TreatAsTable & "]," & vbCrLf _
		 & Space(43) _
		 & "TreatAsTableMode      :[" & Me.TreatAsTableMode & "]," & vbCrLf _
		 & Space(43) _
		 & vbCrLf _
		 & Space(43) _
		 & "Caption               :[" & Me.Caption & "]," & vbCrLf _
		 & Space(43) _
		 & "CaptionCheckLen       :[" & Me.CaptionCheckLen & "]," & vbCrLf _
		 & Space(43) _
		 & "CaptionCheckMode      :[" & Me.CaptionCheckMode & "]," & vbCrLf _
		 & Space(43) _
		 & "ClassId               :[" & mobjFTWin32.StrToHexStr(Me.ClassId) & "]," & vbCrLf _
		 & Space(43) _
		 & "ClassName             :[" & Me.ClassName & "]," & vbCrLf _
		 & Space(43) _
		 & "Action Version        :[" & Me.Version & "." & Me.VersionMinor & "." & Me.VersionRevision & "]," & vbCrLf _
		 & Space(43) _
		 & "Modal                 :[" & CShort(Me.Modal) & "]," & vbCrLf _
		 & Space(43) _
		 & "Mouse(X,Y)            :[(" & Me.MouseX & "," & Me.MouseY & ")] " & vbCrLf _
		 & Space(43) _
		 & "RootCaption           :[" & Me.RootCaption & "]," & vbCrLf _
		 & Space(43) _
		 & "RootClassID           :[" & mobjFTWin32.StrToHexStr(Me.RootClassID) & "]," & vbCrLf _
		 & Space(43) _
		 & "RootClassName         :[" & Me.RootClassName & "]," & vbCrLf _
		 & Space(43) _
		 & "RootOwnerCaption      :[" & Me.RootOwnerCaption & "]," & vbCrLf _
		 & Space(43) _
		 & "RootOwnerClassID      :[" & mobjFTWin32.StrToHexStr(Me.RootOwnerClassID) & "]," & vbCrLf _
		 & Space(43) _
		 & "RootOwnerClassName    :[" & Me.RootOwnerClassName & "]," & vbCrLf _
		 & Space(43) _
		 & "WindowOffset(L,T)(R,B):[(" & Me.WindowOffsetLeft & "," & Me.WindowOffsetTop & ")(" & Me.WindowOffsetRight & "," & Me.WindowOffsetBottom & ")] " & vbCrLf _
		 & Space(43)

		' sSpace holds the line break plus indentation that starts each line of the current level,
		' and each tree loop rebuilds it per level.
		Dim sSpace As String
		' Walks from the target window's immediate parent (level 1) up to the root (level
		' ParentageDepth). A depth of 0 skips the loop, so no parent lines are written.
		For I = 1 To Me.ParentageDepth

			If I = 1 Then
				sSpace = vbCrLf & Space(43)
			Else
				' Deeper levels are drawn as a tree: level 2 gets "|_" right at column 43, level 3
				' gets two more spaces before "|_", and level 4 gets four, because the extra space
				' is 2*(I-2).
				sSpace = vbCrLf & Space(43) & Space(2 * (I - 2)) _
				 & "|_"
			End If

			strOfProps = strOfProps _
			 & sSpace & "(" & I & ") ParentCaption      :[" & Me.GetParentCaption(I) & "]"
			' With a depth of 1 only the immediate-parent marker appears, because the root test is
			' an ElseIf and is never reached for I = 1.
			If I = 1 Then
				strOfProps = strOfProps _
				 & "   <-- Target Window's Immediate Parent"
			ElseIf I = Me.ParentageDepth Then
				strOfProps = strOfProps _
				& "   <-- Root Parent (the DeskTop is its Immediate Parent)"
			End If
			' The remaining three lines of the level share the same sSpace prefix, so they line up
			' under that level's caption line.
			strOfProps = strOfProps _
			 & sSpace & "(" & I & ") ParentClassID      :[" & mobjFTWin32.StrToHexStr(Me.GetParentClassID(I)) & "]" _
			 & sSpace & "(" & I & ") ParentClassName    :[" & Me.GetParentClassName(I) & "]" _
			 & sSpace & "(" & I & ") ParentRelativeRect :[(" & Me.GetParentLeft(I) & "," & Me.GetParentTop(I) & ")(" & Me.GetParentRight(I) & "," & Me.GetParentBottom(I) & ")] "

		Next I

		' The menu chain uses the same tree layout. Level 1 is the target menu item and level
		' MenuParentageDepth is the root menu.
		For I = 1 To Me.MenuParentageDepth

			If I = 1 Then
				sSpace = vbCrLf & Space(43)
			Else
				sSpace = vbCrLf & Space(43) & Space(2 * (I - 2)) _
				 & "|_"
			End If

			strOfProps = strOfProps _
			 & sSpace & "(" & I & ") ParentMenuCaption       :[" & Me.GetParentMenuCaption(I) & "]"
			If I = 1 Then
				strOfProps = strOfProps _
				 & "   <-- Target Menu Item"
			ElseIf I = Me.MenuParentageDepth Then
				strOfProps = strOfProps _
				& "   <-- Root Menu"
			End If
			strOfProps = strOfProps _
			 & sSpace & "(" & I & ") ParentMenuMatchPosition :[" & Me.GetParentMenuMatchPosition(I) & "]"
		Next I

		' Ends the block with a line break and the standard indent, the same trailing spacing the
		' property section ends with.
		strOfProps = strOfProps & vbCrLf & Space(43)
		StringOfProperties = strOfProps

		Exit Function
' Resume Next continues after the failing statement, so a failure in one piece still returns the
' rest of the text. If the first assignment fails, the result holds only the parentage lines.
procError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

	End Function

    ''' <summary>
    ''' Drops every window parentage level by setting the depth to 0. The menu arrays are left
    ''' alone, and this neither sets Dirty nor raises ItemChanged.
    ''' </summary>
    Public Sub ClearParentageArrays()
        On Error GoTo procError

        SetParentageArySize(0)

        Exit Sub
procError:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Single place where the window depth and its five arrays change together, so they always stay
    ''' parallel with upper bound equal to the depth. Index 0 exists but the getters never read it.
    ''' </summary>
    Private Sub SetParentageArySize(ByVal intParentageArySize As Integer)
        On Error GoTo procError

        ' A negative size is clamped to 0, so the arrays keep one unused slot and the depth
        ' becomes 0.
        If intParentageArySize < 0 Then intParentageArySize = 0

        mintParentageDepth = intParentageArySize
        ' Preserve keeps existing levels when growing. Shrinking from depth 5 to 2 discards levels
        ' 3 to 5, and growing back brings them back empty.
        ReDim Preserve maryParentCaption(mintParentageDepth)
        ReDim Preserve maryParentClassID(mintParentageDepth)
        ReDim Preserve maryParentClassName(mintParentageDepth)
        ReDim Preserve maryParentPosRect(mintParentageDepth)
        ReDim Preserve maryParentHwnd(mintParentageDepth)

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns "" for index 0, for negative indexes and for indexes past the depth, so callers can
    ''' probe levels without checking ParentageDepth first.
    ''' </summary>
    Public Function GetParentCaption(ByVal intParentIndex As Integer) As String

        On Error GoTo procError

        GetParentCaption = ""

        If (intParentIndex > 0) And (intParentIndex <= mintParentageDepth) Then
            GetParentCaption = maryParentCaption(intParentIndex)
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' An index past the depth grows every window array to that index first. Setting level 5 at
    ''' depth 2 makes the depth 5, with levels 3 and 4 left empty. An index below zero fails on the
    ''' write, the handler logs it, and Resume Next still sets Dirty and raises ItemChanged.
    ''' </summary>
    Public Sub SetParentCaption(ByVal intParentIndex As Integer, ByVal strCaption As String)

        On Error GoTo procError

        If intParentIndex > mintParentageDepth Then
            SetParentageArySize(intParentIndex)
        End If
        ' Dirty is set before ItemChanged is raised, so event handlers already see the action as
        ' modified.
        maryParentCaption(intParentIndex) = strCaption
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True
        RaiseEvent ItemChanged()

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the stored class ID as raw text. StringOfProperties converts it with StrToHexStr
    ''' only for display.
    ''' </summary>
    Public Function GetParentClassID(ByVal intParentIndex As Integer) As String

        On Error GoTo procError

        GetParentClassID = ""

        If (intParentIndex > 0) And (intParentIndex <= mintParentageDepth) Then
            GetParentClassID = maryParentClassID(intParentIndex)
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Grows the arrays on demand like SetParentCaption. Growing clears nothing at lower levels,
    ''' because the resize preserves their values.
    ''' </summary>
    Public Sub SetParentClassID(ByVal intParentIndex As Integer, ByVal strClassID As String)

        On Error GoTo procError

        If intParentIndex > mintParentageDepth Then
            SetParentageArySize(intParentIndex)
        End If
        maryParentClassID(intParentIndex) = strClassID
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True
        RaiseEvent ItemChanged()

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns "" outside 1 to ParentageDepth, in the same way as the other string getters.
    ''' </summary>
    Public Function GetParentClassName(ByVal intParentIndex As Integer) As String

        On Error GoTo procError

        GetParentClassName = ""

        If (intParentIndex > 0) And (intParentIndex <= mintParentageDepth) Then
            GetParentClassName = maryParentClassName(intParentIndex)
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Same grow, store, Dirty, ItemChanged sequence as the other window-level setters.
    ''' </summary>
    Public Sub SetParentClassName(ByVal intParentIndex As Integer, ByVal strClassName As String)

        On Error GoTo procError

        If intParentIndex > mintParentageDepth Then
            SetParentageArySize(intParentIndex)
        End If
        maryParentClassName(intParentIndex) = strClassName
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True
        RaiseEvent ItemChanged()

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' There is no explicit default here, so an out-of-range index returns the function's implicit
    ''' value 0.
    ''' </summary>
    Public Function GetParentHwnd(ByVal intParentIndex As Integer) As Integer

        On Error GoTo procError

        If (intParentIndex > 0) And (intParentIndex <= mintParentageDepth) Then
            GetParentHwnd = maryParentHwnd(intParentIndex)
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Unlike the caption setters, this raises ItemChanged before setting Dirty, so handlers run
    ''' while mobjDirty still holds its previous state.
    ''' </summary>
    Public Sub SetParentHwnd(ByVal intParentIndex As Integer, ByVal intParentHwnd As Integer)

        On Error GoTo procError

        If intParentIndex > mintParentageDepth Then
            SetParentageArySize(intParentIndex)
        End If
        maryParentHwnd(intParentIndex) = intParentHwnd
        RaiseEvent ItemChanged()
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Reads one edge of the stored relative rectangle for the level. Out of range it returns the
    ''' implicit 0, the same as the other edge getters.
    ''' </summary>
    Public Function GetParentLeft(ByVal intParentIndex As Integer) As Integer

        On Error GoTo procError

        If (intParentIndex > 0) And (intParentIndex <= mintParentageDepth) Then
            GetParentLeft = maryParentPosRect(intParentIndex).Left
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Writes only the Left edge, leaving the level's Top, Right and Bottom as they were. New
    ''' levels created by growth keep their default edges until each edge is set.
    ''' </summary>
    Public Sub SetParentLeft(ByVal intParentIndex As Integer, ByVal nVal As Integer)

        On Error GoTo procError

        If intParentIndex > mintParentageDepth Then
            SetParentageArySize(intParentIndex)
        End If
        maryParentPosRect(intParentIndex).Left = nVal
        RaiseEvent ItemChanged()
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Top edge of the level's relative rectangle, or 0 outside 1 to ParentageDepth.
    ''' </summary>
    Public Function GetParentTop(ByVal intParentIndex As Integer) As Integer

        On Error GoTo procError

        If (intParentIndex > 0) And (intParentIndex <= mintParentageDepth) Then
            GetParentTop = maryParentPosRect(intParentIndex).Top
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Like SetParentLeft and SetParentHwnd, raises ItemChanged before setting Dirty.
    ''' </summary>
    Public Sub SetParentTop(ByVal intParentIndex As Integer, ByVal nVal As Integer)

        On Error GoTo procError

        If intParentIndex > mintParentageDepth Then
            SetParentageArySize(intParentIndex)
        End If
        maryParentPosRect(intParentIndex).Top = nVal
        RaiseEvent ItemChanged()
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Right edge of the level's relative rectangle, or 0 outside 1 to ParentageDepth.
    ''' </summary>
    Public Function GetParentRight(ByVal intParentIndex As Integer) As Integer

        On Error GoTo procError

        If (intParentIndex > 0) And (intParentIndex <= mintParentageDepth) Then
            GetParentRight = maryParentPosRect(intParentIndex).Right
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Sets Dirty before raising ItemChanged, the reverse of the Left and Top setters.
    ''' </summary>
    Public Sub SetParentRight(ByVal intParentIndex As Integer, ByVal nVal As Integer)

        On Error GoTo procError

        If intParentIndex > mintParentageDepth Then
            SetParentageArySize(intParentIndex)
        End If
        maryParentPosRect(intParentIndex).Right = nVal
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True
        RaiseEvent ItemChanged()

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Bottom edge of the level's relative rectangle, or 0 outside 1 to ParentageDepth.
    ''' </summary>
    Public Function GetParentBottom(ByVal intParentIndex As Integer) As Integer

        On Error GoTo procError

        If (intParentIndex > 0) And (intParentIndex <= mintParentageDepth) Then
            GetParentBottom = maryParentPosRect(intParentIndex).Bottom
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' The four edge setters together fill one level's rectangle, and StringOfProperties prints it
    ''' as (Left,Top)(Right,Bottom).
    ''' </summary>
    Public Sub SetParentBottom(ByVal intParentIndex As Integer, ByVal nVal As Integer)

        On Error GoTo procError

        If intParentIndex > mintParentageDepth Then
            SetParentageArySize(intParentIndex)
        End If
        maryParentPosRect(intParentIndex).Bottom = nVal
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True
        RaiseEvent ItemChanged()

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Bounded by mintMenuParentageDepth rather than the window depth, so the two chains can have
    ''' different lengths.
    ''' </summary>
    Public Function GetParentMenuCaption(ByVal intParentMenuIndex As Integer) As String

        On Error GoTo procError

        GetParentMenuCaption = ""

        If (intParentMenuIndex > 0) And (intParentMenuIndex <= mintMenuParentageDepth) Then
            GetParentMenuCaption = maryParentMenuCaption(intParentMenuIndex)
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Grows the menu arrays through SetMenuParentageArySize, never through the window resize, so
    ''' window levels are unaffected.
    ''' </summary>
    Public Sub SetParentMenuCaption(ByVal intParentMenuIndex As Integer, ByVal strCaption As String)

        On Error GoTo procError

        If intParentMenuIndex > mintMenuParentageDepth Then
            SetMenuParentageArySize(intParentMenuIndex)
        End If
        maryParentMenuCaption(intParentMenuIndex) = strCaption
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True
        RaiseEvent ItemChanged()

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the implicit 0 when the menu index is outside 1 to MenuParentageDepth.
    ''' </summary>
    Public Function GetParentMenuMatchPosition(ByVal intParentMenuIndex As Integer) As Integer

        On Error GoTo procError

        If (intParentMenuIndex > 0) And (intParentMenuIndex <= mintMenuParentageDepth) Then
            GetParentMenuMatchPosition = maryParentMenuMatchPosition(intParentMenuIndex)
        End If

        Exit Function
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Same grow, store, Dirty, ItemChanged order as SetParentMenuCaption.
    ''' </summary>
    Public Sub SetParentMenuMatchPosition(ByVal intParentMenuIndex As Integer, ByVal intMatchPosition As Integer)

        On Error GoTo procError

        If intParentMenuIndex > mintMenuParentageDepth Then
            SetMenuParentageArySize(intParentMenuIndex)
        End If
        maryParentMenuMatchPosition(intParentMenuIndex) = intMatchPosition
        If mobjDirty IsNot Nothing Then mobjDirty.Dirty = True
        RaiseEvent ItemChanged()

        Exit Sub
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns "" for any control type other than Excel cell, column or row. Otherwise the prefix
    ''' names the control type, and the layout is chosen by the EXCELADDRESS_TYPE extended property.
    ''' </summary>
    Private Function GetExcelAddressText(ByVal venmControlType As genmControlType) As String
        On Error GoTo procError

        GetExcelAddressText = ""
        Dim strPrefix As String

        Select Case venmControlType
            Case genmControlType.gencCtrlExcelCell
                strPrefix = "Cell"
            Case genmControlType.gencCtrlExcelColumn
                strPrefix = "Column"
            Case genmControlType.gencCtrlExcelRow
                strPrefix = "Row"
            Case Else
                Exit Function
        End Select

        With mobjExtendedProperties
            Select Case CType(.Value("EXCELADDRESS_TYPE"), genmExcelAddressType)
                Case genmExcelAddressType.gencExcelType_Address
                    ' A stored whole address is used as is, so a column control with "B:B" gives
                    ' "Column:  B:B". Without it the split column and row are shown, always
                    ' labelled "Cell Address" whatever the prefix.
                    If .PropertyExists("EXCELADDRESS_ADDRESS_WHOLEADDRESS") Then
                        GetExcelAddressText = strPrefix & ":  " & .Value("EXCELADDRESS_ADDRESS_WHOLEADDRESS")
                    Else
                        GetExcelAddressText =
                            "Cell Address (Split):  (Column: " & .Value("EXCELADDRESS_SPLITADDRESS_COLUMN") & ", Row: " &
                            .Value("EXCELADDRESS_SPLITADDRESS_ROW") & ")"
                    End If
                ' A range joins its first and last whole addresses with a colon, so a cell control
                ' with A1 and C3 gives "Cell Range:  A1:C3". Otherwise the split form lists both
                ' corners as column and row pairs.
                Case genmExcelAddressType.gencExcelType_Range
                    If .PropertyExists("EXCELADDRESS_RANGE_FIRST_WHOLEADDRESS") Then
                        GetExcelAddressText = strPrefix & " Range:  " & .Value("EXCELADDRESS_RANGE_FIRST_WHOLEADDRESS") & ":" &
                                    .Value("EXCELADDRESS_RANGE_LAST_WHOLEADDRESS")
                    Else
                        GetExcelAddressText =
                            "Cell Range (Split):  (Column: " & .Value("EXCELADDRESS_SPLITRANGE_FIRSTCOLUMN") &
                            ", Row: " & .Value("EXCELADDRESS_SPLITRANGE_FIRSTROW") & "):(Column: " &
                            .Value("EXCELADDRESS_SPLITRANGE_LASTCOLUMN") & ", Row: " &
                            .Value("EXCELADDRESS_SPLITRANGE_LASTROW") & ")"
                    End If
                ' Selection needs no stored address and yields fixed text. An address type that
                ' matches no case leaves the result as "".
                Case genmExcelAddressType.gencExcelType_Selection
                    GetExcelAddressText = "Current Selection"
                Case genmExcelAddressType.gencExcelType_NamedRange
                    GetExcelAddressText = "Named Range:  " & .Value("EXCELADDRESS_NAMEDRANGE_NAME")
            End Select
        End With

        Exit Function
' Because of Resume Next, a failure while reading a property leaves the result as "" or as
' whatever an earlier statement assigned.
procError:
        If mobjDiagnostics IsNot Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error = '" & Err.ToString & "'", 0, 0, False, genmTraceLineColor.gencTraceColorBlack, True, False)
        End If
        Resume Next

    End Function

    ''' <summary>
    ''' Registers three general integer extended properties, one for each modified-version
    ''' component, all created with the same trailing arguments 0, 0, False.
    ''' </summary>
    Private Sub InitializeExtProperties()
        On Error GoTo procError

        Dim lngErrNo As Integer
        Dim strDesc As String

        With mobjExtendedProperties
            Call .CreateProperty("ACTION_MODIFIED_VER", genmPropertyDataType.gencPropIntegerNumber, genmPropertyType.gencPropGeneral, 0, 0, False)
            Call .CreateProperty("ACTION_MODIFIED_VER_MINOR", genmPropertyDataType.gencPropIntegerNumber, genmPropertyType.gencPropGeneral, 0, 0, False)
            Call .CreateProperty("ACTION_MODIFIED_VER_REV", genmPropertyDataType.gencPropIntegerNumber, genmPropertyType.gencPropGeneral, 0, 0, False)
        End With
        On Error Resume Next
        Exit Sub
procError:
        ' The error number and description are copied first because the diagnostics call could
        ' reset Err. This handler logs through AddTraceErr in red, unlike the other handlers in
        ' this class.
        lngErrNo = Err.Number
        strDesc = Err.Description
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), lngErrNo, strDesc, 0, genmTraceLineColor.gencTraceColorRed)
        End If
        Resume Next

    End Sub

End Class
