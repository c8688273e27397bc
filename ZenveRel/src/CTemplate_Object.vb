''' <summary>
''' Gives each instance an identifier. The constructor sets GUID to a newly generated GUID string in
''' upper case, in the 8-4-4-4-12 hex-digit form, and the property lets callers replace it.
''' </summary>
<ComClass()> _
Public Class CTemplate_Object

#Region "Members, Constants and Structures..."

    Private mstrGUID As String

#End Region

#Region "Accessors..."

    Public Property GUID() As String
        Get
            GUID = CType(mstrGUID, String)
        End Get
        Set(value As String)
            mstrGUID = CType(value, String)
        End Set
    End Property

#End Region

#Region "Constructors and Destructors..."

    Public Sub New()

        Try

            mstrGUID = System.Guid.NewGuid.ToString.ToUpper

        Catch exErr As Exception


        End Try

    End Sub

#End Region

End Class
