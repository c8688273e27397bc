' Describes one kind of target information through a description, a key, a name and a
' GalvoTra.genmTargetInfoType value, all held in plain read/write properties. A new instance
' starts with empty strings and gintNONE, and Copy overwrites all four values from another
' instance.
Option Strict Off
Option Explicit On

<ComClass()> Public Class CTargetInfoDef
	'@Folder("Classes.TargetInfo.CTargetInfoDef")
	Private mstrDescription As String
	Private mstrKey As String
	Private mstrName As String
	Private mvenmTargetInfoType As GalvoTra.genmTargetInfoType

	Public Property Description() As String
		Get
            Description = mstrDescription
		End Get
		Set(ByVal Value As String)
            mstrDescription = Value
		End Set
	End Property

	Public Property Key() As String
		Get
            Key = mstrKey
		End Get
		Set(ByVal Value As String)
            mstrKey = Value
		End Set
	End Property

	Public Property Name() As String
		Get
            Name = mstrName
		End Get
		Set(ByVal Value As String)
            mstrName = Value
		End Set
	End Property

	Public Property TargetInfoType() As GalvoTra.genmTargetInfoType
        Get
            TargetInfoType = mvenmTargetInfoType
        End Get
        Set(ByVal value As GalvoTra.genmTargetInfoType)
            mvenmTargetInfoType = value
        End Set
	End Property

	Public Sub New()
        Try
            mstrDescription = ""
            mstrKey = ""
            mstrName = ""
            mvenmTargetInfoType = GalvoTra.genmTargetInfoType.gintNONE
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Values are copied one by one through the property setters, so both objects end up with equal
    ''' values but stay separate instances. If objSource is Nothing, each assignment fails and
    ''' Resume Next skips it, which leaves this object unchanged.
    ''' </summary>
    Public Sub Copy(ByRef objSource As CTargetInfoDef)
        On Error GoTo ErrHnd

        With Me
            .Description = objSource.Description
            .Key = objSource.Key
            .Name = objSource.Name
            .TargetInfoType = objSource.TargetInfoType
        End With

ExitSub:

        Exit Sub

ErrHnd:
        Resume Next
    End Sub

End Class
