Option Strict Off
Option Explicit On

Imports GalvoTra
Imports FTScriptProject
Imports mshtml

Partial Public Class CTarget_Browser
	Implements IDisposable
	
	Public Function IsPartOfITIDynamicComboBox(ByVal objHTMLElem As mshtml.IHTMLElement, _
												Optional ByRef venmITIDynamicComboBoxElemType As GalvoTra.genmITIDynamicComboBoxElemType = 0, _
												Optional ByRef objNonEditableTextboxElem As mshtml.IHTMLElement = Nothing, _
												Optional ByRef objEllipsisButtonElem As mshtml.IHTMLElement = Nothing, _
												Optional ByRef objSelectElem As mshtml.IHTMLElement = Nothing) As Boolean
		
		''Determines whether the specified HTML Element is a part of an ITI Dynamic ComboBox HTML control.
		''The control is made of a _TABLE with two _TR rows, each with a single _TD:
		''the first holds a non-editable _TEXTAREA, the second the ellipsis button and the _SELECT nodes.
		
		''An HTML Table object.
		Dim objHTMLTable_Parent_Filter As FTScriptProject.CHTMLTable
		Dim objHTMLTable_SelectParent As FTScriptProject.CHTMLTable
		
		''An HTML Table Row section element.
		Dim objHTMLTRElem As mshtml.IHTMLTableRow
		
		''An HTML Table Cell element.
		Dim objHTMLTDElem As mshtml.IHTMLTableCell
		
		Dim objHTMLDOMNode1 As mshtml.IHTMLDOMNode, objHTMLDOMNode2 As mshtml.IHTMLDOMNode
		
		On Error GoTo Err_Renamed
		
		' The element type stays UNDEFINED even on a True result when the given element is a part
		' that is matched but not reported, such as the ellipsis IMG or the visible SELECT.
		IsPartOfITIDynamicComboBox = False
		venmITIDynamicComboBoxElemType = genmITIDynamicComboBoxElemType.CMBXELEMTYPE_UNDEFINED
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.TraceLineColor_Default)
		End If
		
		If objHTMLElem Is Nothing Then '
			
		Else ' If objHTMLElem Is Nothing Then
			
			''Note: IHTMLDOMNode does not have a tagName property. This is an IHTMLElement-only property.
			If objHTMLElem.tagName = "SELECT" Then 
				' A SELECT is looked up two table levels up, and every other part one level up.
				' The table found must have exactly two rows of one cell each, or the check fails.
				objHTMLTable_Parent_Filter = GetTableAtParentLevel(objHTMLElem, 2)
			Else ' IF WE AT OBJECT SELECT TAG
				objHTMLTable_Parent_Filter = GetTableAtParentLevel(objHTMLElem, 1)
			End If ' IF WE AT OBJECT SELECT TAG
			
			''Make sure that the specified element is a member of a _TABLE HTML element section.
			If Not objHTMLTable_Parent_Filter Is Nothing Then
				''Note: We cannot judge an object solely by its parent element id name, since it may not be unique.
				''However, by combining Element Type, element id name and parent id name, we can pretty much make the call on what type of object we have.
				If objHTMLTable_Parent_Filter.GetTotalRows <> 2 Then GoTo Exit_Renamed
				
				''Get the first _TR of this ITI Dynamic Comboxbox Table section.
				objHTMLTRElem = objHTMLTable_Parent_Filter.Table.rows.item(0)
				If Not objHTMLTRElem Is Nothing Then
					
					If objHTMLTRElem.cells.length <> 1 Then
						
						GoTo Exit_Renamed
						
					End If ' If Not objHTMLTRElem.cells <> 1
					
					''Get the first (and Only) _TD of this ITI Dynamic Comboxbox Table section.
					objHTMLTDElem = objHTMLTRElem.cells.item(0)
					If Not objHTMLTDElem Is Nothing Then
						
						''This an _TD.
						objHTMLDOMNode2 = objHTMLTDElem
						
						''A _TD node should always have a _TEXTAREA child node.
						objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_FirstChild(objHTMLDOMNode2, False)
						If objHTMLDOMNode1 Is Nothing Then
							
							''Expecting non-editable "_TEXTAREA" node.
							GoTo Exit_Renamed
							
						End If ' If objHTMLDOMNode1 Is Nothing Then
						
						If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ITIDynamicCombobox_TextAreaNonEditable Then
							
							''Expecting non-editable "_TEXTAREA" node.
							GoTo Exit_Renamed
							
						End If
						
						''Found the hidden _TEXTAREA HTML element. Determine whether this should be returned..
						If objHTMLDOMNode1 Is objHTMLElem Then
							venmITIDynamicComboBoxElemType = genmITIDynamicComboBoxElemType.CMBXELEMTYPE_NonEditableTextBox
						End If ' If objHTMLDOMNode1 Is objHTMLElem Then
						
						''Return the hidden _TEXTAREA node as an IHTMLElement (if requested).
						objNonEditableTextboxElem = CType(objHTMLDOMNode1, mshtml.IHTMLElement)
						
						''The _TEXTAREA node should have no sibling.
						objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1)
						' Any node after the text area in the first cell fails the match, because
						' the text area must be the cell's only child.
						If Not objHTMLDOMNode1 Is Nothing Then
							
							''Expected NULL.
							GoTo Exit_Renamed
							
						End If ' If objHTMLDOMNode1 Is Nothing Then
						
						
						''Get the second (and Last) _TR of this ITI Dynamic Comboxbox Table section.
						objHTMLTRElem = objHTMLTable_Parent_Filter.Table.rows.item(1)
						If Not objHTMLTRElem Is Nothing Then
							
							If objHTMLTRElem.cells.length <> 1 Then
								
								GoTo Exit_Renamed
								
							End If ' If Not objHTMLTRElem.cells <> 1
							
							''Get the first (and Only) _TD of this ITI Dynamic Comboxbox Table section.
							objHTMLTDElem = objHTMLTRElem.cells.item(0)
							If Not objHTMLTDElem Is Nothing Then
								''This an _TD.
								
								objHTMLDOMNode2 = objHTMLTDElem
								
								''Make sure that the _TD node has a child node.
								objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_FirstChild(objHTMLDOMNode2, False)
								' The second cell must hold, in this order and with nothing
								' between them, the ellipsis IMG, one whitespace text node, the
								' ellipsis anchor button and the visible SELECT. Any missing or
								' extra node in that run ends the match.
								If Not objHTMLDOMNode1 Is Nothing Then
									
									''A _TD node should always have an _IMG child node.
									If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ITIDynamicCombobox_ButtonEllipsis Then
										
										''Expected an "ellipsis Button _IMG" node.
										GoTo Exit_Renamed
										
									End If
									
									''Get the interposed whitespace text node.
									objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1)
									If objHTMLDOMNode1 Is Nothing Then
										
										''Expected an "Whitespace Text" node.
										GoTo Exit_Renamed
										
									End If
									
									If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_TEXTNODE Then
										
										''Expected an "Whitespace Text" node.
										GoTo Exit_Renamed
										
									End If
									
									''Get the ellipsis button node.
									objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1)
									If Not objHTMLDOMNode1 Is Nothing Then
										
										''Expected an "Ellipsis Button" node.
										If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ANCHOR_BUTTON_EllipsisDlg Then
											
											''Expected an "Ellipsis Button" node.
											GoTo Exit_Renamed
											
										End If
										
										If objHTMLDOMNode1 Is objHTMLElem Then
											venmITIDynamicComboBoxElemType = genmITIDynamicComboBoxElemType.CMBXELEMTYPE_ButtonEllipsis
										End If
										''Return the ellipsis button node as an IHTMLElement (if requested).
										objEllipsisButtonElem = CType(objHTMLDOMNode1, mshtml.IHTMLElement)
										
										objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1)
										If objHTMLDOMNode1 Is Nothing Then
											
											''Expected a "_SELECT" node.
											GoTo Exit_Renamed
											
										End If
										
										If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFld Then
											
											''Expected a "_SELECT" node.
											GoTo Exit_Renamed
											
										End If ' If GetHTMLElemType(objHTMLDOMNode1) <> ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFld Then
										
										' The visible SELECT's own table, one level up, must have
										' exactly one row with one cell. That cell's first child
										' must be the hidden SELECT, with no next sibling.
										objHTMLTable_SelectParent = GetTableAtParentLevel(CType(objHTMLDOMNode1, mshtml.IHTMLElement), 1)
										If Not objHTMLTable_SelectParent Is Nothing Then
											''Note: We cannot judge an object solely by its parent element id name, since it may not be unique.
											''However, by combining Element Type, element id name and parent id name, we can pretty much make the call on what type of object we have.
											If objHTMLTable_SelectParent.GetTotalRows <> 1 Then GoTo Exit_Renamed
											
											''Get the very first _TR of this ITI Dynamic Comboxbox Table section.
											objHTMLTRElem = objHTMLTable_SelectParent.Table.rows.item(0)
											If Not objHTMLTRElem Is Nothing Then
												
												If objHTMLTRElem.cells.length <> 1 Then
													
													GoTo Exit_Renamed
													
												End If ' If Not objHTMLTRElem.cells <> 1
												
												''Get the first (and Only) _TD of this ITI Dynamic Comboxbox Table section.
												objHTMLTDElem = objHTMLTRElem.cells.item(0)
												If Not objHTMLTDElem Is Nothing Then
													''This an _TD.
													
													objHTMLDOMNode2 = objHTMLTDElem
													
													''Make sure that the _TD node has a child node.
													objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_FirstChild(objHTMLDOMNode2, True)
													If Not objHTMLDOMNode1 Is Nothing Then
														
														''A _TD node should always have a Hidden _SELECT child node.
														If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFldHidden Then
															
															''Expected a hidden "_SELECT" node.
															GoTo Exit_Renamed
															
														End If ' If GetHTMLElemType(objHTMLDOMNode1) <> ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFldHidden Then
														
														''Should be NO more _TD node children for this _SELECT node.
														If Not mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1) Is Nothing Then
															
															''Expected NULL.
															GoTo Exit_Renamed
															
														End If
														
														''Return the hidden _SELECT node (if requested).
														If objHTMLDOMNode1 Is objHTMLElem Then
															venmITIDynamicComboBoxElemType = genmITIDynamicComboBoxElemType.CMBXELEMTYPE_ComboBoxSelectFldHidden
														End If
														''Return the hidden _SELECT node as an IHTMLElement (if requested).
														objSelectElem = CType(objHTMLDOMNode1, mshtml.IHTMLElement)
														
														''Found an ITI Dynamic Combobox!
														
														''Set result flag (success).
														IsPartOfITIDynamicComboBox = True
														
													End If ' If Not objHTMLDOMNode1 Is Nothing Then
												End If ' If Not objHTMLTDElem Is Nothing Then
											End If ' If Not objHTMLTRElem Is Nothing Then
										End If ' If Not objHTMLTable_SelectParent Is Nothing Then
									End If ' If Not objHTMLDOMNode1 Is Nothing Then
								End If ' If Not objHTMLDOMNode1 Is Nothing Then
							End If ' If Not objHTMLTDElem Is Nothing Then
						End If ' If Not objHTMLTRElem Is Nothing Then
					End If ' If Not objHTMLTDElem Is Nothing Then
				End If ' If Not objHTMLTRElem Is Nothing Then
			End If ' If Not objHTMLTable_Parent_Filter Is Nothing Then
		End If ' If objHTMLElem Is Nothing Then
		
