' Stores and reads records in two tables that share the same six data columns: entity key,
' description, document identifier, customer name, creation date and originator. Each table has
' one insert, one update, one single-row read and one list. The calls hold no state between them
' and may run in any order. An insert returns the new identity as text and an update returns
' "True", and both return the exception message instead when the Try fails. Reads return a DataSet
' and let errors reach the caller, and the list queries match EntityKey against either an entity
' key or a customer number.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Web.Configuration

''' <summary>
''' Data access for tbl_TestWork and tbl_VMPresentations, following the same pattern as Samples.
''' Each call uses one connection closed in Finally, and errors become a message string or are
''' thrown on to the caller.
''' </summary>
Public Class Technical

    ''' <summary>
    ''' Adds a test-work row and returns its identity as text, for example "7" when SCOPE_IDENTITY
    ''' yields 7. If opening, running or reading fails, it returns the exception message instead.
    ''' </summary>
    Public Function InsertTestWork(EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String

        Dim sResult As String = ""
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        ' This is evaluated before the Try, so a missing connection-string entry throws to the
        ' caller instead of being returned as a message.
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand

        'PARAMETERS

        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        oSQLCommand.Parameters.AddWithValue("@Description", Description)
        oSQLCommand.Parameters.AddWithValue("@DocumentID", DocumentID)
        oSQLCommand.Parameters.AddWithValue("@CustomerName", CustomerName)
        ' DateCreated is whatever the caller passes; the insert does not take the server clock.
        oSQLCommand.Parameters.AddWithValue("@DateCreated", DateCreated)
        oSQLCommand.Parameters.AddWithValue("@Originator", Originator)

        Dim oSQLQuery As String = " INSERT INTO tbl_TestWork "
        ' DocumentID comes last here but not in the parameter list; binding is by parameter name,
        ' so the two orders need not agree.
        oSQLQuery += " (EntityKey, Description, CustomerName, DateCreated, Originator, DocumentID) "
        oSQLQuery += " VALUES "
        oSQLQuery += " (@EntityKey, @Description, @CustomerName, @DateCreated, @Originator, @DocumentID) "
        ' This runs in the same batch as the INSERT, so SCOPE_IDENTITY returns the key just
        ' created by this statement, unaffected by inserts from triggers or other connections.
        oSQLQuery += "  SELECT SCOPE_IDENTITY() as ReturnId"

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            ' Fill runs the whole batch; only the SELECT produces rows, giving one table with one
            ' ReturnId row.
            oDataAdapter.Fill(oData)
            ' "ReturnID" finds the ReturnId column because the column lookup falls back to a
            ' case-insensitive match; the decimal identity prints as plain digits.
            sResult = oData.Tables(0).Rows(0)("ReturnID").ToString

        Catch ex As Exception
            ' Whatever failed, the caller gets this message in place of an identity, so a
            ' non-numeric result signals failure.
            sResult = ex.Message
        Finally
            oSQL.Close()
        End Try

        Return sResult

    End Function

    ''' <summary>
    ''' Overwrites all six data columns of the row with this TestID and returns "True", or the
    ''' exception message; TestID itself is never changed.
    ''' </summary>
    Public Function UpdateTestWork(TestID As Integer, EntityKey As String, Description As String, DocumentID As String, CustomerName As String, DateCreated As Date, Originator As String) As String

        Dim sResult As String = ""
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@TestID", TestID)
        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        oSQLCommand.Parameters.AddWithValue("@Description", Description)
        oSQLCommand.Parameters.AddWithValue("@DocumentID", DocumentID)
        oSQLCommand.Parameters.AddWithValue("@CustomerName", CustomerName)
        oSQLCommand.Parameters.AddWithValue("@DateCreated", DateCreated)
        oSQLCommand.Parameters.AddWithValue("@Originator", Originator)

        Dim oSQLQuery As String = " UPDATE tbl_TestWork "
        oSQLQuery += " SET EntityKey = @EntityKey, Description = @Description, DocumentID = @DocumentID, CustomerName = @CustomerName, DateCreated = @DateCreated, Originator = @Originator "
        ' TestID alone selects the row. If no row has this TestID nothing changes, and the method
        ' still reports success.
        oSQLQuery += " WHERE (TestID = @TestID) "

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            ' Fill runs the UPDATE but adds no table, because the statement returns no rows; oData
            ' is never read afterwards.
            oDataAdapter.Fill(oData)
            ' The Boolean True becomes the String "True" on assignment, which is the success value
            ' callers see.
            sResult = True

        Catch ex As Exception
            ' Any failure replaces "True" with the exception text, so callers have to compare
            ' against "True" rather than test for an empty string.
            sResult = ex.Message
        Finally
            oSQL.Close()
        End Try

        Return sResult

    End Function

    ''' <summary>
    ''' Returns the matching row in Tables(0), or zero rows if none exists. If any exception occurs
    ''' the Catch throws it on to the caller.
    ''' </summary>
    Public Function GetSpecTestWork(TestID As Integer) As DataSet
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@TestID", TestID)

        Dim oSQLQuery As String = " SELECT * FROM tbl_TestWork "
        oSQLQuery += " WHERE (TestID = @TestID) "

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            ' Fill builds Tables(0) from the result schema even when no row matches, so callers
            ' can check Rows.Count.
            oDataAdapter.Fill(oData)
            Return oData

        Catch ex As Exception
            ' This rethrows the original exception unchanged, and the Finally block closes the
            ' connection before it propagates.
            Throw

        Finally
            oSQL.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns every test-work row whose EntityKey equals either the entity key or the customer
    ''' number as text. There is no completion filter, and errors are thrown on to the caller.
    ''' </summary>
    Public Function GetAllTestWork(EntityKey As String, CustomerID As Integer) As DataSet
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' The number is converted to text to match the character EntityKey column. CustomerID 1057
        ' becomes '1057', so a row whose EntityKey is "1057" is returned alongside rows keyed by
        ' the entity key.
        oSQLCommand.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)

        Dim oSQLQuery As String = " SELECT * FROM tbl_TestWork "
        ' With only OR in the condition no grouping is needed; adding an AND clause would require
        ' wrapping both EntityKey tests in parentheses, as the sample list query does.
        oSQLQuery += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            oDataAdapter.Fill(oData)
            Return oData

        Catch ex As Exception
            Throw

        Finally
            oSQL.Close()
        End Try

    End Function


    ''' <summary>
    ''' Works like InsertTestWork but writes to tbl_VMPresentations, returning the new identity
    ''' value as text or the exception message.
    ''' </summary>
    Public Function InsertVMPresentation(ByVal EntityKey As String, ByVal Description As String, ByVal DocumentID As String, ByVal CustomerName As String, ByVal DateCreated As Date, ByVal Originator As String) As String

        Dim sResult As String = ""
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand

        'PARAMETERS

        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        oSQLCommand.Parameters.AddWithValue("@Description", Description)
        oSQLCommand.Parameters.AddWithValue("@DocumentID", DocumentID)
        oSQLCommand.Parameters.AddWithValue("@CustomerName", CustomerName)
        oSQLCommand.Parameters.AddWithValue("@DateCreated", DateCreated)
        oSQLCommand.Parameters.AddWithValue("@Originator", Originator)

        Dim oSQLQuery As String = " INSERT INTO tbl_VMPresentations "
        oSQLQuery += " (EntityKey, Description, CustomerName, DateCreated, Originator, DocumentID) "
        oSQLQuery += " VALUES "
        oSQLQuery += " (@EntityKey, @Description, @CustomerName, @DateCreated, @Originator, @DocumentID) "
        ' SCOPE_IDENTITY has to stay in this batch after the INSERT; run as a separate command it
        ' would be outside this insert's scope.
        oSQLQuery += "  SELECT SCOPE_IDENTITY() as ReturnId"

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            oDataAdapter.Fill(oData)
            ' If the INSERT fails, Fill raises the exception before this line is reached, so the
            ' Catch returns the message and the empty table is never read.
            sResult = oData.Tables(0).Rows(0)("ReturnID").ToString

        Catch ex As Exception
            sResult = ex.Message
        Finally
            oSQL.Close()
        End Try

        Return sResult

    End Function

    ''' <summary>
    ''' Overwrites the six data columns of the presentation with this VMPresID and returns "True" or
    ''' the exception message.
    ''' </summary>
    Public Function UpdateVMPresentation(ByVal VMPresID As Integer, ByVal EntityKey As String, ByVal Description As String, ByVal DocumentID As String, ByVal CustomerName As String, ByVal DateCreated As Date, ByVal Originator As String) As String

        Dim sResult As String = ""
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@VMPresID", VMPresID)
        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        oSQLCommand.Parameters.AddWithValue("@Description", Description)
        oSQLCommand.Parameters.AddWithValue("@DocumentID", DocumentID)
        oSQLCommand.Parameters.AddWithValue("@CustomerName", CustomerName)
        oSQLCommand.Parameters.AddWithValue("@DateCreated", DateCreated)
        oSQLCommand.Parameters.AddWithValue("@Originator", Originator)

        Dim oSQLQuery As String = " UPDATE tbl_VMPresentations "
        oSQLQuery += " SET EntityKey = @EntityKey, Description = @Description, DocumentID = @DocumentID, CustomerName = @CustomerName, DateCreated = @DateCreated, Originator = @Originator  "
        ' A VMPresID with no matching row updates nothing, and the method still returns "True"
        ' because the row count is not checked.
        oSQLQuery += " WHERE (VMPresID = @VMPresID) "

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            oDataAdapter.Fill(oData)
            sResult = True

        Catch ex As Exception
            sResult = ex.Message
        Finally
            oSQL.Close()
        End Try

        Return sResult

    End Function

    ''' <summary>
    ''' Returns the presentation with this VMPresID in Tables(0), zero rows when none exists, or
    ''' throws on any error.
    ''' </summary>
    Public Function GetSpecVMPresentation(ByVal VMPresID As Integer) As DataSet
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@VMPresID", VMPresID)

        Dim oSQLQuery As String = " SELECT * FROM tbl_VMPresentations "
        oSQLQuery += " WHERE (VMPresID = @VMPresID) "

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            ' Even when nothing matches, the returned DataSet holds an empty Tables(0) with the
            ' table's columns.
            oDataAdapter.Fill(oData)
            Return oData

        Catch ex As Exception
            Throw

        Finally
            oSQL.Close()
        End Try

    End Function

    ''' <summary>
    ''' Matches on EntityKey or the customer number as text, with no further filter. Errors are
    ''' thrown on to the caller.
    ''' </summary>
    Public Function GetAllVMPresentation(ByVal EntityKey As String, ByVal CustomerID As Integer) As DataSet
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' The CustomerID is sent as text, for example 1057 as '1057', so it can equal a string
        ' EntityKey.
        oSQLCommand.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)

        Dim oSQLQuery As String = " SELECT * FROM tbl_VMPresentations "
        ' No other condition applies, so every presentation keyed to either value comes back, and
        ' callers filter the DataSet themselves.
        oSQLQuery += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            oDataAdapter.Fill(oData)
            Return oData

        Catch ex As Exception
            Throw

        Finally
            ' Closing here also covers the Return inside the Try, which leaves only after Finally
            ' has run.
            oSQL.Close()
        End Try

    End Function

End Class
