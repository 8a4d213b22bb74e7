' Reads and writes rows of tbl_Samples through four calls that share no state and may be made in
' any order. The insert and update catch their own errors and return text: the new identity, the
' word "True", or the exception message. The two queries return a filled DataSet and let
' exceptions reach the caller. Every value travels as a named parameter of a text command, which
' is run through a SqlDataAdapter even when the statement writes.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Web.Configuration

''' <summary>
''' Data access for tbl_Samples. Every method opens its own connection from the
''' CydanexConnectionString entry and closes it in Finally, so no connection outlives a call.
''' </summary>
Public Class Samples
    ''' <summary>
    ''' Inserts one sample and returns its new identity as text, for example "42" when
    ''' SCOPE_IDENTITY yields 42. A failure inside the Try returns the exception message instead, so
    ''' callers can only tell success from failure by whether the result parses as a number.
    ''' </summary>
    Public Function InsertSample(ByVal EntityKey As String, ByVal ReportName As String, ByVal RequestOrigin As String, ByVal Customer As String, ByVal ContactPerson As String,
                                 ByVal Products As String, ByVal Quantities As String, ByVal Comments As String, ByVal Delivery As String, ByVal Instructions As String,
                                 ByVal ReasonForSample As String, ByVal RequestedBy As String, ByVal AdditionalInfo As String, ByVal SamplePickedBy As String, ByVal DatePicked As Date,
                                 ByVal SendorCollect As String, ByVal SentTo As String, ByVal Message As String, ByVal Completed As String) As String

        Dim sResult As String = ""
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        ' This is read before the Try, so a missing configuration entry throws to the caller
        ' rather than being returned as a message.
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        oSQLCommand.Parameters.AddWithValue("@ReportName", ReportName)
        oSQLCommand.Parameters.AddWithValue("@RequestOrigin", RequestOrigin)
        oSQLCommand.Parameters.AddWithValue("@Customer", Customer)
        oSQLCommand.Parameters.AddWithValue("@ContactPerson", ContactPerson)
        oSQLCommand.Parameters.AddWithValue("@Products", Products)
        oSQLCommand.Parameters.AddWithValue("@Quantities", Quantities)
        oSQLCommand.Parameters.AddWithValue("@Comments", Comments)
        oSQLCommand.Parameters.AddWithValue("@Delivery", Delivery)
        oSQLCommand.Parameters.AddWithValue("@Instructions", Instructions)
        oSQLCommand.Parameters.AddWithValue("@ReasonForSample", ReasonForSample)
        oSQLCommand.Parameters.AddWithValue("@RequestedBy", RequestedBy)
        oSQLCommand.Parameters.AddWithValue("@AdditionalInfo", AdditionalInfo)
        oSQLCommand.Parameters.AddWithValue("@SamplePickedBy", SamplePickedBy)
        oSQLCommand.Parameters.AddWithValue("@DatePicked", DatePicked)
        oSQLCommand.Parameters.AddWithValue("@SendorCollect", SendorCollect)
        oSQLCommand.Parameters.AddWithValue("@SentTo", SentTo)
        oSQLCommand.Parameters.AddWithValue("@Message", Message)
        oSQLCommand.Parameters.AddWithValue("@Completed", Completed)


        Dim oSQLQuery As String = " INSERT INTO tbl_Samples "
        ' SqlClient binds parameters by name, so this column list need not follow the order in
        ' which the parameters were added.
        oSQLQuery += " (EntityKey, ReportName, RequestOrigin, Customer, ContactPerson, Products, Quantities, Comments, Delivery, Instructions, ReasonForSample, RequestedBy, AdditionalInfo, SamplePickedBy, DatePicked, SendorCollect, SentTo, Message, Completed) "
        oSQLQuery += " VALUES "
        oSQLQuery += " (@EntityKey, @ReportName, @RequestOrigin, @Customer, @ContactPerson, @Products, @Quantities, @Comments, @Delivery, @Instructions, @ReasonForSample, @RequestedBy, @AdditionalInfo, @SamplePickedBy, @DatePicked, @SendorCollect, @SentTo, @Message, @Completed ) "
        ' This stays in the same batch after the INSERT so that SCOPE_IDENTITY returns the
        ' identity this statement created, not one made by a trigger or another session.
        oSQLQuery += "  SELECT SCOPE_IDENTITY() as ReturnId"

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            ' The batch is set as the select command because its last statement returns a row;
            ' Fill runs the INSERT and then loads that row.
            oDataAdapter.SelectCommand = oSQLCommand

            ' The connection was opened explicitly, so Fill leaves it open, and the Close in
            ' Finally is what releases it.
            oDataAdapter.Fill(oData)
            ' The column lookup falls back to a case-insensitive match, so "ReturnID" finds the
            ' ReturnId column, and the decimal identity prints as plain digits.
            sResult = oData.Tables(0).Rows(0)("ReturnID").ToString

        Catch ex As Exception
            sResult = ex.Message
        Finally
            oSQL.Close()
        End Try

        Return sResult
    End Function


    ''' <summary>
    ''' Overwrites every data column of the row whose SampleID matches and returns "True", or the
    ''' exception message if the Try fails. Each argument replaces the stored value, and that
    ''' includes empty strings.
    ''' </summary>
    Public Function UpdateSample(ByVal SampleID As Integer, ByVal EntityKey As String, ByVal ReportName As String, ByVal RequestOrigin As String, ByVal Customer As String, ByVal ContactPerson As String,
                                 ByVal Products As String, ByVal Quantities As String, ByVal Comments As String, ByVal Delivery As String, ByVal Instructions As String,
                                 ByVal ReasonForSample As String, ByVal RequestedBy As String, ByVal AdditionalInfo As String, ByVal SamplePickedBy As String, ByVal DatePicked As Date,
                                 ByVal SendorCollect As String, ByVal SentTo As String, ByVal Message As String, ByVal Completed As String) As String

        Dim sResult As String = ""
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@SampleID", SampleID)
        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        oSQLCommand.Parameters.AddWithValue("@ReportName", ReportName)
        oSQLCommand.Parameters.AddWithValue("@RequestOrigin", RequestOrigin)
        oSQLCommand.Parameters.AddWithValue("@Customer", Customer)
        oSQLCommand.Parameters.AddWithValue("@ContactPerson", ContactPerson)
        oSQLCommand.Parameters.AddWithValue("@Products", Products)
        oSQLCommand.Parameters.AddWithValue("@Quantities", Quantities)
        oSQLCommand.Parameters.AddWithValue("@Comments", Comments)
        oSQLCommand.Parameters.AddWithValue("@Delivery", Delivery)
        oSQLCommand.Parameters.AddWithValue("@Instructions", Instructions)
        oSQLCommand.Parameters.AddWithValue("@ReasonForSample", ReasonForSample)
        oSQLCommand.Parameters.AddWithValue("@RequestedBy", RequestedBy)
        oSQLCommand.Parameters.AddWithValue("@AdditionalInfo", AdditionalInfo)
        oSQLCommand.Parameters.AddWithValue("@SamplePickedBy", SamplePickedBy)
        oSQLCommand.Parameters.AddWithValue("@DatePicked", DatePicked)
        oSQLCommand.Parameters.AddWithValue("@SendorCollect", SendorCollect)
        oSQLCommand.Parameters.AddWithValue("@SentTo", SentTo)
        oSQLCommand.Parameters.AddWithValue("@Message", Message)
        oSQLCommand.Parameters.AddWithValue("@Completed", Completed)

        ' The SET list covers all nineteen data columns; SampleID only locates the row and is
        ' never changed.
        Dim oSQLQuery As String = " UPDATE tbl_Samples "
        oSQLQuery += " SET EntityKey = @EntityKey, ReportName = @ReportName, RequestOrigin = @RequestOrigin, Customer = @Customer, ContactPerson = @ContactPerson, Products = @Products, Quantities = @Quantities, Comments = @Comments, Delivery = @Delivery, Instructions = @Instructions, ReasonForSample = @ReasonForSample, RequestedBy = @RequestedBy, AdditionalInfo = @AdditionalInfo, SamplePickedBy = @SamplePickedBy, DatePicked = @DatePicked, SendorCollect = @SendorCollect, SentTo = @SentTo, Message = @Message, Completed = @Completed "
        oSQLQuery += " WHERE (SampleID = @SampleID) "

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            ' The UPDATE yields no result set, so Fill adds no table. The affected row count is
            ' not read, so a SampleID that matches no row still returns "True".
            oDataAdapter.Fill(oData)
            ' Assigning the Boolean to a String stores the text "True", which is the value callers
            ' receive on success.
            sResult = True

        Catch ex As Exception
            sResult = ex.Message
        Finally
            oSQL.Close()
        End Try

        Return sResult
    End Function

    ''' <summary>
    ''' Returns the sample with this SampleID in Tables(0), with zero rows when none exists. On any
    ''' error the exception is thrown on to the caller.
    ''' </summary>
    Public Function GetSpecSample(ByVal SampleID As Integer) As DataSet
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@SampleID", SampleID)

        Dim oSQLQuery As String = " SELECT * FROM tbl_Samples "
        oSQLQuery += " WHERE (SampleID = @SampleID) "

        oSQLCommand.CommandText = oSQLQuery
        oSQLCommand.CommandType = CommandType.Text
        oSQLCommand.Connection = oSQL

        Try
            'OPEN CONNECTIONN
            oSQL.Open()
            'DATA ADAPTER STUFF
            Dim oDataAdapter As New SqlDataAdapter

            oDataAdapter.SelectCommand = oSQLCommand

            ' Fill creates Tables(0) from the result schema even when no row matches, so callers
            ' can test Rows.Count.
            oDataAdapter.Fill(oData)
            ' Finally still runs before the DataSet reaches the caller, so the connection is
            ' closed on return.
            Return oData

        Catch ex As Exception
            ' Throw without an operand rethrows the same exception with its stack trace, after
            ' Finally has closed the connection.
            Throw

        Finally
            oSQL.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns samples in the given Completed state whose EntityKey equals either the entity key or
    ''' the customer number as text. Errors are thrown on to the caller.
    ''' </summary>
    Public Function GetAllSample(ByVal EntityKey As String, ByVal CustomerID As Integer, ByVal Completed As String) As DataSet
        Dim oData As New DataSet
        'DATABASECONNECTION
        Dim oSQL As SqlConnection = New SqlConnection
        oSQL.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        'SELECTCOMMAND
        Dim oSQLCommand As New SqlCommand
        'PARAMETERS
        oSQLCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' The number is converted to text so it can be compared with the string EntityKey column:
        ' CustomerID 1057 is sent as '1057' and matches rows whose EntityKey is exactly that text.
        oSQLCommand.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)
        ' Completed is matched as stored text, so the caller must pass the exact value the column
        ' holds.
        oSQLCommand.Parameters.AddWithValue("@Completed", Completed)

        Dim oSQLQuery As String = " SELECT * FROM tbl_Samples "
        ' The outer parentheses matter: AND binds tighter than OR, so without them rows matching
        ' @EntityKey would come back whatever their Completed value.
        oSQLQuery += " WHERE ((EntityKey = @EntityKey) OR (EntityKey = @CustomerID)) AND (Completed = @Completed) "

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



End Class