Exit_Renamed: 
		On Error Resume Next
		
		' Parts handed back during the walk, such as the text area set before the second row is
		' checked, are cleared here when any later check fails. A caller therefore never gets a
		' partial set of parts with a False result.
		If IsPartOfITIDynamicComboBox = False Then
			venmITIDynamicComboBoxElemType = genmITIDynamicComboBoxElemType.CMBXELEMTYPE_UNDEFINED
			
			objNonEditableTextboxElem = Nothing
			objEllipsisButtonElem = Nothing
			objSelectElem = Nothing
		End If ' If IsPartOfITIDynamicComboBox = False Then
		
		objHTMLTable_SelectParent = Nothing
		objHTMLTable_Parent_Filter = Nothing
		objHTMLTRElem = Nothing
		objHTMLTDElem = Nothing
		objHTMLDOMNode1 = Nothing
		objHTMLDOMNode2 = Nothing
		
		If mobjDiagnostics Is Nothing Then Exit Function
		
		If mobjDiagnostics.IsTraceOn = True Then
			mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return => " & CStr(IsPartOfITIDynamicComboBox), 3, 0, False, genmTraceLineColor.TraceLineColor_Default, True, False)
			
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.TraceLineColor_Default)
		End If ' If mobjDiagnostics.IsTraceOn = True Then
		Exit Function
		
