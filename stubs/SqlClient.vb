' Stand-in for SQL Server's client, System.Data.SqlClient: SQL Server can't be had here, so these
' classes hold only the members that src/ calls and hand the SQL on to SQLite through
' Microsoft.Data.Sqlite. What src/ relies on of SQL Server holds: "SELECT SCOPE_IDENTITY()" after an
' INSERT in the same text gives the new row's identity, parameter names match the text in any case,
' a parameter the text doesn't use is ignored, and one whose value is Nothing is refused as not
' supplied. Fill puts the rows in a table named Table, as SqlDataAdapter names the first.

Namespace Global.System.Data.SqlClient

    Public Class SqlConnection
        Public Property ConnectionString As String
        Friend Sqlite As SqliteConnection

        Public Sub Open()
            Sqlite = New SqliteConnection(ConnectionString)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
        End Sub
    End Class

    Public Class SqlParameterCollection
        Inherits Dictionary(Of String, Object)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Public Sub AddWithValue(parameterName As String, value As Object)
            Add(parameterName, value)
        End Sub
    End Class

    Public Class SqlCommand
        Public Property CommandText As String
        Public Property CommandType As CommandType
        Public Property Connection As SqlConnection
        Public ReadOnly Property Parameters As New SqlParameterCollection

        Public Function ExecuteNonQuery() As Integer
            Using command As SqliteCommand = ToSqlite()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Friend Function ToSqlite() As SqliteCommand
            Dim command As SqliteCommand = Connection.Sqlite.CreateCommand()
            Dim text As String = Regex.Replace(CommandText, "\bSELECT\s+SCOPE_IDENTITY\(\)", "; SELECT last_insert_rowid()", RegexOptions.IgnoreCase)
            command.CommandText = Regex.Replace(text, "@\w+", Function(m) Bind(command, m.Value))
            Return command
        End Function

        Private Function Bind(command As SqliteCommand, name As String) As String
            If Not Parameters.ContainsKey(name) Then Throw New DataException("Must declare the scalar variable """ & name & """.")
            If Parameters(name) Is Nothing Then Throw New DataException("The parameterized query expects the parameter '" & name & "', which was not supplied.")
            Dim sqliteName As String = name.ToLowerInvariant()
            If Not command.Parameters.Contains(sqliteName) Then command.Parameters.AddWithValue(sqliteName, Parameters(name))
            Return sqliteName
        End Function
    End Class

    Public Class SqlDataAdapter
        Public Property SelectCommand As SqlCommand

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As SqlCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub Fill(dataSet As DataSet)
            Using command As SqliteCommand = SelectCommand.ToSqlite(), reader As SqliteDataReader = command.ExecuteReader()
                If reader.FieldCount = 0 Then Return
                Dim table As DataTable = dataSet.Tables.Add("Table")
                For i As Integer = 0 To reader.FieldCount - 1
                    table.Columns.Add(reader.GetName(i), ColumnType(reader, i))
                Next
                While reader.Read()
                    Dim row As DataRow = table.NewRow()
                    For i As Integer = 0 To reader.FieldCount - 1
                        If Not reader.IsDBNull(i) Then row(i) = Convert.ChangeType(reader.GetValue(i), table.Columns(i).DataType, CultureInfo.InvariantCulture)
                    Next
                    table.Rows.Add(row)
                End While
            End Using
        End Sub

        ' SQLite stores dates as text and bits as integers; the declared type gives SQL Server's.
        Private Shared Function ColumnType(reader As SqliteDataReader, i As Integer) As Type
            Select Case reader.GetDataTypeName(i).ToUpperInvariant()
                Case "DATETIME" : Return GetType(Date)
                Case "BIT" : Return GetType(Boolean)
                Case "INTEGER" : Return GetType(Long)
                Case Else : Return reader.GetFieldType(i)
            End Select
        End Function
    End Class

End Namespace
