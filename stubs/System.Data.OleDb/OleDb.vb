' Stand-in for System.Data.OleDb off Windows, where OLE DB does not exist: the connection string's
' Data Source names a SQLite file, its Provider key is dropped, and the SQL runs on
' Microsoft.Data.Sqlite. Only the members RenneFen's NETChart calls are here.
Imports System.Data
Imports System.Data.Common
Imports Microsoft.Data.Sqlite

Namespace System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim builder As New DbConnectionStringBuilder() With {.ConnectionString = connectionString}
            builder.Remove("Provider")
            Connection = New SqliteConnection(builder.ConnectionString)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    Public NotInheritable Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly _SelectCommandText As String
        Private ReadOnly _Connection As OleDbConnection

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            _SelectCommandText = selectCommandText
            _Connection = selectConnection
        End Sub

        ''' <summary>
        ''' Runs the query into a new table named srcTable and returns its row count. A closed
        ''' connection is opened for the query and closed again after it.
        ''' </summary>
        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Dim conn As SqliteConnection = _Connection.Connection
            Dim wasClosed As Boolean = conn.State = ConnectionState.Closed
            If wasClosed Then conn.Open()
            Try
                Using cmd As SqliteCommand = conn.CreateCommand()
                    cmd.CommandText = _SelectCommandText
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        Dim table As DataTable = dataSet.Tables.Add(srcTable)
                        table.Load(reader)
                        Return table.Rows.Count
                    End Using
                End Using
            Finally
                If wasClosed Then conn.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
