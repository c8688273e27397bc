Option Strict Off
Option Explicit On
''' <summary>
''' ComClass exposes the public properties and the FTError event to COM clients, so renaming or
''' retyping them changes the COM interface.
''' </summary>
<ComClass()> Public Class CTaskGroup
    
	
	'===============================================================================
	' Description : This class defines a TaskGroup object.
	'===============================================================================
	
	'** Pointer to the overall group's dirty object
	Private mobjDirty As JalriRel.CDirty
	
	'** Tasks collection.
	Private WithEvents mobjTasks As CTasks
	
	'** Classes used by this class
	Private mobjDiagnostics As EvlaRo.CDiag
	
	'** Errors.
	Public Event FTError(ByVal strMsg As String, ByVal strMsgTitle As String, ByVal intErrNum As Integer, ByVal intFlags As Integer)
	
	'** Property variables.
	'Refers to a record inside table TaskGroups.
	Private mstrTaskGroupName As String
	Private mblnSystemGroup As Boolean
	Private mintTaskGroupID As Integer
	Private mintIconId As Integer
	Private mintVersion As Integer
	
	Public Property Diagnostics() As EvlaRo.CDiag
		Get
			
			Diagnostics = mobjDiagnostics
			
		End Get
		Set(ByVal Value As EvlaRo.CDiag)
			
			mobjDiagnostics = Value
			' This relies on mobjTasks having been created in New. The tasks get the same
			' diagnostics object, so replacing it has to go through this setter to reach them.
			mobjTasks.Diagnostics = mobjDiagnostics
			
		End Set
	End Property
	
	
	Public Property Dirty() As JalriRel.CDirty
		Get
			
			Dirty = mobjDirty
			
		End Get
		Set(ByVal Value As JalriRel.CDirty)
			
			mobjDirty = Value
			' The tasks hold the same dirty object as the group. Assigning the field directly
			' would leave the tasks pointing at the old one.
			mobjTasks.Dirty = Value
			
		End Set
	End Property
	

	'   IconID - The default icon id
	
	Public Property IconID() As Integer
		Get
			
			IconID = mintIconId
			
		End Get
		Set(ByVal Value As Integer)
			
			mintIconId = Value
			
		End Set
	End Property
	
	
	' SystemGroup - True if this is a system group false if it is user
	'               defined.
	
	Public Property SystemGroup() As Boolean
		Get
			
			SystemGroup = mblnSystemGroup
			
		End Get
		Set(ByVal Value As Boolean)
			
			mblnSystemGroup = Value
			
		End Set
	End Property
	
	
	' TaskGroupID - The task group id.
	
	Public Property TaskGroupId() As Integer
		Get
			
			TaskGroupId = mintTaskGroupID
			
		End Get
		Set(ByVal Value As Integer)
			
			mintTaskGroupID = Value
			
		End Set
	End Property
	
	
	'   TaskGroupName - The name of the task group.
	
	Public Property TaskGroupName() As String
		Get
			
			TaskGroupName = mstrTaskGroupName
			
		End Get
		Set(ByVal Value As String)
			
			mstrTaskGroupName = Value
			
		End Set
	End Property
	
	
	'   Tasks - The tasks in the group.
	
	Public ReadOnly Property Tasks() As CTasks
		Get
			
			' Callers can change the collection's contents but cannot replace it, so the
			' diagnostics and dirty hand-off stays with this one instance.
			Tasks = mobjTasks
			
		End Get
	End Property
	
	
	'   Version - Obsolete
	
	Public Property Version() As Integer
		Get
			
			Version = mintVersion
			
		End Get
		Set(ByVal Value As Integer)
			
			mintVersion = Value
			
		End Set
	End Property
	
	'********************************************************************************
	'*     Class Initialize
	'********************************************************************************
	Public Sub New()
		
		' Catch Errors
		Try
			
			'** Create the subsidiary objects.
			mobjTasks = New CTasks
			
			'** Set some defaults.
			mintIconId = 1
			' A new group starts with icon 1 and version 1.
			mintVersion = 1
			
			' Error Handler
		Catch exc As Exception
			
		End Try
	End Sub
End Class
