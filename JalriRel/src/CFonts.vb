' Builds a COM-visible list of the names of the installed font families. The CFonts constructor
' reads the system's installed font collection, wraps each family name in a new CFont and adds it
' to the inherited collection. Lookups by position or by key first pass the base class's existence
' check, and they return Nothing instead of raising an error when no entry matches.
Option Explicit On

Imports FTCollection
Imports System.Runtime.InteropServices
Imports System.Drawing.FontFamily


<ComClass()>
Public Class CFont

    Public Property FontName() As String
        Get
            FontName = mstrFontName
        End Get
        Set(Value As String)

            mstrFontName = Value

        End Set
    End Property

    Private mstrFontName As String

    ''' <summary>
    ''' Starts with an empty name, so FontName never returns Nothing for a CFont that was built
    ''' without a family.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Try

            mstrFontName = ""

        Catch ex As Exception
        End Try
    End Sub

End Class

<ComClass()>
Public Class CFonts
    Inherits CGeneric_Collection

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Count = MyBase.Count
        End Get
    End Property

    Public ReadOnly Property Font(intPositionIndex As Integer) As CFont
        Get

            ' Returns Nothing for any position the base collection reports as absent, so callers
            ' must check the result rather than catch an error.
            If ItemExists(intPositionIndex) = True Then
                ' Make sure the indexed reference exists before attepting to retrieve it	
                Font = ItemByIndex(intPositionIndex)
            Else
                Font = Nothing
            End If

        End Get

    End Property

    ''' <summary>
    ''' Uses the same guard as the position overload, but with a string key; an unmatched key yields
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property Font(strKey As String) As CFont
        Get

            If ItemExists(strKey) = True Then
                ' Make sure the keyed reference exists before attempting to retrieve it	
                Font = ItemByKey(strKey)
            Else
                Font = Nothing
            End If

        End Get

    End Property

    Public Overloads ReadOnly Property Item(intPositionIndex As Integer) As CFont
        Get

            If ItemExists(intPositionIndex) = True Then
                ' Make sure the indexed reference exists before attepting to retrieve it	
                Item = ItemByIndex(intPositionIndex)
            Else
                Item = Nothing
            End If

        End Get

    End Property

    ''' <summary>
    ''' Any exception during enumeration is discarded by the empty Catch, so a failure partway
    ''' through leaves only the families added before it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Try

            Dim objFontCollection As New System.Drawing.Text.InstalledFontCollection()
            Dim objFontFamily As System.Drawing.FontFamily = Nothing

            Dim objFont As New CFont()

            For Each objFontFamily In objFontCollection.Families

                ' A new CFont is created for every family, so each added entry carries its own
                ' FontName.
                objFont = New CFont()
                objFont.FontName = objFontFamily.Name
                Add(objFont)
                If objFont IsNot Nothing Then
                    objFont = Nothing
                End If

            Next

            If objFontCollection IsNot Nothing Then
                objFontCollection = Nothing
            End If
            If objFontFamily IsNot Nothing Then
                objFontFamily = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub Clear()
        Try

            MyBase.Clear()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Errors raised by the base Add are swallowed, so a failed add is silent to the caller.
    ''' </summary>
    Public Overloads Sub Add(objFont As CFont)

        Try

            MyBase.Add(objFont)

        Catch ex As Exception
        End Try

    End Sub

End Class