Err_Renamed: 
		Dim intErr As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrDescription, 0, genmTraceLineColor.TraceLineColor_Error)
		End If
		
		' The handler only traces the error and resumes at the statement after the one that
		' failed, so an error does not end the check by itself. The result is True only if the
		' walk still reaches the final assignment.
		Resume Next
	End Function

	''' <summary>
	''' This uses the same two-row layout as the combo box, but the second cell starts with a text
	''' area. That text area is followed directly by the ellipsis anchor button and the visible
	''' SELECT, with no IMG or whitespace node between them.
	''' </summary>
	Public Function IsPartOfITIDynamicTextbox(ByVal objHTMLElem As mshtml.IHTMLElement, _
											Optional ByRef venmITIDynamicTextboxElemType As GalvoTra.genmITIDynamicTextboxElemType = 0, _
											Optional ByRef objNonEditableTextboxElem As mshtml.IHTMLElement = Nothing, _
											Optional ByRef objEditableTextboxElem As mshtml.IHTMLElement = Nothing, _
											Optional ByRef objEllipsisButtonElem As mshtml.IHTMLElement = Nothing, _
											Optional ByRef objSelectComboBoxElem As mshtml.IHTMLElement = Nothing) As Boolean
		
		''Determines whether the specified HTML Element is a part of an ITI Dynamic Textbox HTML control.
		''The control is made of a _TABLE with two _TR rows, each with a single _TD:
		''the first holds a non-editable _TEXTAREA, the second the text box, the ellipsis button and the _SELECT nodes.
		
		''An HTML Table object.
		Dim objHTMLTable_Parent_Filter As FTScriptProject.CHTMLTable = Nothing
		Dim objHTMLTable_SelectParent As FTScriptProject.CHTMLTable = Nothing
		
		''An HTML Table Row section element.
		Dim objHTMLTRElem As mshtml.IHTMLTableRow = Nothing
		
		''An HTML Table Cell element.
		Dim objHTMLTDElem As mshtml.IHTMLTableCell = Nothing
		
		Dim objHTMLDOMNode1 As mshtml.IHTMLDOMNode = Nothing, objHTMLDOMNode2 As mshtml.IHTMLDOMNode = Nothing
		
		On Error GoTo Err_Renamed
		
		IsPartOfITIDynamicTextbox = False
		venmITIDynamicTextboxElemType = genmITIDynamicTextboxElemType.TXTBOXELEMTYPE_UNDEFINED
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.TraceLineColor_Default)
		End If
		
		If objHTMLElem Is Nothing Then '
			
		Else ' If objHTMLElem Is Nothing Then
			
			''Note: IHTMLDOMNode does not have a tagName property. This is an IHTMLElement-only property.
			If objHTMLElem.tagName = "SELECT" Then 
				' A SELECT is looked up two table levels up, and every other part one level up.
				objHTMLTable_Parent_Filter = GetTableAtParentLevel(objHTMLElem, 2)
			Else ' IF WE AT OBJECT SELECT TAG
				objHTMLTable_Parent_Filter = GetTableAtParentLevel(objHTMLElem, 1)
			End If ' IF WE AT OBJECT SELECT TAG
			
			''Make sure that the specified element is a member of a _TABLE HTML element section.
			If Not objHTMLTable_Parent_Filter Is Nothing Then
				''Note: We cannot judge an object solely by its parent element id name, since it may not be unique.
				''However, by combining Element Type, element id name and parent id name, we can pretty much make the call on what type of object we have.
				If objHTMLTable_Parent_Filter.GetTotalRows <> 2 Then
					GoTo Exit_Renamed
				End If
				
				''Get the first _TR of this ITI Dynamic Comboxbox Table section.
				objHTMLTRElem = objHTMLTable_Parent_Filter.Table.rows.item(0)
				If Not objHTMLTRElem Is Nothing Then
					
					If objHTMLTRElem.cells.length <> 1 Then
						
						GoTo Exit_Renamed
						
					End If ' If Not objHTMLTRElem.cells <> 1
					
					''Get the first (and Only) _TD of this ITI Dynamic Comboxbox Table section.
					objHTMLTDElem = objHTMLTRElem.cells.item(0)
					If Not objHTMLTDElem Is Nothing Then
						
						''This an _TD.
						objHTMLDOMNode2 = objHTMLTDElem
						
						''A _TD node should always have a _TEXTAREA child node.
						objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_FirstChild(objHTMLDOMNode2, False)
						If objHTMLDOMNode1 Is Nothing Then
							
							GoTo Exit_Renamed
							
						End If
						
						If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ITIDynamicCombobox_TextAreaNonEditable Then
							
							''Expecting non-editable "_TEXTAREA" node.
							GoTo Exit_Renamed
							
						End If
						
						''Found the hidden _TEXTAREA HTML element. Determine whether this should be returned..
						If objHTMLDOMNode1 Is objHTMLElem Then
							venmITIDynamicTextboxElemType = genmITIDynamicTextboxElemType.TXTBOXELEMTYPE_NonEditableTextBox
						End If ' If objHTMLDOMNode1 Is objHTMLElem Then
						
						''Return the hidden _TEXTAREA node as an IHTMLElement (if requested).
						objNonEditableTextboxElem = CType(objHTMLDOMNode1, mshtml.IHTMLElement)
						
						''The _TEXTAREA node should have no sibling.
						objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1)
						If Not objHTMLDOMNode1 Is Nothing Then
							''Expected NULL.
							
							GoTo Exit_Renamed
							
						End If ' If objHTMLDOMNode1 Is Nothing Then
						
						
						''Get the second (and Last) _TR of this ITI Dynamic Comboxbox Table section.
						objHTMLTRElem = objHTMLTable_Parent_Filter.Table.rows.item(1)
						If Not objHTMLTRElem Is Nothing Then
							
							If objHTMLTRElem.cells.length <> 1 Then
								
								GoTo Exit_Renamed
								
							End If ' If Not objHTMLTRElem.cells <> 1
							
							''Get the first (and Only) _TD of this ITI Dynamic Comboxbox Table section.
							objHTMLTDElem = objHTMLTRElem.cells.item(0)
							If Not objHTMLTDElem Is Nothing Then
								''This an _TD.
								
								objHTMLDOMNode2 = objHTMLTDElem
								
								''Make sure that the _TD node has a child node.
								objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_FirstChild(objHTMLDOMNode2, False)
								If Not objHTMLDOMNode1 Is Nothing Then
									
									''A _TD node should always have a _TEXTAREA child node.
									If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ITIDynamicCombobox_TextAreaNonEditable Then
										
										''Expected a "_TEXTAREA" node.
										
										GoTo Exit_Renamed
										
									End If
									
									''Found the TEXTAREA element. Determine whether this should be returned..
									If objHTMLDOMNode1 Is objHTMLElem Then
										venmITIDynamicTextboxElemType = genmITIDynamicTextboxElemType.TXTBOXELEMTYPE_EditableTextBox
									End If ' If objHTMLDOMNode1 Is objHTMLElem Then
									
									''Return the TEXTAREA node as an IHTMLElement (if requested).
									objEditableTextboxElem = CType(objHTMLDOMNode1, mshtml.IHTMLElement)
									
									''Get the ellipsis button node.
									objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1)
									If objHTMLDOMNode1 Is Nothing Then
										
										''Expected an "Ellipsis Button" node.
										GoTo Exit_Renamed
										
									End If
									
									If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ANCHOR_BUTTON_EllipsisDlg Then
										
										''Expected an "Ellipsis Button" node.
										GoTo Exit_Renamed
										
									End If ' If GetHTMLElemType(objHTMLDOMNode1) <>...
									
									If objHTMLDOMNode1 Is objHTMLElem Then
										venmITIDynamicTextboxElemType = genmITIDynamicTextboxElemType.TXTBOXELEMTYPE_ButtonEllipsis
									End If
									
									''Return the ellipsis button node as an IHTMLElement (if requested).
									objEllipsisButtonElem = CType(objHTMLDOMNode1, mshtml.IHTMLElement)
									
									''Get the _SELECT node.
									objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1)
									If objHTMLDOMNode1 Is Nothing Then
										
										''Expected a "_SELECT" node.
										
										GoTo Exit_Renamed
										
									End If
									
									If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFld Then
										
										''Expected a "_SELECT" node.
										GoTo Exit_Renamed
										
									End If ' If GetHTMLElemType(objHTMLDOMNode1) <> ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFld Then
									
									objHTMLTable_SelectParent = GetTableAtParentLevel(CType(objHTMLDOMNode1, mshtml.IHTMLElement), 1)
									If Not objHTMLTable_SelectParent Is Nothing Then
										''Note: We cannot judge an object solely by its parent element id name, since it may not be unique.
										''However, by combining Element Type, element id name and parent id name, we can pretty much make the call on what type of object we have.
										If objHTMLTable_SelectParent.GetTotalRows <> 1 Then
											
											GoTo Exit_Renamed
											
										End If
										
										''Get the first (and Only) _TR of this ITI Dynamic Comboxbox Table section.
										objHTMLTRElem = objHTMLTable_SelectParent.Table.rows.item(0)
										If Not objHTMLTRElem Is Nothing Then
											
											If objHTMLTRElem.cells.length <> 1 Then
												
												GoTo Exit_Renamed
												
											End If ' If Not objHTMLTRElem.cells <> 1
											
											''Get the first (and Only) _TD of this ITI Dynamic Comboxbox Table section.
											objHTMLTDElem = objHTMLTRElem.cells.item(0)
											If Not objHTMLTDElem Is Nothing Then
												''This an _TD.
												
												objHTMLDOMNode2 = objHTMLTDElem
												
												''Make sure that the _TD node has a child node.
												objHTMLDOMNode1 = mobjTargetBrowserHelper.GetElemNode_FirstChild(objHTMLDOMNode2, True)
												If Not objHTMLDOMNode1 Is Nothing Then
													
													''A _TD node should always have a Hidden _SELECT child node.
													If mobjTargetBrowserHelper.GetHTMLElemType(CType(objHTMLDOMNode1, mshtml.IHTMLElement), "", "") <> genmHtmlElemType.ELEMTYPE_ITIDynamicCombobox_ComboBoxSelectFldHidden Then
														
														''Expected a hidden "_SELECT" node.
														GoTo Exit_Renamed
														
													End If
													
													''Should be NO more _TD node children for this _SELECT node.
													If Not mobjTargetBrowserHelper.GetElemNode_NextSibling(objHTMLDOMNode1) Is Nothing Then
														
														''Expected NULL.
														GoTo Exit_Renamed
														
													End If
													
													If objHTMLDOMNode1 Is objHTMLElem Then
														venmITIDynamicTextboxElemType = genmITIDynamicTextboxElemType.TXTBOXELEMTYPE_ComboBoxSelectFldHidden
													End If
													objSelectComboBoxElem = CType(objHTMLDOMNode1, mshtml.IHTMLElement)
													
													''Found an ITI Dynamic Textbox!
													
													''Set result flag (success).
													IsPartOfITIDynamicTextbox = True
												End If
											End If
										End If
									End If
								End If
							End If
						End If
					End If
				End If
			End If
		End If
		
Exit_Renamed: 
		On Error Resume Next
		
		' As in the combo box check, parts already handed back are cleared on a False result, so
		' the outputs are all set or all empty.
		If IsPartOfITIDynamicTextbox = False Then
			venmITIDynamicTextboxElemType = genmITIDynamicTextboxElemType.TXTBOXELEMTYPE_UNDEFINED
			
			objNonEditableTextboxElem = Nothing
			objEditableTextboxElem = Nothing
			objEllipsisButtonElem = Nothing
			objSelectComboBoxElem = Nothing
		End If ' If IsPartOfITIDynamicTextbox = False Then
		
		objHTMLTable_SelectParent = Nothing
		objHTMLTable_Parent_Filter = Nothing
		objHTMLTRElem = Nothing
		objHTMLTDElem = Nothing
		objHTMLDOMNode1 = Nothing
		objHTMLDOMNode2 = Nothing
		
		If mobjDiagnostics Is Nothing Then Exit Function
		
		If mobjDiagnostics.IsTraceOn = True Then
			mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Return => " & CStr(IsPartOfITIDynamicTextbox), 3, 0, False, genmTraceLineColor.TraceLineColor_Default, True, False)
			
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.TraceLineColor_Default)
		End If ' If mobjDiagnostics.IsTraceOn = True Then
		Exit Function
		
Err_Renamed: 
		Dim intErr As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrDescription, 0, genmTraceLineColor.TraceLineColor_Error)
		End If
		
		Resume Next
	End Function

	''Note: Only test the IE window handle, not the actual parent user application window handle.
	Public Function IsTridentDlgFrameIEControl(ByVal hwndIEServer As IntPtr, ByRef hwndTridentDlgFrame As IntPtr) As Boolean
		''Determines whether the Internet Explorer Server Window handle is a member of a Parent Internet Explorer_TridentDlgFrame Window.
		Dim hwndTmp As IntPtr
		
		''Init result flag.
		IsTridentDlgFrameIEControl = False
		
		''Must error trap on all child window parts!
		''Note: This function used to fail in situations when the Parent window did not exist.
		On Error GoTo Err_Renamed
		
		' A zero handle returns False before any window check or tracing.
		If hwndIEServer = System.IntPtr.Zero Then Exit Function
		
		If mobjFTWin32.IsWindow(hwndIEServer) = False Then
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "IsWindow(" & Hex(hwndIEServer.ToInt32) & ") = 0 -> Return FALSE", 1, 0, False, genmTraceLineColor.TraceLineColor_Default, True, False)
				End If
			End If
			
			Exit Function
			
		End If ' If IsWindow(hwndChild) = 0 Then
		
		' Only an Internet Explorer_Server window is accepted as the start of the walk; any other
		' class returns False.
		If (mobjFTWin32.GetWndClassName(hwndIEServer) <> "Internet Explorer_Server") Then
			
			If Not mobjDiagnostics Is Nothing Then
				If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "hwndIEServer(" & Hex(hwndIEServer.ToInt32) & ") does NOT have ClassName 'Internet Explorer_Server' -> ClassName='" & mobjFTWin32.GetWndClassName(hwndIEServer) & "' -> Return FALSE", 1, 0, False, genmTraceLineColor.TraceLineColor_Default, True, False)
				End If
			End If
			
			Exit Function
			
		End If
		
		hwndTmp = mobjFTWin32.MyGetParent(hwndIEServer)
		' Every ancestor is walked up to the top-level window, and the walk stops at the first one
		' of class Internet Explorer_TridentDlgFrame. The nearest such frame is the one reported.
		Do While hwndTmp <> System.IntPtr.Zero
			
			If Not mobjDiagnostics Is Nothing Then
				
				If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
					mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Parent Window (" & Hex(hwndTmp.ToInt32) & _
						") ClassName='" & mobjFTWin32.GetWndClassName(hwndTmp) & "'", 1, 0, False, genmTraceLineColor.TraceLineColor_Default, True, False)
				End If
			End If
			
			If mobjFTWin32.GetWndClassName(hwndTmp) = "Internet Explorer_TridentDlgFrame" Then
				
				If Not mobjDiagnostics Is Nothing Then
					If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Verified that the IE Window (" & Hex(hwndTmp.ToInt32) & _
							") IS hosted in a 'Internet Explorer_TridentDlgFrame' Window -> Return TRUE", 1, 0, False, genmTraceLineColor.TraceLineColor_Default, True, False)
						
					End If
				End If
				
				''Set Parent hwnd
				hwndTridentDlgFrame = hwndTmp
				
				''Set result flag
				IsTridentDlgFrameIEControl = True
				
				GoTo Exit_Renamed
				
			End If ' Internet Explorer_TridentDlgFrame
			
			hwndTmp = mobjFTWin32.MyGetParent(hwndTmp)
			
		Loop 
		
		If Not mobjDiagnostics Is Nothing Then
			If mobjDiagnostics.IsTraceOn And mobjDiagnostics.LogHookedMsgs Then
				mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Verified that the IE Window (" & Hex(hwndTmp.ToInt32) & _
					") is NOT hosted in a 'Internet Explorer_TridentDlgFrame' Window -> Return FALSE", 1, 0, False, genmTraceLineColor.TraceLineColor_Default, True, False)
			End If
		End If
		
		''Return result flag
		
Exit_Renamed: 
		On Error Resume Next
		Exit Function
		
Err_Renamed: 
		Dim intErr As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrDescription, 0, genmTraceLineColor.TraceLineColor_Error)
		End If
		
		' Any error lands here and returns False, because the result flag is set only just before
		' the jump out of the loop.
		GoTo Exit_Renamed
		
	End Function

	''' <summary>
	''' This fills aryColumnLengths from a list of "[caption,width]" members. Element 0 is always a
	''' 0 placeholder, so widths start at index 1. For example, "[A,10][B,x][C,25]" gives {0, 10, 0,
	''' 25}, and empty input gives the single element {0}.
	''' </summary>
	Public Sub ParseTableColSpecifierStr(ByRef strColSpecifier As String, ByRef aryColumnLengths() As Integer)
		Dim intPos0 As Integer
		Dim intPos1 As Integer
		Dim intPos2 As Integer
		Dim strColSpecifierTemp As String
		Dim strColumnLength As String
		
		On Error GoTo Err_Renamed
		
		' The parser works on a copy, so the trimming below does not shorten the caller's ByRef
		' string.
		strColSpecifierTemp = strColSpecifier
		''Step 0: Set column element count
		ReDim aryColumnLengths(0)
		
		''Step 1: Get a column element for each set of "[..,..]"-delimited members of the column specification string.
		Do While Len(strColSpecifierTemp) > 0
			
			' The three delimiters are found independently in the whole remainder, so a member
			' needs its comma before the first "]". For example, "[A][B,5]" stops at once and
			' yields no widths, and any text after the last good member is ignored.
			intPos0 = InStr(1, strColSpecifierTemp, "[", CompareMethod.Text)
			intPos1 = InStr(1, strColSpecifierTemp, ",", CompareMethod.Text)
			intPos2 = InStr(1, strColSpecifierTemp, "]", CompareMethod.Text)
			
			If intPos0 >= 1 And intPos1 > intPos0 And intPos2 > intPos1 Then
				
				''Increment array count and resize array to hold element.
				ReDim Preserve aryColumnLengths(UBound(aryColumnLengths) + 1)
				
				''Populate the value of the array element.
				strColumnLength = Mid(strColSpecifierTemp, intPos1 + 1, intPos2 - intPos1 - 1)
				If IsNumeric(strColumnLength) Then
					' CInt rounds a fraction to the nearest even integer, so "2.5" gives 2. A
					' value too large for Integer raises an error; the handler traces it and
					' resumes past this line, leaving the element 0.
					aryColumnLengths(UBound(aryColumnLengths)) = CInt(strColumnLength)
				Else ' IF strColumnLength is numeric
					aryColumnLengths(UBound(aryColumnLengths)) = 0
				End If ' IF strColumnLength is numeric
				
				
				''Trim the extracted member from the delimiter-formatted list.
				strColSpecifierTemp = Mid(strColSpecifierTemp, intPos2 + 1)
			Else ' IF delimiter block detected.
				Exit Do
			End If ' IF delimiter block detected.
		Loop 
		
		On Error Resume Next
		Exit Sub
		
Err_Renamed: 
		Dim intErr As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrDescription, 0, genmTraceLineColor.TraceLineColor_Error)
		End If
		
		' On an error the handler traces it and resumes at the next statement, so parsing carries
		' on with whatever the array already holds.
		Resume Next
	End Sub


	''' <summary>
	''' This splits "[A];[B];[C]" into captions. Element 0 is left as Nothing, so the result is
	''' {Nothing, "A", "B", "C"}.
	''' </summary>
	Public Sub ParseTableHdrStr(ByRef strTableHdrString As String, ByRef aryColumnCaptions() As String)
		Dim intPos0 As Integer
		Dim intPos1 As Integer
		Dim strTableHdrStringTemp As String
		
		On Error GoTo Err_Renamed
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.TraceLineColor_Default)
		End If
		
		strTableHdrStringTemp = strTableHdrString
		''Step 0: Set column element count
		ReDim aryColumnCaptions(0)
		
		''Step 1: Get a column element for each set of ";[..];"-delimited members of the column specification string.
		Do While Len(strTableHdrStringTemp) > 0
			
			intPos0 = InStr(1, strTableHdrStringTemp, "[", CompareMethod.Text)
			If intPos0 >= 1 Then
				
				''Attempt to use complex column delimiter ";[...]"
				intPos1 = InStr(1, strTableHdrStringTemp, "];[", CompareMethod.Text)
				' A member counts here only when it is followed by "];[". Its caption is
				' everything between the first "[" and that delimiter, so a caption containing
				' "];[" is split there. Dropping two characters when trimming keeps the next "["
				' at position 1 for the following pass.
				If intPos1 >= 1 Then
					
					''Increment array count and resize array to hold one more element.
					ReDim Preserve aryColumnCaptions(UBound(aryColumnCaptions) + 1)
					
					''Populate the value of the array element.
					aryColumnCaptions(UBound(aryColumnCaptions)) = Mid(strTableHdrStringTemp, intPos0 + 1, intPos1 - intPos0 - 1)
					
					''Trim the extracted member from the delimiter-formatted list.
					strTableHdrStringTemp = Mid(strTableHdrStringTemp, intPos1 + 2)
					
				ElseIf Right(strTableHdrStringTemp, 1) = "]" Then
					
					' The last member must end the string with "]". "[A];[B] x" yields only A,
					' because the trailing text makes the remainder fail both tests.
					intPos1 = Len(strTableHdrStringTemp)
					ReDim Preserve aryColumnCaptions(UBound(aryColumnCaptions) + 1)
					aryColumnCaptions(UBound(aryColumnCaptions)) = Mid(strTableHdrStringTemp, intPos0 + 1, intPos1 - intPos0 - 1)
					' Taking from past the end leaves an empty remainder, which ends the loop.
					strTableHdrStringTemp = Mid(strTableHdrStringTemp, intPos1 + 1)
				Else ' If Right(strTableHdrStringTemp,1)... = "]" Then
					Exit Do
				End If ' IF INTPOS1 >= 1 Then
				
			Else ' IF intPos0 >= 1 Then
				Exit Do
			End If ' IF intPos0 >= 1 Then
			
		Loop 
		
		On Error Resume Next
		
		If mobjDiagnostics Is Nothing Then Exit Sub
		
		If mobjDiagnostics.IsTraceOn = True Then
			
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.TraceLineColor_Default)
		End If ' If mobjDiagnostics.IsTraceOn = True Then
		Exit Sub
		
