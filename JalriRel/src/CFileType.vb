''' <summary>
''' Holds one selectable file type: its enum value, a display name and a string of
''' semicolon-separated wildcard patterns, plus an optional diagnostics object for tracing. New
''' starts with empty strings and genmNone, and Copy fills this instance from another one field by
''' field.
''' </summary>
<ComClass()> _
Public Class CFileType

    Dim mobjDiagnostics As EvlaRo.CDiag
    Dim mvenmFileType As GalvoTra.genmFileType
    Dim mstrFileTypeName As String
    Dim mstrFileExtensions As String

    ''' <summary>
    ''' When this is left Nothing, both trace calls in Copy are skipped.
    ''' </summary>
    Public Property Diagnostics() As EvlaRo.CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As EvlaRo.CDiag)
            mobjDiagnostics = Value
        End Set
    End Property
    Public Property FileType() As GalvoTra.genmFileType
        Get
            FileType = mvenmFileType
        End Get
        Set(ByVal Value As GalvoTra.genmFileType)
            mvenmFileType = Value
        End Set
    End Property
    Public Property FileTypeName() As String
        Get
            FileTypeName = mstrFileTypeName
        End Get
        Set(ByVal Value As String)
            mstrFileTypeName = Value
        End Set
    End Property
    Public Property FileExtensions() As String
        Get
            FileExtensions = mstrFileExtensions
        End Get
        Set(ByVal Value As String)
            mstrFileExtensions = Value
        End Set
    End Property

    Public Sub New()
        Try
            mstrFileExtensions = ""
            mstrFileTypeName = ""
            mvenmFileType = GalvoTra.genmFileType.genmNone  'Init To None
        Catch Excep As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies from objSource into this instance, not the other way round. With a Nothing source it
    ''' traces, if tracing is on, and returns with every field unchanged.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CFileType)
        'Purpose:	This copies this object to another.
        On Error GoTo PROC_ERR

        If objSource Is Nothing Then
            'Diagnostics Is Enabled
            If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
                'Add Trace Detail
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Incoming objSource (CTemplate_Object) is NOTHING -> Exit Funct")
            End If
            Exit Sub
        End If

        'Us Normal Criteria Assignment Here
        Diagnostics = objSource.Diagnostics
        ' Diagnostics is taken first, so an error in these assignments is traced through the
        ' diagnostics object just copied.
        mvenmFileType = objSource.FileType
        mstrFileExtensions = objSource.FileExtensions
        mstrFileTypeName = objSource.FileTypeName

PROC_EXIT:
        On Error Resume Next
        Exit Sub
PROC_ERR:
        ' The error values are saved before the trace call so that the values reported are those
        ' of the failing statement. Resume Next then carries on after that statement.
        Dim intErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        If mobjDiagnostics IsNot Nothing AndAlso mobjDiagnostics.IsTraceOn Then
            mobjDiagnostics.AddTraceErr(System.Reflection.MethodInfo.GetCurrentMethod(), intErrNum, strErrDesc)
        End If
        Resume Next
    End Sub

End Class
