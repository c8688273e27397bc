Option Explicit On

Namespace Global.FOXTechRPABot

    ''' <summary>
    ''' One data record that a manager hands to a bot to process (frmMain's ProcessBotRecordDelegate):
    ''' its number in the manager's data source and its field values by field name.
    ''' </summary>
    <Serializable>
    Public Class CRecord

        Private ReadOnly mintRecordNumber As Integer
        Private ReadOnly mastrFieldNames As String()
        Private ReadOnly mobjValues As Object()

        Public Sub New(ByVal intRecordNumber As Integer, ByVal astrFieldNames As String(), ByVal objValues As Object())
            If astrFieldNames Is Nothing Then astrFieldNames = New String() {}
            If objValues Is Nothing Then objValues = New Object() {}
            If astrFieldNames.Length <> objValues.Length Then Throw New ArgumentException("A record needs one value for each field name.")
            mintRecordNumber = intRecordNumber
            mastrFieldNames = astrFieldNames
            mobjValues = objValues
        End Sub

        Public ReadOnly Property RecordNumber As Integer
            Get
                Return mintRecordNumber
            End Get
        End Property

        Public ReadOnly Property FieldNames As String()
            Get
                Return mastrFieldNames
            End Get
        End Property

        Public ReadOnly Property Values As Object()
            Get
                Return mobjValues
            End Get
        End Property

        ''' <summary>The value of a field by its name (not case-sensitive); Nothing when the record has no such field.</summary>
        Default Public ReadOnly Property Item(ByVal strFieldName As String) As Object
            Get
                For intIndex As Integer = 0 To mastrFieldNames.Length - 1
                    If String.Equals(mastrFieldNames(intIndex), strFieldName, StringComparison.OrdinalIgnoreCase) Then Return mobjValues(intIndex)
                Next
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