Err_Renamed: 
		Dim intErr As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrDescription, 0, genmTraceLineColor.TraceLineColor_Error)
		End If
		
		' On an error the handler traces it and resumes at the next statement, so parsing carries
		' on with whatever the array already holds.
		Resume Next
	End Sub

	''' <summary>
	''' With no "];[" left, this parser takes the last "]" in the remainder, so trailing text after
	''' it is ignored rather than losing the member. "[A];[B] x" gives {Nothing, "A", "B"}.
	''' </summary>
	Public Sub ParseTableHdrStr_Bef_v5_4_3(ByRef strTableHdrString As String, ByRef aryColumnCaptions() As String)
		Dim intPos0 As Integer
		Dim intPos1 As Integer
		Dim strTableHdrStringTemp As String
		
		On Error GoTo Err_Renamed
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.TraceLineColor_Default)
		End If
		
		strTableHdrStringTemp = strTableHdrString
		''Step 0: Set column element count
		ReDim aryColumnCaptions(0)
		
		''Step 1: Get a column element for each set of ";[..];"-delimited members of the column specification string.
		Do While Len(strTableHdrStringTemp) > 0
			
			intPos0 = InStr(1, strTableHdrStringTemp, "[", CompareMethod.Text)
			
			intPos1 = InStr(1, strTableHdrStringTemp, "];[", CompareMethod.Text)
			If intPos1 >= 1 Then
			Else ' If intPos1 >= 1 Then
				intPos1 = InStrRev(strTableHdrStringTemp, "]", -1, CompareMethod.Text)
			End If ' If intPos1 >= 1 Then-->Else-->End If
			
			' Trimming only past the "]" leaves ";" at the front of the remainder, and the next
			' pass still finds "[" at position 2.
			If intPos0 >= 1 And intPos1 > 1 Then
				
				''Increment array count and resize array to hold one more element.
				ReDim Preserve aryColumnCaptions(UBound(aryColumnCaptions) + 1)
				
				''Populate the value of the array element.
				aryColumnCaptions(UBound(aryColumnCaptions)) = Mid(strTableHdrStringTemp, intPos0 + 1, intPos1 - intPos0 - 1)
				
				''Trim the extracted member from the delimiter-formatted list.
				strTableHdrStringTemp = Mid(strTableHdrStringTemp, intPos1 + 1)
				
			Else ' IF INTPOS0 >= 1 Then AND intPos1 > 1
				Exit Do
			End If ' IF INTPOS0 >= 1 Then AND intPos1 > 1
			
		Loop 
		
		On Error Resume Next
		
		If mobjDiagnostics Is Nothing Then Exit Sub
		
		If mobjDiagnostics.IsTraceOn = True Then
			
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.TraceLineColor_Default)
		End If ' If mobjDiagnostics.IsTraceOn = True Then
		Exit Sub
		
