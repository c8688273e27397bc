' Holds one event definition: its ID, type and category, plus the three text templates that
' LogHistory fills with its %1 to %3 parameters. Each property simply reads or writes its private
' field. The fields start as empty strings or None members, so a new definition yields empty text
' rather than Nothing.
Option Explicit On
Option Strict On
Imports GalvoTra

<ComClass()> _
Public Class CHistoryLogger_EventDef

    ''' <summary>
    ''' Detail templates use the same %1 to %3 placeholders, filled from LogHistory's Detail1 and
    ''' Detail2 parameter groups.
    ''' </summary>
    Public Property Detail1Description As String
        Get
            Detail1Description = mstrDetail1Description
        End Get
        Set(Value As String)
            mstrDetail1Description = Value
        End Set
    End Property

    Public Property Detail2Description As String
        Get
            Detail2Description = mstrDetail2Description
        End Get
        Set(Value As String)
            mstrDetail2Description = Value
        End Set
    End Property

    Public Property EventCategory As genmHistoryEventCategory
        Get
            EventCategory = mvenmEventCategory
        End Get
        Set(Value As genmHistoryEventCategory)
            mvenmEventCategory = Value
        End Set
    End Property

    ''' <summary>
    ''' Template for the History row's EventDescription, filled from LogHistory's description
    ''' parameters.
    ''' </summary>
    Public Property EventDescription As String
        Get
            EventDescription = mstrEventDescription
        End Get
        Set(Value As String)
            mstrEventDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Written to the History row's EventID field.
    ''' </summary>
    Public Property EventID As genmHistoryEventID
        Get
            EventID = mvenmEventID
        End Get
        Set(Value As genmHistoryEventID)
            mvenmEventID = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied into each History row and returned by GetEventTypeFromEventID.
    ''' </summary>
    Public Property EventType As genmHistoryEventType
        Get
            EventType = mvenmEventType
        End Get
        Set(Value As genmHistoryEventType)
            mvenmEventType = Value
        End Set
    End Property

    Private mstrDetail1Description As String = ""
    Private mstrDetail2Description As String = ""
    Private mvenmEventCategory As genmHistoryEventCategory = genmHistoryEventCategory.gintHEC_None
    Private mstrEventDescription As String = ""
    Private mvenmEventID As genmHistoryEventID = genmHistoryEventID.gintHID_None
    Private mvenmEventType As genmHistoryEventType = genmHistoryEventType.gintHET_None

    Private mstrParam1 As String = ""
    Private mstrParam2 As String = ""
    Private mstrParam3 As String = ""
    Private mstrParam4 As String = ""
    Private mstrParam5 As String = ""
    ''' <summary>
    ''' Nothing to set up beyond the field initialisers; any error is reported through
    ''' PrintDebugMessage.
    ''' </summary>
    Public Sub New()
        On Error GoTo ErrorHandler

        Exit Sub
ErrorHandler:
        Call PrintDebugMessage(System.Reflection.MethodBase.GetCurrentMethod, Err.Number, Err.Description)
        Resume Next

    End Sub
End Class
