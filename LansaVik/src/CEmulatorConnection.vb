' ======================================================================================================
' CEmulatorConnection.cls
'
' This object is used to manage connections between the Macro Manager and an emulator instance (session).
'
' ======================================================================================================
Option Strict On
Option Explicit On

Imports EvlaRo
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports GalvoTra

''' <summary>
''' This object is used to manage connections between the Macro Manager and an emulator instance (session).
''' </summary>
<ComClass()>
Public Class CEmulatorConnection
    ''' <summary>
    ''' Contains the application ' Diagnostic Services' object that is used by the caller to trace run-time activity during
    ''' the execution of this program. When the 'TraceOn' property of the the ' Diagnostic Services' object is set to 'True'
    ''' the application will produce output of a detailed trace of what is happening internal to the application.
    ''' </summary>
    Public Property Diagnostics As CDiag
        Get
            Return mobjDiagnostics
        End Get
        Set(value As CDiag)
            mobjDiagnostics = value
        End Set
    End Property

    ''' <summary>
    ''' Contains a reference to the ' Emulator Facade' object that represents a specific active instance of an emulator session entity.
    ''' </summary>
    Public Property Emulator As CEmulator
        Get
            Return mobjEmulator
        End Get
        Set(value As CEmulator)
            mobjEmulator = value
        End Set
    End Property

    ''' <summary>
    ''' Contains a reference to the object that represents the set of Emulator definitions. There is just one collection for
    ''' all emulators, but it is Provided as a non-Shared property for easier access from the Emulator object.
    ''' </summary>
    Public Property EmulatorDefs As CEmulatorDefs
        Get
            Return mobjEmulatorDefs
        End Get
        Set(value As CEmulatorDefs)
            mobjEmulatorDefs = value
        End Set
    End Property

    ''' <summary>
    ''' A friendly name for the supported Emulator Type.
    ''' </summary>
    Public ReadOnly Property EmulatorName As String
        Get
            ' Return the Emulator name
            Return mobjEmulatorDefs.GetEmulatorNameFromEmulatorType(mvenmEmulatorType)
        End Get
    End Property

    ''' <summary>
    ''' The Emulator "Type"
    ''' </summary>
    Public Property EmulatorType As genmEmulatorType
        Set(value As genmEmulatorType)
            mvenmEmulatorType = value
        End Set
        Get
            Return mvenmEmulatorType
        End Get
    End Property

    ''' <summary>
    ''' The Emulator "Type" as a string
    ''' </summary>
    Public ReadOnly Property EmulatorTypeAsString As String
        Get
            Return mvenmEmulatorType.ToString
        End Get
    End Property

    ''' <summary>
    ''' The HLLAPI type
    ''' </summary>
    Public ReadOnly Property HllapiType As genmHllapiType
        Get
            ' The HLLAPI type comes from the definition of the current EmulatorType. Changing
            ' EmulatorType changes this value, and EmulatorDefs must already be set.
            Return mobjEmulatorDefs.GetEmulatorDefFromEmulatorType(mvenmEmulatorType).HllapiType
        End Get
    End Property

    ''' <summary>
    ''' The HLLAPI type as a String
    ''' </summary>
    Public ReadOnly Property HllapiTypeAsString As String
        Get
            Return mobjEmulatorDefs.GetEmulatorDefFromEmulatorType(mvenmEmulatorType).HllapiType.ToString
        End Get
    End Property

    ''' <summary>
    ''' The friendly name of the Host Type supported by this Emulator
    ''' </summary>
    Public ReadOnly Property HostName As String
        Get
            ' The host name is looked up in the current emulator's list of supported hosts.
            ' Changing EmulatorType can change this name even when HostType stays the same.
            Return mobjEmulatorDefs.GetEmulatorDefFromEmulatorType(mvenmEmulatorType).SupportedHosts.GetHostNameFromHostType(mvenmHostType)
        End Get
    End Property

    ''' <summary>
    ''' The Emulator's Host Type
    ''' </summary>
    Public Property HostType As genmHostType
        Set(value As genmHostType)
            mvenmHostType = value
        End Set
        Get
            Return mvenmHostType
        End Get
    End Property

    ''' <summary>
    ''' The Emulator's Host Type as a String
    ''' </summary>
    Public ReadOnly Property HostTypeAsString As String
        Get
            Return mvenmHostType.ToString
        End Get
    End Property

    ''' <summary>
    ''' If true then for this connection definition there is an active Emulator session object running somewhere.
    ''' If false then there is no session object.
    ''' </summary>
    Public ReadOnly Property IsLinked As Boolean
        Get
            ' This checks only that a CEmulator reference is held. It says nothing about the state
            ' of that session.
            If mobjEmulator IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' An indicator as to whether or not this connection was the last one used. This is useful for being able
    ''' to pre-select the last used connection in the UI.
    ''' </summary>
    Public Property LastTargeted As Boolean
        Set(value As Boolean)
            mblnLastTargeted = value
        End Set
        Get
            Return mblnLastTargeted
        End Get
    End Property

    ''' <summary>
    ''' A value from A to Z that represents that Emulator connection letter
    ''' </summary>
    Public Property Letter As String
        Set(value As String)
            ' Anything that is not a single letter A to Z after trimming and upper-casing is
            ' stored as "". For example " b " becomes "B", while "AA" and "1" become "".
            Select Case value.Trim.ToUpper
                Case "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z"
                    mstrConnectionLetter = value.Trim.ToUpper
                Case Else
                    mstrConnectionLetter = ""
            End Select
        End Set
        Get
            ' The setter and the constructor only ever store "" or one upper-case letter, so this
            ' returns one of those.
            Return mstrConnectionLetter.Trim.ToUpper
        End Get
    End Property

    ''' <summary>
    ''' An optional note from the user
    ''' </summary>
    Public Property Note As String
        Set(value As String)
            mstrNote = value
        End Set
        Get
            Return mstrNote
        End Get
    End Property

    ''' <summary>
    ''' The Emulator's short name (e.g. "AlphaDWin105")
    ''' </summary>
    Public Property ShortName As String
        Set(value As String)
            mstrShortName = value
        End Set
        Get
            Return mstrShortName
        End Get
    End Property

