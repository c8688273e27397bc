' Holds one package action definition: its display name, the key it is stored under in the
' definitions collection, and its action type.
Option Explicit On

Imports GalvoTra

<ComClass()>
Public Class CPackage_ActionDef

#Region "Class Properties"

    Public Property PackageActionKey As String

    Public Property PackageActionName As String

    Public Property PackageActionType As genmPackageActionTypes


#End Region

#Region "Class Methods"

    Public Sub New()
        Try
            'Initialize variable(s)
            PackageActionKey = ""
            PackageActionName = ""
            PackageActionType = 0
        Catch ex As Exception

        End Try
    End Sub


#End Region

End Class
