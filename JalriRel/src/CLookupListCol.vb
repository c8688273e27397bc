''' <summary>
''' Represents column of a Lookup List.
''' </summary>
<ComClass()>
Public Class CLookupListCol
    'local variable(s) to hold property value(s)
    Private mstrColumnName As String
    ''' <summary>
    ''' 1-based position of this column's field in the list's recordset. GetLookupValue reads it as
    ''' Fields(ColumnOrder - 1).
    ''' </summary>
    Private mintColumnOrder As Integer
    Private mintColumnWidthInTwips As Integer
    ''' <summary>
    ''' Returned by CLookupList.GetLookupValue for this column when no row matches the search value.
    ''' </summary>
    Private mstrExceptionValue As String
    Private mblnHidden As Boolean
    ''' <summary>
    ''' The column name.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property ColumnName() As String
        Get
            ColumnName = mstrColumnName
        End Get
        Set(ByVal Value As String)
            mstrColumnName = Value
        End Set
    End Property
    ''' <summary>
    ''' Ordinal Position 
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property ColumnOrder() As Integer
        Get
            ColumnOrder = mintColumnOrder
        End Get
        Set(ByVal Value As Integer)
            mintColumnOrder = Value
        End Set
    End Property
    ''' <summary>
    ''' Column Width in Twips
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Property ColumnWidthInTwips() As Integer
        Get
            ColumnWidthInTwips = mintColumnWidthInTwips
        End Get
        Set(ByVal Value As Integer)
            mintColumnWidthInTwips = Value
        End Set
    End Property
    ''' <summary>
    ''' The value returned when no matching row is found.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Property ExceptionValue() As String
        Get
            ExceptionValue = mstrExceptionValue
        End Get
        Set(ByVal Value As String)
            mstrExceptionValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Column Is Hidden.
    ''' </summary>
    ''' <value>Boolean Column hidden</value>
    ''' <returns>Boolean Column hidden</returns>
    Public Property IsHidden() As Boolean
        Get
            IsHidden = mblnHidden
        End Get
        Set(ByVal Value As Boolean)
            mblnHidden = Value
        End Set
    End Property
    ''' <summary>
    ''' Instance Initialise method.
    ''' </summary>
    Public Sub New()
        Try
            mstrColumnName = ""
            mintColumnOrder = 0
            mintColumnWidthInTwips = 0
            mstrExceptionValue = ""
            mblnHidden = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    '''  Copies data from passed objSource.
    ''' </summary>
    ''' <param name="objSource">Source object</param>
    ''' <returns>Boolean success.</returns>
    Public Function CopyFromLookupListCol(ByVal objSource As CLookupListCol) As Boolean
        On Error GoTo INIT_ERR
        CopyFromLookupListCol = False
        ' A Nothing source returns False and leaves this column unchanged.
        If objSource Is Nothing = True Then
            'invalid collection class
            Exit Function
        End If

        ' All five properties are copied. Add any new property here, or copies will lose it.
        With objSource
            Me.ColumnName = .ColumnName
            Me.ColumnOrder = .ColumnOrder
            Me.ExceptionValue = .ExceptionValue
            Me.ColumnWidthInTwips = .ColumnWidthInTwips
            Me.IsHidden = .IsHidden

        End With

        CopyFromLookupListCol = True
' The success path also falls through this label, so True is kept.
INIT_ERR:
        On Error Resume Next
        Exit Function

    End Function

End Class