#Region "Private Declarations"
    ''' <summary>
    ''' A reference to the Diagnostic Services object
    ''' </summary>
    Private mobjDiagnostics As CDiag

    ''' <summary>
    ''' A reference to the Emulator object
    ''' </summary>
    Private mobjEmulator As CEmulator

    ''' <summary>
    ''' A reference to the Emulator definitions
    ''' </summary>
    Private mobjEmulatorDefs As CEmulatorDefs

    ''' <summary>
    ''' The connection letter
    ''' </summary>
    Private mstrConnectionLetter As String

    ''' <summary>
    ''' An optional short note (e.g. to explain this connection is special)
    ''' </summary>
    Private mstrNote As String

    ''' <summary>
    ''' True if the app last targted this connection otherwise it is false.
    ''' </summary>
    Private mblnLastTargeted As Boolean

    ''' <summary>
    ''' The Emulator Type
    ''' </summary>
    Private mvenmEmulatorType As genmEmulatorType

    ''' <summary>
    ''' The Host Type
    ''' </summary>
    Private mvenmHostType As genmHostType

    ''' <summary>
    ''' The Emulator's short name (e.g. "AlphaDWin105")
    ''' </summary>
    Private mstrShortName As String

#End Region

    ''' <summary>
    ''' Class initialization logic
    ''' </summary>
    Public Sub New()
        ' Any exception here is caught and discarded, so construction never fails from this block.
        Try
            ' Set all instance variables to an initial default state

            mobjEmulator = Nothing
            mstrConnectionLetter = ""
            mstrNote = ""
            mblnLastTargeted = False
            ' Assigning Nothing to an enum field stores its default, the member with value zero.
            mvenmEmulatorType = Nothing
            mvenmHostType = Nothing
            mstrShortName = ""

        Catch ex As Exception
            ' Err handler
            Dim objErr As Exception = ex
        End Try

    End Sub


    ''' <summary>
    ''' Copy properties from one CEmulatorConnection object to another
    ''' </summary>
    ''' <param name="objSourceEmulatorConnection">The connection to copy from</param>
    ''' <returns>True if successful otherwise False.</returns>
    Public Function CopyFromEmulatorConnectionObject(ByRef objSourceEmulatorConnection As CEmulatorConnection) As Boolean
        On Error GoTo ErrorHandler
        Dim blnRetVal As Boolean = False

        ' Nothing passed? then exit
        If objSourceEmulatorConnection Is Nothing Then
            ' A Nothing source leaves this object untouched and returns False.
            GoTo ExitHandler
        End If

        ' Only the user-facing settings are copied. Diagnostics, Emulator, EmulatorDefs and
        ' LastTargeted keep this object's own values, so IsLinked does not change.
        With objSourceEmulatorConnection
            Me.Letter = .Letter
            Me.Note = .Note
            Me.EmulatorType = .EmulatorType
            Me.HostType = .HostType
            Me.ShortName = .ShortName
        End With

        ' Return the retcode
        blnRetVal = True

' On success, execution falls through to here. The Return stops it before it reaches ErrorHandler,
' so the handler only runs after a real error.
ExitHandler:
        On Error Resume Next
        Return blnRetVal

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        ' Log the error and then return
        If mobjDiagnostics Is Nothing = False Then
            If mobjDiagnostics.IsTraceOn = True Then
                mobjDiagnostics.AddTraceErr(MethodBase.GetCurrentMethod, lngErrNum, strErrDesc, 0, genmTraceLineColor.Red)
            End If
        End If

        ' Resume Next continues with the statement after the one that failed. The remaining
        ' property copies still run, and execution goes on through blnRetVal = True to
        ' ExitHandler.
        Resume Next

    End Function

    ''' <summary>
    ''' Returns the Emulator's name
    ''' </summary>
    ''' <returns>The name of the Emulator</returns>
    Public Function GetEmulatorName() As String
        On Error GoTo ErrorHandler
        Dim strRetVal As String = ""

        ' Return the Emulator's name
        strRetVal = mobjEmulatorDefs.GetEmulatorNameFromEmulatorType(mvenmEmulatorType)

        ' This trace line also runs after an error on the lookup above, because Resume Next lands
        ' here.
        If mobjDiagnostics Is Nothing = False AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "mvenmEmulatorType = " & mvenmEmulatorType.ToString & " -> Emulator Name='" & strRetVal & "'", 4, 0, False, genmTraceLineColor.Black, True, False)
        End If

ExitHandler:
        On Error Resume Next
        ' If the lookup failed, strRetVal still holds "", so callers get an empty name rather than
        ' an exception.
        Return strRetVal

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description

        If mobjDiagnostics Is Nothing = False AndAlso mobjDiagnostics.IsTraceOn = True Then
            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod, "Error " & lngErrNum & ": '" & strErrDesc, 4, 0, False, genmTraceLineColor.Black, True, False)
        End If
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the Emulator type as a friendly string
    ''' </summary>
    ''' <returns>See above summary</returns>
    Public Function GetFriendlyEmulatorType() As String
        On Error GoTo ErrorHandler
        ' Enum ToString gives the member name, or the numeric value if no member matches. This is
        ' the same text as EmulatorTypeAsString.
        Dim strRetval As String = Me.EmulatorType.ToString

ExitHandler:
        Return strRetval

ErrorHandler:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        PrintDebugMessage(MethodBase.GetCurrentMethod, lngErrNum, strErrDesc)
        Resume Next
    End Function

End Class
