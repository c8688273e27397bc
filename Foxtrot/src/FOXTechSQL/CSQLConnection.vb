Option Explicit On

Imports System.Data.Odbc

Namespace Global.FOXTechSQL

    ''' <summary>
    ''' A connection to a database server through ODBC: its letter (the key in the session's list),
    ''' its name, the ODBC connection string (Driver={...};Server=...;Port=...;Database=...;Uid=...;
    ''' Pwd=...) and the SQL last opened through it (Data > Open SQL).
    ''' </summary>
    Public Class CSQLConnection
        Public Property Letter As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property ConnectionString As String = String.Empty
        Public Property SQL As String = String.Empty

        ''' <summary>
        ''' Runs the SQL (as the user wrote it) on the server and writes the rows it returns into the
        ''' table strTable of the data file strFile (made new), which the data engine then opens as
        ''' it opens any data file. The rows go in through a recordset, so no value is put into SQL.
        ''' A failure raises the driver's error.
        ''' </summary>
        Public Sub CopyRecords(ByVal strSQL As String, ByVal strFile As String, ByVal strTable As String)
            Using objConnection As New OdbcConnection(ConnectionString)
                objConnection.Open()
                Using objCommand As OdbcCommand = objConnection.CreateCommand()
                    objCommand.CommandText = strSQL
                    Using objReader As OdbcDataReader = objCommand.ExecuteReader()
                        Dim objDb As DAO.Database = New JalriRel.CGeneric_AccessDatabase().OpenAccessDatabase(strFile, True)
                        Dim objTable As New DAO.TableDef With {.Name = strTable}
                        For intField As Integer = 0 To objReader.FieldCount - 1
                            objTable.Fields.Append(objTable.CreateField(objReader.GetName(intField), DAO.DataTypeEnum.dbMemo))
                        Next
                        objDb.TableDefs.Append(objTable)
                        Dim objRecords As DAO.Recordset = objDb.OpenRecordset(strTable, DAO.RecordsetTypeEnum.dbOpenTable)
                        While objReader.Read()
                            objRecords.AddNew()
                            For intField As Integer = 0 To objReader.FieldCount - 1
                                If Not objReader.IsDBNull(intField) Then objRecords.Fields(intField).Value = CStr(objReader.GetValue(intField))
                            Next
                            objRecords.Update()
                        End While
                        objRecords.Close()
                        objDb.Close()
                    End Using
                End Using
            End Using
        End Sub
    End Class

End Namespace
