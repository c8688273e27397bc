' Declares the public events of CScriptProject, grouped by area, which other code subscribes to
' with AddHandler or Handles; each event's delegate type fixes the signature its handlers must
' match.
Imports GalvoTra
Imports FTScriptProject.ftcTaskEnum
Imports FTScriptProject.ftcProjectEnum
Imports FTEncryption.cncEncrypt
Imports CyleNo
Imports MiraRex
Imports FTScriptProject.UserActionEnum
Imports EvlaRo
Imports GalvoTra.CommandTypeEnum
Imports FTScriptProject.modScriptProject
Partial Public Class CScriptProject


    ''' <summary>
    ''' These events hold no logic of their own; the class raises them with RaiseEvent, and raising
    ''' one that has no subscribers does nothing.
    ''' </summary>
    Public Event HighlightDeploymentButton As HighlightDeploymentButtonEventHandler
    Public Event ColorChanged As ColorChangedEventHandler
    Public Event ClearAllColorsEvent As ClearAllColorsEventEventHandler
    Public Event ClearAllBreakpointsEvent As ClearAllBreakpointsEventEventHandler
    Public Event LockChanged As LockChangedEventHandler
    Public Event LockAllActionsEvent As LockAllActionsEventEventHandler
    Public Event SkipChanged As SkipChangedEventHandler
    Public Event EnableAllActionsEvent As EnableAllActionsEventEventHandler

#Region "Handlers for Global EDIT Actions"
    ''' <summary>
    ''' Clipboard availability comes as two separate events rather than one event with a flag, so a
    ''' subscriber must attach to both to track it.
    ''' </summary>
    Public Event ClipboardAvailable As ClipboardAvailableEventHandler
    Public Event ClipboardUnavailable As ClipboardUnavailableEventHandler
#End Region

#Region "Handlers for Dirty events"
    Public Event DirtyChanged As DirtyChangedEventHandler
#End Region

#Region "Project open/close events"
    ''' <summary>
    ''' Opening and closing each have their own before and after events, so a subscriber can attach
    ''' to one stage alone.
    ''' </summary>
    Public Event BeforeCloseProject As BeforeCloseProjectEventHandler
    Public Event AfterCloseProject As AfterCloseProjectEventHandler
    Public Event BeforeOpenScriptProject As BeforeOpenScriptProjectEventHandler
    Public Event AfterOpenScriptProject As AfterOpenScriptProjectEventHandler
    Public Event ReadProjectWillChange As ReadProjectWillChangeEventHandler
    Public Event ReadProjectFailed As ReadProjectFailedEventHandler
#End Region

#Region "Handlers for Busy signal changed"
    Public Event ReadyChange As ReadyChangeEventHandler


#End Region

#Region "Handlers for Do ... While events"
    Public Event CurrentOrStartupTaskChanged As CurrentOrStartupTaskChangedEventHandler
    Public Event CurrentTaskChanged As CurrentTaskChangedEventHandler
    Public Event BeforeAddTask As BeforeAddTaskEventHandler
#End Region


End Class
