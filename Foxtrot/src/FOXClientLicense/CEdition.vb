' Models a licence edition as an ID, a display name and a CFeatures map; the ID and name are fixed
' at construction, and permissions are filled in afterwards through Features.Add. CFeatures keeps
' one CFeature per genmFeatureID, so adding an ID twice keeps only the last permission. Asking for
' an unlisted ID returns a fresh Denied CFeature instead of Nothing, so callers can read Value
' without a null check. Enumeration and Count cover the stored features only, never those Denied
' defaults.
Option Explicit On

Namespace Global.FOXClientLicense

    ''' <summary>
    ''' The edition a verified licence grants: its ID and the permission of each feature. A feature
    ''' the licence does not list is Denied.
    ''' </summary>
    Public Class CEdition

        Private ReadOnly mintEditionID As Integer
        Private ReadOnly mstrEditionName As String
        ''' <summary>
        ''' The reference is ReadOnly but the collection stays open to Add, which is how an edition
        ''' receives its permissions.
        ''' </summary>
        Private ReadOnly mobjFeatures As New CFeatures

        Public Sub New(ByVal intEditionID As Integer, ByVal strEditionName As String)
            mintEditionID = intEditionID
            mstrEditionName = strEditionName
        End Sub

        Public ReadOnly Property EditionID As Integer
            Get
                Return mintEditionID
            End Get
        End Property

        ''' <summary>The edition's name as the program shows it.</summary>
        Public ReadOnly Property PublicName As String
            Get
                Return mstrEditionName
            End Get
        End Property

        Public ReadOnly Property Features As CFeatures
            Get
                Return mobjFeatures
            End Get
        End Property

        ''' <summary>Tells the user that the edition blocks a feature.</summary>
        Public Sub ShowBlockedFeatureMsg(ByVal venmBlockedFeature As genmBlockableFeatures, ByVal strDetail As String)
            ' The enum name has underscores turned into spaces, so a member named Data_Driven
            ' shows as "Data Driven"; a value with no enum name prints as its number.
            Dim strMsg As String = "The feature '" & venmBlockedFeature.ToString().Replace("_", " ") & "' is not available in your edition"
            ' With no edition name the brackets are left out instead of showing empty parentheses.
            If Not String.IsNullOrEmpty(mstrEditionName) Then strMsg &= " (" & mstrEditionName & ")"
            strMsg &= "."
            ' The detail follows after a blank line, and only when one is given.
            If Not String.IsNullOrEmpty(strDetail) Then strMsg &= vbCrLf & vbCrLf & strDetail
            MsgBox(strMsg, MsgBoxStyle.Exclamation, FOXConstants.modConstants_ProductInfo.gstrPRODUCT_NAME_FOXTROT)
        End Sub

    End Class

    ''' <summary>The features of an edition, by feature ID.</summary>
    Public Class CFeatures
        Implements IEnumerable

        Private ReadOnly mobjItems As New Dictionary(Of genmFeatureID, CFeature)

        Public Sub Add(ByVal venmFeatureID As genmFeatureID, ByVal venmValue As genmFeaturePermissionType2)
            ' Assigning through the indexer replaces an existing entry, where Dictionary.Add would
            ' throw on a duplicate ID.
            mobjItems(venmFeatureID) = New CFeature(venmFeatureID, venmValue)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mobjItems.Count
            End Get
        End Property

        ''' <summary>The feature; one the edition does not list comes back Denied.</summary>
        Public Function ItemByFeatureID(ByVal venmFeatureID As genmFeatureID) As CFeature
            Dim objFeature As CFeature = Nothing
            If mobjItems.TryGetValue(venmFeatureID, objFeature) Then Return objFeature
            ' This Denied object is built on each call and never stored, so Count and enumeration
            ' do not change.
            Return New CFeature(venmFeatureID, genmFeaturePermissionType2.Denied)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Yields the CFeature values in the dictionary's own order, which is not defined as
            ' insertion order.
            Return mobjItems.Values.GetEnumerator()
        End Function

    End Class

    ''' <summary>
    ''' An immutable pair of feature ID and permission; a change of permission means replacing the
    ''' object through CFeatures.Add.
    ''' </summary>
    Public Class CFeature

        Private ReadOnly mvenmFeatureID As genmFeatureID
        Private ReadOnly mvenmValue As genmFeaturePermissionType2

        Public Sub New(ByVal venmFeatureID As genmFeatureID, ByVal venmValue As genmFeaturePermissionType2)
            mvenmFeatureID = venmFeatureID
            mvenmValue = venmValue
        End Sub

        Public ReadOnly Property FeatureID As genmFeatureID
            Get
                Return mvenmFeatureID
            End Get
        End Property

        Public ReadOnly Property Value As genmFeaturePermissionType2
            Get
                Return mvenmValue
            End Get
        End Property

    End Class

End Namespace
