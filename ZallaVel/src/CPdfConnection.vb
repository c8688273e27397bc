Imports EvlaRo
Imports AcrobatAccessLib

''' <summary>
''' One PDF connection of a project: a letter (the key in CPdfConnections), the name of the PDF it
''' stands for (tokens allowed, translated when matched), a note, and the live IPDDomDocument of the
''' open document whose file name matches, once CPdfConnections has linked it.
''' </summary>
<ComClass()> _
Public Class CPdfConnection

    Private mobjDiagnostics As CDiag
    Private mobjLiveIPDDomDoc As IPDDomDocument
    Private mblnLastTargeted As Boolean
    Private mstrLetter As String
    Private mstrNote As String
    Private mstrPdfName As String

    Public Property Diagnostics() As CDiag
        Get
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    Public Property LastTargeted() As Boolean
        Get
            LastTargeted = mblnLastTargeted
        End Get
        Set(ByVal Value As Boolean)
            mblnLastTargeted = Value
        End Set
    End Property

    Public Property Letter() As String
        Get
            Letter = mstrLetter
        End Get
        Set(ByVal Value As String)
            mstrLetter = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until an open document with this connection's PdfName is linked to it.
    ''' </summary>
    Public Property LiveIPDDomDoc() As IPDDomDocument
        Get
            LiveIPDDomDoc = mobjLiveIPDDomDoc
        End Get
        Set(ByVal Value As IPDDomDocument)
            mobjLiveIPDDomDoc = Value
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = mstrNote
        End Get
        Set(ByVal Value As String)
            mstrNote = Value
        End Set
    End Property

    Public Property PdfName() As String
        Get
            PdfName = mstrPdfName
        End Get
        Set(ByVal Value As String)
            mstrPdfName = Value
        End Set
    End Property

    Public Sub New()
        mstrLetter = ""
        mstrNote = ""
        mstrPdfName = ""
        mblnLastTargeted = False
    End Sub

    ''' <summary>
    ''' Copies Letter, PdfName and Note from objSource (a copy of a project takes its connections
    ''' this way). The live document, LastTargeted and Diagnostics are not copied. Returns False
    ''' when objSource is Nothing.
    ''' </summary>
    Public Function CopyFromPdfConnectionObject(ByVal objSource As CPdfConnection) As Boolean
        If objSource Is Nothing Then Return False

        With objSource
            Letter = .Letter
            PdfName = .PdfName
            Note = .Note
        End With

        Return True
    End Function

End Class