Err_Renamed: 
		Dim intErr As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrDescription, 0, genmTraceLineColor.TraceLineColor_Error)
		End If
		
		Resume Next
	End Sub

	Public Sub ParseTableHdrStr_New(ByRef strTableHdrString As String, ByRef aryColumnCaptions() As String)
		Dim intColCapIdx_Begin As Integer
		Dim intColCapIdx_End As Integer
		Dim strTableHdrStringTemp As String
		
		On Error GoTo Err_Renamed
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), 3, genmTraceLineColor.TraceLineColor_Default)
		End If
		
		strTableHdrStringTemp = strTableHdrString
		''Step 0: Set column element count
		ReDim aryColumnCaptions(0)
		
		''Step 1: Get a column element for each set of ";[..];"-delimited members of the column specification string.
		Do While Len(strTableHdrStringTemp) > 0
			
			' The caption is the text strictly between the two positions returned, and scanning
			' resumes just after the end position. Element 0 stays Nothing, as in
			' ParseTableHdrStr.
			If FindNextColumnCaptionInHdrStr(strTableHdrStringTemp, intColCapIdx_Begin, intColCapIdx_End) Then
				
				''Increment array count and resize array to hold one more element.
				ReDim Preserve aryColumnCaptions(UBound(aryColumnCaptions) + 1)
				
				''Populate the value of the array element.
				aryColumnCaptions(UBound(aryColumnCaptions)) = Mid(strTableHdrStringTemp, intColCapIdx_Begin + 1, intColCapIdx_End - intColCapIdx_Begin - 1)
				
				''Trim the extracted member from the delimiter-formatted list.
				strTableHdrStringTemp = Mid(strTableHdrStringTemp, intColCapIdx_End + 1)
				
			Else ' IF FindNextColumnCaptionInHdrStr Then
				Exit Do
			End If ' IF FindNextColumnCaptionInHdrStr Then
			
		Loop 
		
		On Error Resume Next
		
		If mobjDiagnostics Is Nothing Then Exit Sub
		
		If mobjDiagnostics.IsTraceOn = True Then
			
			mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.TraceLineColor_Default)
		End If ' If mobjDiagnostics.IsTraceOn = True Then
		Exit Sub
		
Err_Renamed: 
		Dim intErr As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		
		If Not mobjDiagnostics Is Nothing AndAlso mobjDiagnostics.IsTraceOn Then
			mobjDiagnostics.AddTraceErr(System.Reflection.MethodBase.GetCurrentMethod(), intErr, strErrDescription, 0, genmTraceLineColor.TraceLineColor_Error)
		End If
		
		Resume Next
	End Sub
End Class
