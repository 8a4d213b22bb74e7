' Stores and reads rows of six SQL Server tables (tbl_KPI, tbl_TrafficLights, tbl_BatteryLimits,
' tbl_Brickwallings, tbl_KAM and tbl_Documents) through parameterized ADO.NET commands. Each
' method makes its own connection from the CydanexConnectionString setting, opens it inside a Try
' and closes it in Finally, so no connection or other state is shared between calls. Insert
' methods run the INSERT and a SELECT SCOPE_IDENTITY() as one batch and return the new identity as
' text. Update methods return the text "True". Both kinds return the exception message instead
' when anything in the Try fails. Get methods fill a DataSet from SELECT * and let exceptions
' reach the caller.
Imports System.Web.Configuration
Public Class Correspondence

    ' INSERT KPI WITH TABLE KPI
    Public Function InsertKPI(EntityKey As String, DocumentID As String, CustomerName As String, Email As String, DateCreated As Date, Originator As String) As String
        ' ReturnID carries either the new identity or an exception message, and both reach the
        ' caller as the same String. Only a numeric value means a row was written; for example, a
        ' new identity of 57 comes back as "57".
        Dim ReturnID As String = ""
        ' dsData receives the batch's only result set. The INSERT produces none, so table 0 will
        ' hold the single row of the SELECT SCOPE_IDENTITY() that follows it.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        ' The connection string is read before the Try. If the CydanexConnectionString entry is
        ' missing, the lookup gives Nothing and ToString throws a NullReferenceException to the
        ' caller. That error is not turned into a returned message.
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' Every value is bound as a parameter rather than joined into the SQL text, so quotes in
        ' names or emails reach the columns unchanged. AddWithValue infers the SQL type from the
        ' .NET value: strings become nvarchar sized to the value and the Date becomes datetime. A
        ' Nothing string leaves its parameter unsupplied, and the batch then fails in the Try.
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        MyCmd.Parameters.AddWithValue("@Email", Email)
        ' Because DateCreated is inferred as datetime, a Date earlier than 1753, such as an unset
        ' Date of 1 January year 1, is rejected as out of range when the command runs. That error
        ' is caught below, so the caller gets its message in place of an id.
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@Originator", Originator)

        Dim strSql As String = ""
        strSql += " INSERT INTO tbl_KPI "
        strSql += " (EntityKey, DocumentID, CustomerName, Email, DateCreated, Originator) "
        strSql += " VALUES "
        strSql += " (@EntityKey, @DocumentID, @CustomerName, @Email, @DateCreated, @Originator) "

        ' SCOPE_IDENTITY() runs in the same batch and scope as the INSERT, so it reports this
        ' insert's identity and not one made by a trigger or by another connection at the same
        ' moment. The alias ReturnId names the column read back after Fill.
        strSql += "  SELECT SCOPE_IDENTITY() as ReturnId"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        ' The connection is still closed at this point. It is opened only inside the Try, so a
        ' failure to open is caught and reported like any other error.
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            ' Fill runs the whole batch through a data reader and turns the first result set it
            ' meets into table 0. It leaves the connection open because it was already open, which
            ' is why Finally must close it.
            MyDA.Fill(dsData)
            ' The alias is ReturnId but the lookup asks for ReturnID. DataTable column lookup
            ' falls back to a case-insensitive match, so the column is still found. SCOPE_IDENTITY
            ' yields a decimal, and ToString gives its plain digits, so 57 becomes "57".
            ReturnID = dsData.Tables(0).Rows(0)("ReturnID").ToString()
        Catch ex As Exception
            ' A failure from Open, from the batch or from the row lookup ends here. When the
            ' INSERT itself is rejected, no row is written and execution never reaches the
            ' identity lookup. The caller receives message text and no exception.
            ReturnID = ex.Message
        Finally
            ' Close runs on success and failure alike. On a connection that never opened it does
            ' nothing, so a failed Open does not raise a second error here.
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' UPDATE KPI WITH TABLE KPI
    Public Function UpdateKPI(KPIID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Email As String, DateCreated As Date, Originator As String) As String
        ' ReturnID ends as "True" after the command runs, or as the exception message when it
        ' fails. Callers therefore compare strings rather than reading a Boolean.
        Dim ReturnID As String = ""
        ' Fill is used only to run the command. The UPDATE returns no result set, so dsData
        ' finishes with no tables and is never read.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        MyCmd.Parameters.AddWithValue("@Email", Email)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@Originator", Originator)
        ' KPIID is added last. SqlClient links parameters to the SQL by name, so the order of the
        ' Add calls does not need to follow the order in the statement.
        MyCmd.Parameters.AddWithValue("@KPIID", KPIID)

        Dim strSql As String = ""
        strSql += " UPDATE tbl_KPI "
        ' Every column except the key is overwritten. A caller changing a single field must pass
        ' the current values of all the others, for example as read back through GetSpecKPI, or
        ' those columns are replaced too.
        strSql += " SET EntityKey = @EntityKey, DocumentID = @DocumentID, CustomerName = @CustomerName, Email = @Email, DateCreated = @DateCreated, Originator = @Originator "

        ' The key parameter selects the row to change. An id with no matching row updates nothing
        ' and raises no error.
        strSql += " WHERE (KPIID = @KPIID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' Assigning True to a String stores "True". The count of changed rows is not read, so
            ' an unmatched KPIID also returns "True".
            ReturnID = True
        Catch ex As Exception
            ' Errors such as a DateCreated before 1753 or a Nothing string argument arrive here.
            ' Their message becomes the return value, so the caller sees text other than "True".
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' GET SPEC KPI WITH TABLE KPI
    Public Function GetSpecKPI(KPIID As Integer) As DataSet
        ' Returns a DataSet whose first table holds the tbl_KPI rows with this KPIID. An id with
        ' no row gives a table with columns but no rows. If opening or querying throws, the
        ' exception is thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' KPIID is an Integer, so this parameter binds as int and always has a value. The string
        ' parameters of the list methods fail when Nothing; this one cannot.
        MyCmd.Parameters.AddWithValue("@KPIID", KPIID)

        Dim strSql As String = ""
        ' SELECT * returns every column of the table, so the DataSet's columns follow the table's
        ' current schema. A column added to tbl_KPI appears in the result without changes here.
        strSql += " SELECT * FROM tbl_KPI "

        strSql += " WHERE (KPIID = @KPIID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' Returning from inside the Try still runs Finally before control leaves. The
            ' connection is therefore closed by the time the caller holds the DataSet, which keeps
            ' its rows without it.
            Return dsData
        Catch ex As Exception
            ' Throw with no operand rethrows the same exception with its original stack trace.
            ' Finally still closes the connection on the way out.
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

    ' GET ALL KPI WITH TABLE KPI
    Public Function GetAllKPI(EntityKey As String, CustomerID As String) As DataSet
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' A Nothing argument leaves the parameter without a value, and SqlClient rejects it as not
        ' supplied. That exception is thrown on to the caller below.
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' CustomerID is compared with the EntityKey column, not with a customer column. It only
        ' finds rows whose EntityKey holds that same value.
        MyCmd.Parameters.AddWithValue("@CustomerID", CustomerID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_KPI "

        ' The OR returns rows stored under either key in one table. A row is listed once even when
        ' it meets both tests, as it does when both arguments are equal. Example: EntityKey "A"
        ' and CustomerID "B" against rows keyed A, A, B and C gives three rows.
        strSql += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID)"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The rows come back disconnected. Edits a caller makes to the returned table are not
            ' written to tbl_KPI, since the adapter has no update command.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

#Region "CRUD TRAFFIC LIGHT EVALUATION TABLE"
    ' INSERT TRAFFIC LIGHT WITH TABLE TRAFFIC LIGHT EVALUATION
    Public Function InsertTrafficLight(EntityKey As String, DocumentID As String, EvaluationDoneBy As String, NextSession As Date, DateCreated As Date, UpdatedBy As String, Originator As String, OverallLight As String,
                                       Red1 As Boolean, Red2 As Boolean, Red3 As Boolean, Red4 As Boolean, Red5 As Boolean, Red6 As Boolean, Red7 As Boolean, Red8 As Boolean, Red9 As Boolean, Red10 As Boolean, Red11 As Boolean, Red12 As Boolean, Red13 As Boolean,
                                       Amber1 As Boolean, Amber2 As Boolean, Amber3 As Boolean, Amber4 As Boolean, Amber5 As Boolean, Amber6 As Boolean, Amber7 As Boolean, Amber8 As Boolean, Amber9 As Boolean, Amber10 As Boolean, Amber11 As Boolean, Amber12 As Boolean, Amber13 As Boolean, Amber14 As Boolean, Amber15 As Boolean, Amber16 As Boolean, Amber17 As Boolean, Amber18 As Boolean, Amber19 As Boolean, Amber20 As Boolean, Amber21 As Boolean, Amber22 As Boolean, Amber23 As Boolean, Amber24 As Boolean, Amber25 As Boolean, Amber26 As Boolean, Amber27 As Boolean, Amber28 As Boolean, Amber29 As Boolean, Amber30 As Boolean,
                                       Green1 As Boolean, Green2 As Boolean, Green3 As Boolean, Green4 As Boolean, Green5 As Boolean, Green6 As Boolean, Green7 As Boolean, Green8 As Boolean, Green9 As Boolean, Green10 As Boolean, Green11 As Boolean, Green12 As Boolean, Green13 As Boolean, Green14 As Boolean, Green15 As Boolean, Green16 As Boolean, Green17 As Boolean, Green18 As Boolean, Green19 As Boolean, Green20 As Boolean, Green21 As Boolean) As String
        ' The signature carries 72 values: eight descriptive ones and 64 Boolean flags (13 Red, 30
        ' Amber and 21 Green). The result is the new tbl_TrafficLights identity as text, or an
        ' exception message.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@EvaluationDoneBy", EvaluationDoneBy)
        MyCmd.Parameters.AddWithValue("@NextSession", NextSession)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@UpdatedBy", UpdatedBy)
        MyCmd.Parameters.AddWithValue("@Originator", Originator)
        ' OverallLight is stored exactly as given. It is not derived from the flags below, so
        ' nothing here keeps it consistent with them.
        MyCmd.Parameters.AddWithValue("@OverallLight", OverallLight)
        ' Each Boolean binds as bit, with True stored as 1 and False as 0. A name used in the SQL
        ' but never added here makes the batch fail with a must-declare error, while an added name
        ' that the SQL never uses is ignored. Each @RedN, @AmberN and @GreenN below therefore
        ' needs one line here.
        MyCmd.Parameters.AddWithValue("@Red1", Red1)
        MyCmd.Parameters.AddWithValue("@Red2", Red2)
        MyCmd.Parameters.AddWithValue("@Red3", Red3)
        MyCmd.Parameters.AddWithValue("@Red4", Red4)
        MyCmd.Parameters.AddWithValue("@Red5", Red5)
        MyCmd.Parameters.AddWithValue("@Red6", Red6)
        MyCmd.Parameters.AddWithValue("@Red7", Red7)
        MyCmd.Parameters.AddWithValue("@Red8", Red8)
        MyCmd.Parameters.AddWithValue("@Red9", Red9)
        MyCmd.Parameters.AddWithValue("@Red10", Red10)
        MyCmd.Parameters.AddWithValue("@Red11", Red11)
        MyCmd.Parameters.AddWithValue("@Red12", Red12)
        MyCmd.Parameters.AddWithValue("@Red13", Red13)
        MyCmd.Parameters.AddWithValue("@Amber1", Amber1)
        MyCmd.Parameters.AddWithValue("@Amber2", Amber2)
        MyCmd.Parameters.AddWithValue("@Amber3", Amber3)
        MyCmd.Parameters.AddWithValue("@Amber4", Amber4)
        MyCmd.Parameters.AddWithValue("@Amber5", Amber5)
        MyCmd.Parameters.AddWithValue("@Amber6", Amber6)
        MyCmd.Parameters.AddWithValue("@Amber7", Amber7)
        MyCmd.Parameters.AddWithValue("@Amber8", Amber8)
        MyCmd.Parameters.AddWithValue("@Amber9", Amber9)
        MyCmd.Parameters.AddWithValue("@Amber10", Amber10)
        MyCmd.Parameters.AddWithValue("@Amber11", Amber11)
        MyCmd.Parameters.AddWithValue("@Amber12", Amber12)
        MyCmd.Parameters.AddWithValue("@Amber13", Amber13)
        MyCmd.Parameters.AddWithValue("@Amber14", Amber14)
        MyCmd.Parameters.AddWithValue("@Amber15", Amber15)
        MyCmd.Parameters.AddWithValue("@Amber16", Amber16)
        MyCmd.Parameters.AddWithValue("@Amber17", Amber17)
        MyCmd.Parameters.AddWithValue("@Amber18", Amber18)
        MyCmd.Parameters.AddWithValue("@Amber19", Amber19)
        MyCmd.Parameters.AddWithValue("@Amber20", Amber20)
        MyCmd.Parameters.AddWithValue("@Amber21", Amber21)
        MyCmd.Parameters.AddWithValue("@Amber22", Amber22)
        MyCmd.Parameters.AddWithValue("@Amber23", Amber23)
        MyCmd.Parameters.AddWithValue("@Amber24", Amber24)
        MyCmd.Parameters.AddWithValue("@Amber25", Amber25)
        MyCmd.Parameters.AddWithValue("@Amber26", Amber26)
        MyCmd.Parameters.AddWithValue("@Amber27", Amber27)
        MyCmd.Parameters.AddWithValue("@Amber28", Amber28)
        MyCmd.Parameters.AddWithValue("@Amber29", Amber29)
        MyCmd.Parameters.AddWithValue("@Amber30", Amber30)
        MyCmd.Parameters.AddWithValue("@Green1", Green1)
        MyCmd.Parameters.AddWithValue("@Green2", Green2)
        MyCmd.Parameters.AddWithValue("@Green3", Green3)
        MyCmd.Parameters.AddWithValue("@Green4", Green4)
        MyCmd.Parameters.AddWithValue("@Green5", Green5)
        MyCmd.Parameters.AddWithValue("@Green6", Green6)
        MyCmd.Parameters.AddWithValue("@Green7", Green7)
        MyCmd.Parameters.AddWithValue("@Green8", Green8)
        MyCmd.Parameters.AddWithValue("@Green9", Green9)
        MyCmd.Parameters.AddWithValue("@Green10", Green10)
        MyCmd.Parameters.AddWithValue("@Green11", Green11)
        MyCmd.Parameters.AddWithValue("@Green12", Green12)
        MyCmd.Parameters.AddWithValue("@Green13", Green13)
        MyCmd.Parameters.AddWithValue("@Green14", Green14)
        MyCmd.Parameters.AddWithValue("@Green15", Green15)
        MyCmd.Parameters.AddWithValue("@Green16", Green16)
        MyCmd.Parameters.AddWithValue("@Green17", Green17)
        MyCmd.Parameters.AddWithValue("@Green18", Green18)
        MyCmd.Parameters.AddWithValue("@Green19", Green19)
        MyCmd.Parameters.AddWithValue("@Green20", Green20)
        MyCmd.Parameters.AddWithValue("@Green21", Green21)

        Dim strSql As String = ""
        strSql += " INSERT INTO tbl_TrafficLights "
        ' The column list and the VALUES list below are matched by position, not by name, so each
        ' change must be made in both lists in the same place. Adding Amber31, for example, needs
        ' a column here, an @Amber31 in VALUES and a parameter above. A count mismatch makes the
        ' INSERT fail.
        strSql += " (EntityKey, DocumentID, EvaluationDoneBy, NextSession, DateCreated, UpdatedBy, Originator,"
        strSql += " OverallLight,"
        strSql += " Red1, Red2, Red3, Red4, Red5, Red6, Red7, Red8, Red9, Red10, Red11, Red12, Red13,"
        ' Amber and Green columns share this one string, and the VALUES string below is laid out
        ' the same way, which keeps the two lists easy to compare.
        strSql += " Amber1, Amber2, Amber3, Amber4, Amber5, Amber6, Amber7, Amber8, Amber9, Amber10, Amber11, Amber12, Amber13, Amber14, Amber15, Amber16, Amber17, Amber18, Amber19, Amber20, Amber21, Amber22, Amber23, Amber24, Amber25, Amber26, Amber27, Amber28, Amber29, Amber30, Green1, Green2, Green3, Green4, Green5, Green6, Green7, Green8, Green9, Green10, Green11, Green12, Green13, Green14, Green15, Green16, Green17, Green18, Green19, Green20, Green21) "
        strSql += " VALUES "
        strSql += " (@EntityKey, @DocumentID, @EvaluationDoneBy, @NextSession, @DateCreated, @UpdatedBy, @Originator,"
        strSql += " @OverallLight,"
        strSql += " @Red1, @Red2, @Red3, @Red4, @Red5, @Red6, @Red7, @Red8, @Red9, @Red10, @Red11, @Red12, @Red13,"
        strSql += " @Amber1, @Amber2, @Amber3, @Amber4, @Amber5, @Amber6, @Amber7, @Amber8, @Amber9, @Amber10, @Amber11, @Amber12, @Amber13, @Amber14, @Amber15, @Amber16, @Amber17, @Amber18, @Amber19, @Amber20, @Amber21, @Amber22, @Amber23, @Amber24, @Amber25, @Amber26, @Amber27, @Amber28, @Amber29, @Amber30, @Green1, @Green2, @Green3, @Green4, @Green5, @Green6, @Green7, @Green8, @Green9, @Green10, @Green11, @Green12, @Green13, @Green14, @Green15, @Green16, @Green17, @Green18, @Green19, @Green20, @Green21) "

        ' The identity query follows the INSERT in the same command text. Its single row is the
        ' only result set, and it is read as row 0 of table 0 below.
        strSql += "  SELECT SCOPE_IDENTITY() as ReturnId"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The flag values play no part in the result. Only the identity of the inserted row is
            ' returned, e.g. "57".
            ReturnID = dsData.Tables(0).Rows(0)("ReturnID").ToString()
        Catch ex As Exception
            ' A Nothing EntityKey or other string, or a date before 1753, surfaces here as message
            ' text instead of an id.
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function
    ' GET SPEC TRAFFIC LIGHT WITH TABLE TRAFFIC LIGHT EVALUATION
    Public Function GetSpecTrafficLight(TrafficID As Integer) As DataSet
        ' Returns the tbl_TrafficLights rows with this TrafficID in the first table of the
        ' DataSet. An unmatched id gives an empty table. Any exception is thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' TrafficID binds as int. The flag columns written by InsertTrafficLight come back under
        ' the same names the insert used, because SELECT * copies the column names into the
        ' DataTable.
        MyCmd.Parameters.AddWithValue("@TrafficID", TrafficID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_TrafficLights "

        strSql += " WHERE (TrafficID = @TrafficID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The DataSet is returned after Fill, with its single table under the default name
            ' that Fill gives. Callers read the row as Tables(0).Rows(0) when one exists.
            Return dsData
        Catch ex As Exception
            ' The exception passes to the caller unchanged. Unlike the insert methods, this method
            ' never turns a failure into a return value.
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

    ' GET ALL TRAFFIC LIGHT WITH TABLE TRAFFIC LIGHT EVALUATION
    Public Function GetAllTrafficLight(EntityKey As String, CustomerID As String) As DataSet
        ' Matches rows whose EntityKey equals either argument. A Nothing argument, or any database
        ' error, is thrown on to the caller as an exception.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' Both arguments bind as nvarchar parameters. A value containing quotes or SQL text is
        ' compared literally and cannot change the statement.
        MyCmd.Parameters.AddWithValue("@CustomerID", CustomerID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_TrafficLights "

        ' Each row of tbl_TrafficLights is tested against both keys, and the matches from either
        ' side are merged into one table with no fixed order, since the SELECT has no ORDER BY.
        strSql += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' All flag columns arrive for every matched row. The table can grow large when many
            ' evaluations share a key, since nothing limits the row count.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function
#End Region

#Region "CRUD BATTERY LIMIT TABLE"

    ' INSERT BATTERY LIMIT WITH TABLE BATTERY LIMIT
    Public Function InsertBatteryLimit(EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, Originator As String) As String
        ' The return value is the new tbl_BatteryLimits identity as text, or the exception message
        ' when opening or inserting fails.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' The six values are bound by name. Description is an ordinary string, inferred as
        ' nvarchar sized to its own length, so a long text gives a long parameter.
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        MyCmd.Parameters.AddWithValue("@Description", Description)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@Originator", Originator)

        Dim strSql As String = ""
        strSql += " INSERT INTO tbl_BatteryLimits "
        ' The column list and the VALUES list below pair up by position. Adding a column means
        ' adding it at the same place in both and adding its parameter above.
        strSql += " (EntityKey, DocumentID, CustomerName, Description, DateCreated, Originator) "
        strSql += " VALUES "
        strSql += " (@EntityKey, @DocumentID, @CustomerName, @Description, @DateCreated, @Originator) "

        ' The identity query runs in the same batch as the INSERT, so it reports the identity of
        ' this insert and not one from another session.
        strSql += "  SELECT SCOPE_IDENTITY() as ReturnId"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The decimal identity is turned into its digits; for example, a new BatteryID of 12
            ' would come back as "12". The lookup reaches ReturnId through the case-insensitive
            ' column match.
            ReturnID = dsData.Tables(0).Rows(0)("ReturnID").ToString()
        Catch ex As Exception
            ' Message text and id share the return value. Callers that parse it as a number get a
            ' conversion failure when an error message comes back instead.
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' UPDATE BATTERY LIMIT WITH TABLE BATTERY LIMIT
    Public Function UpdateBatteryLimit(BatteryID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, Originator As String) As String
        ' Success is reported as the text "True" and failure as the exception message. No row
        ' count is returned.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' BatteryID is added first here but last in the SQL. The binding is by name, so the order
        ' of these Add calls has no effect.
        MyCmd.Parameters.AddWithValue("@BatteryID", BatteryID)
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        MyCmd.Parameters.AddWithValue("@Description", Description)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@Originator", Originator)

        Dim strSql As String = ""
        strSql += " UPDATE tbl_BatteryLimits "
        ' The SET list overwrites all six non-key columns, so values a caller leaves unchanged
        ' must still be passed in, or they are replaced by whatever is supplied.
        strSql += " SET EntityKey = @EntityKey, DocumentID = @DocumentID, CustomerName = @CustomerName, Description = @Description, DateCreated = @DateCreated, Originator = @Originator "

        ' The WHERE limits the change to one BatteryID. An id not in the table leaves every row as
        ' it was and still counts as success.
        strSql += " WHERE (BatteryID = @BatteryID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The String receives "True" by conversion from the Boolean literal. The number of
            ' updated rows is never checked.
            ReturnID = True
        Catch ex As Exception
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' GET SPEC BATTERY LIMIT WITH TABLE BATTERY LIMIT
    Public Function GetSpecBatteryLimit(BatteryID As Integer) As DataSet
        ' An unmatched BatteryID gives a table with no rows. A failure to open or query is thrown
        ' on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' BatteryID is an Integer and always binds as int. Zero is sent like any other value and
        ' simply matches whatever row has that key, if any.
        MyCmd.Parameters.AddWithValue("@BatteryID", BatteryID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_BatteryLimits "

        strSql += " WHERE (BatteryID = @BatteryID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' Finally runs before the DataSet reaches the caller, so the connection is closed
            ' whether the result has rows or not.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

    ' GET ALL BATTERY LIMIT WITH TABLE BATTERY LIMIT
    Public Function GetAllBatteryLimit(EntityKey As String, CustomerID As String) As DataSet
        ' Both arguments are compared with EntityKey, so rows stored under either key are returned
        ' together. Errors, including a Nothing argument, are thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@CustomerID", CustomerID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_BatteryLimits "

        ' The two OR tests are on the same column. Passing the same value twice gives the same
        ' rows as passing it once.
        strSql += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The table is disconnected from the database. Later edits to it are not saved by this
            ' class.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function
#End Region

#Region "CRUD BRICKWALLING TABLE"

    ' INSERT BRICKWALLING WITH TABLE BRICKWALLING
    Public Function InsertBrickwalling(EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DoneBy As String, DateCreated As Date, UpdatedBy As String,
                                       ScoreNow1 As Integer, ScoreNow2 As Integer, ScoreNow3 As Integer, ScoreNow4 As Integer, ScoreNow5 As Integer, ScoreNow6 As Integer, ScoreNow7 As Integer, ScoreNow8 As Integer, ScoreNow9 As Integer, ScoreNow10 As Integer, ScoreNow11 As Integer, ScoreNow12 As Integer, ScoreNow13 As Integer, ScoreNow14 As Integer, ScoreNow15 As Integer, ScoreNow16 As Integer, ScoreNow17 As Integer, ScoreNow18 As Integer, ScoreNow19 As Integer, ScoreNow20 As Integer, ScoreNow21 As Integer, ScoreNow22 As Integer, ScoreNow23 As Integer, ScoreNow24 As Integer, ScoreNow25 As Integer,
                                       ScoreAim1 As Integer, ScoreAim2 As Integer, ScoreAim3 As Integer, ScoreAim4 As Integer, ScoreAim5 As Integer, ScoreAim6 As Integer, ScoreAim7 As Integer, ScoreAim8 As Integer, ScoreAim9 As Integer, ScoreAim10 As Integer, ScoreAim11 As Integer, ScoreAim12 As Integer, ScoreAim13 As Integer, ScoreAim14 As Integer, ScoreAim15 As Integer, ScoreAim16 As Integer, ScoreAim17 As Integer, ScoreAim18 As Integer, ScoreAim19 As Integer, ScoreAim20 As Integer, ScoreAim21 As Integer, ScoreAim22 As Integer, ScoreAim23 As Integer, ScoreAim24 As Integer, ScoreAim25 As Integer,
                                       ScoreAim2M1 As Integer, ScoreAim2M2 As Integer, ScoreAim2M3 As Integer, ScoreAim2M4 As Integer, ScoreAim2M5 As Integer, ScoreAim2M6 As Integer, ScoreAim2M7 As Integer, ScoreAim2M8 As Integer, ScoreAim2M9 As Integer, ScoreAim2M10 As Integer, ScoreAim2M11 As Integer, ScoreAim2M12 As Integer, ScoreAim2M13 As Integer, ScoreAim2M14 As Integer, ScoreAim2M15 As Integer, ScoreAim2M16 As Integer, ScoreAim2M17 As Integer, ScoreAim2M18 As Integer, ScoreAim2M19 As Integer, ScoreAim2M20 As Integer, ScoreAim2M21 As Integer, ScoreAim2M22 As Integer, ScoreAim2M23 As Integer, ScoreAim2M24 As Integer, ScoreAim2M25 As Integer) As String
        ' The signature carries 82 values: seven descriptive ones and 75 Integer scores in three
        ' groups of 25 (ScoreNow, ScoreAim and ScoreAim2M). Integers cannot be Nothing, so an
        ' unset score arrives as 0, not NULL.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        MyCmd.Parameters.AddWithValue("@Description", Description)
        MyCmd.Parameters.AddWithValue("@DoneBy", DoneBy)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@UpdatedBy", UpdatedBy)
        MyCmd.Parameters.AddWithValue("@ScoreNow1", ScoreNow1)
        MyCmd.Parameters.AddWithValue("@ScoreNow2", ScoreNow2)
        MyCmd.Parameters.AddWithValue("@ScoreNow3", ScoreNow3)
        MyCmd.Parameters.AddWithValue("@ScoreNow4", ScoreNow4)
        MyCmd.Parameters.AddWithValue("@ScoreNow5", ScoreNow5)
        MyCmd.Parameters.AddWithValue("@ScoreNow6", ScoreNow6)
        MyCmd.Parameters.AddWithValue("@ScoreNow7", ScoreNow7)
        MyCmd.Parameters.AddWithValue("@ScoreNow8", ScoreNow8)
        MyCmd.Parameters.AddWithValue("@ScoreNow9", ScoreNow9)
        MyCmd.Parameters.AddWithValue("@ScoreNow10", ScoreNow10)
        MyCmd.Parameters.AddWithValue("@ScoreNow11", ScoreNow11)
        MyCmd.Parameters.AddWithValue("@ScoreNow12", ScoreNow12)
        MyCmd.Parameters.AddWithValue("@ScoreNow13", ScoreNow13)
        MyCmd.Parameters.AddWithValue("@ScoreNow14", ScoreNow14)
        MyCmd.Parameters.AddWithValue("@ScoreNow15", ScoreNow15)
        MyCmd.Parameters.AddWithValue("@ScoreNow16", ScoreNow16)
        MyCmd.Parameters.AddWithValue("@ScoreNow17", ScoreNow17)
        MyCmd.Parameters.AddWithValue("@ScoreNow18", ScoreNow18)
        MyCmd.Parameters.AddWithValue("@ScoreNow19", ScoreNow19)
        MyCmd.Parameters.AddWithValue("@ScoreNow20", ScoreNow20)
        MyCmd.Parameters.AddWithValue("@ScoreNow21", ScoreNow21)
        MyCmd.Parameters.AddWithValue("@ScoreNow22", ScoreNow22)
        MyCmd.Parameters.AddWithValue("@ScoreNow23", ScoreNow23)
        MyCmd.Parameters.AddWithValue("@ScoreNow24", ScoreNow24)
        MyCmd.Parameters.AddWithValue("@ScoreNow25", ScoreNow25)
        ' The arguments ScoreAim1 to ScoreAim25 are bound to @ScoreAim1M1 to @ScoreAim1M25. The
        ' argument ScoreAim2 therefore lands in column ScoreAim1M2, not in any ScoreAim2M column.
        ' The third group keeps matching names, with ScoreAim2M1 going to @ScoreAim2M1.
        MyCmd.Parameters.AddWithValue("@ScoreAim1M1", ScoreAim1)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M2", ScoreAim2)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M3", ScoreAim3)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M4", ScoreAim4)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M5", ScoreAim5)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M6", ScoreAim6)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M7", ScoreAim7)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M8", ScoreAim8)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M9", ScoreAim9)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M10", ScoreAim10)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M11", ScoreAim11)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M12", ScoreAim12)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M13", ScoreAim13)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M14", ScoreAim14)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M15", ScoreAim15)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M16", ScoreAim16)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M17", ScoreAim17)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M18", ScoreAim18)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M19", ScoreAim19)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M20", ScoreAim20)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M21", ScoreAim21)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M22", ScoreAim22)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M23", ScoreAim23)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M24", ScoreAim24)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M25", ScoreAim25)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M1", ScoreAim2M1)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M2", ScoreAim2M2)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M3", ScoreAim2M3)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M4", ScoreAim2M4)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M5", ScoreAim2M5)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M6", ScoreAim2M6)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M7", ScoreAim2M7)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M8", ScoreAim2M8)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M9", ScoreAim2M9)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M10", ScoreAim2M10)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M11", ScoreAim2M11)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M12", ScoreAim2M12)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M13", ScoreAim2M13)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M14", ScoreAim2M14)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M15", ScoreAim2M15)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M16", ScoreAim2M16)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M17", ScoreAim2M17)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M18", ScoreAim2M18)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M19", ScoreAim2M19)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M20", ScoreAim2M20)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M21", ScoreAim2M21)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M22", ScoreAim2M22)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M23", ScoreAim2M23)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M24", ScoreAim2M24)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M25", ScoreAim2M25)

        Dim strSql As String = ""
        strSql += " INSERT INTO tbl_Brickwallings "
        ' This list puts DateCreated before DoneBy, while the signature lists DoneBy first. The
        ' VALUES list below uses the same order as this list, and the parameters are bound by
        ' name, so each value still reaches its own column.
        strSql += " (EntityKey, DocumentID, CustomerName, Description, DateCreated, DoneBy, UpdatedBy, ScoreNow1, ScoreNow2, ScoreNow3, ScoreNow4, ScoreNow5, ScoreNow6, ScoreNow7, ScoreNow8, ScoreNow9, ScoreNow10, ScoreNow11, ScoreNow12, ScoreNow13, ScoreNow14, ScoreNow15, ScoreNow16, ScoreNow17, ScoreNow18, ScoreNow19, ScoreNow20, ScoreNow21, ScoreNow22, ScoreNow23, ScoreNow24, ScoreNow25,"
        strSql += " ScoreAim1M1, ScoreAim1M2, ScoreAim1M3, ScoreAim1M4, ScoreAim1M5, ScoreAim1M6, ScoreAim1M7, ScoreAim1M8, ScoreAim1M9, ScoreAim1M10, ScoreAim1M11, ScoreAim1M12, ScoreAim1M13, ScoreAim1M14, ScoreAim1M15, ScoreAim1M16, ScoreAim1M17, ScoreAim1M18, ScoreAim1M19, ScoreAim1M20, ScoreAim1M21, ScoreAim1M22, ScoreAim1M23, ScoreAim1M24, ScoreAim1M25,"
        strSql += " ScoreAim2M1, ScoreAim2M2, ScoreAim2M3, ScoreAim2M4, ScoreAim2M5, ScoreAim2M6, ScoreAim2M7, ScoreAim2M8, ScoreAim2M9, ScoreAim2M10, ScoreAim2M11, ScoreAim2M12, ScoreAim2M13, ScoreAim2M14, ScoreAim2M15, ScoreAim2M16, ScoreAim2M17, ScoreAim2M18, ScoreAim2M19, ScoreAim2M20, ScoreAim2M21, ScoreAim2M22, ScoreAim2M23, ScoreAim2M24, ScoreAim2M25) "
        strSql += " VALUES "
        ' Position N here pairs with column N in the list above. The three score groups must stay
        ' in the same order in both.
        strSql += " (@EntityKey, @DocumentID, @CustomerName, @Description, @DateCreated, @DoneBy, @UpdatedBy, @ScoreNow1, @ScoreNow2, @ScoreNow3, @ScoreNow4, @ScoreNow5, @ScoreNow6, @ScoreNow7, @ScoreNow8, @ScoreNow9, @ScoreNow10, @ScoreNow11, @ScoreNow12, @ScoreNow13, @ScoreNow14, @ScoreNow15, @ScoreNow16, @ScoreNow17, @ScoreNow18, @ScoreNow19, @ScoreNow20, @ScoreNow21, @ScoreNow22, @ScoreNow23, @ScoreNow24, @ScoreNow25,"
        strSql += " @ScoreAim1M1, @ScoreAim1M2, @ScoreAim1M3, @ScoreAim1M4, @ScoreAim1M5, @ScoreAim1M6, @ScoreAim1M7, @ScoreAim1M8, @ScoreAim1M9, @ScoreAim1M10, @ScoreAim1M11, @ScoreAim1M12, @ScoreAim1M13, @ScoreAim1M14, @ScoreAim1M15, @ScoreAim1M16, @ScoreAim1M17, @ScoreAim1M18, @ScoreAim1M19, @ScoreAim1M20, @ScoreAim1M21, @ScoreAim1M22, @ScoreAim1M23, @ScoreAim1M24, @ScoreAim1M25,"
        strSql += " @ScoreAim2M1, @ScoreAim2M2, @ScoreAim2M3, @ScoreAim2M4, @ScoreAim2M5, @ScoreAim2M6, @ScoreAim2M7, @ScoreAim2M8, @ScoreAim2M9, @ScoreAim2M10, @ScoreAim2M11, @ScoreAim2M12, @ScoreAim2M13, @ScoreAim2M14, @ScoreAim2M15, @ScoreAim2M16, @ScoreAim2M17, @ScoreAim2M18, @ScoreAim2M19, @ScoreAim2M20, @ScoreAim2M21, @ScoreAim2M22, @ScoreAim2M23, @ScoreAim2M24, @ScoreAim2M25) "

        ' The identity query is the last statement of the batch, and its row is the only result
        ' set Fill receives.
        strSql += "  SELECT SCOPE_IDENTITY() as ReturnId"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' Only the new identity is returned; none of the 75 scores are echoed back. A caller
            ' who needs them stored must read them back through GetSpecBrickwalling.
            ReturnID = dsData.Tables(0).Rows(0)("ReturnID").ToString()
        Catch ex As Exception
            ' A score list that does not fit the table, or a rejected date, comes back here as
            ' message text instead of an id.
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' UPDATE BRICKWALLING WITH TABLE BRICKWALLING
    Public Function UpdateBrickwalling(BrickID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, Description As String, DateCreated As Date, DoneBy As String, UpdatedBy As String,
                                       ScoreNow1 As Integer, ScoreNow2 As Integer, ScoreNow3 As Integer, ScoreNow4 As Integer, ScoreNow5 As Integer, ScoreNow6 As Integer, ScoreNow7 As Integer, ScoreNow8 As Integer, ScoreNow9 As Integer, ScoreNow10 As Integer, ScoreNow11 As Integer, ScoreNow12 As Integer, ScoreNow13 As Integer, ScoreNow14 As Integer, ScoreNow15 As Integer, ScoreNow16 As Integer, ScoreNow17 As Integer, ScoreNow18 As Integer, ScoreNow19 As Integer, ScoreNow20 As Integer, ScoreNow21 As Integer, ScoreNow22 As Integer, ScoreNow23 As Integer, ScoreNow24 As Integer, ScoreNow25 As Integer,
                                       ScoreAim1 As Integer, ScoreAim2 As Integer, ScoreAim3 As Integer, ScoreAim4 As Integer, ScoreAim5 As Integer, ScoreAim6 As Integer, ScoreAim7 As Integer, ScoreAim8 As Integer, ScoreAim9 As Integer, ScoreAim10 As Integer, ScoreAim11 As Integer, ScoreAim12 As Integer, ScoreAim13 As Integer, ScoreAim14 As Integer, ScoreAim15 As Integer, ScoreAim16 As Integer, ScoreAim17 As Integer, ScoreAim18 As Integer, ScoreAim19 As Integer, ScoreAim20 As Integer, ScoreAim21 As Integer, ScoreAim22 As Integer, ScoreAim23 As Integer, ScoreAim24 As Integer, ScoreAim25 As Integer,
                                       ScoreAim2M1 As Integer, ScoreAim2M2 As Integer, ScoreAim2M3 As Integer, ScoreAim2M4 As Integer, ScoreAim2M5 As Integer, ScoreAim2M6 As Integer, ScoreAim2M7 As Integer, ScoreAim2M8 As Integer, ScoreAim2M9 As Integer, ScoreAim2M10 As Integer, ScoreAim2M11 As Integer, ScoreAim2M12 As Integer, ScoreAim2M13 As Integer, ScoreAim2M14 As Integer, ScoreAim2M15 As Integer, ScoreAim2M16 As Integer, ScoreAim2M17 As Integer, ScoreAim2M18 As Integer, ScoreAim2M19 As Integer, ScoreAim2M20 As Integer, ScoreAim2M21 As Integer, ScoreAim2M22 As Integer, ScoreAim2M23 As Integer, ScoreAim2M24 As Integer, ScoreAim2M25 As Integer) As String
        ' The signature puts DateCreated before DoneBy, the reverse of InsertBrickwalling, so
        ' positional calls to the two methods do not share one argument order. The result is
        ' "True" or an exception message.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        MyCmd.Parameters.AddWithValue("@Description", Description)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@DoneBy", DoneBy)
        MyCmd.Parameters.AddWithValue("@UpdatedBy", UpdatedBy)
        MyCmd.Parameters.AddWithValue("@ScoreNow1", ScoreNow1)
        MyCmd.Parameters.AddWithValue("@ScoreNow2", ScoreNow2)
        MyCmd.Parameters.AddWithValue("@ScoreNow3", ScoreNow3)
        MyCmd.Parameters.AddWithValue("@ScoreNow4", ScoreNow4)
        MyCmd.Parameters.AddWithValue("@ScoreNow5", ScoreNow5)
        MyCmd.Parameters.AddWithValue("@ScoreNow6", ScoreNow6)
        MyCmd.Parameters.AddWithValue("@ScoreNow7", ScoreNow7)
        MyCmd.Parameters.AddWithValue("@ScoreNow8", ScoreNow8)
        MyCmd.Parameters.AddWithValue("@ScoreNow9", ScoreNow9)
        MyCmd.Parameters.AddWithValue("@ScoreNow10", ScoreNow10)
        MyCmd.Parameters.AddWithValue("@ScoreNow11", ScoreNow11)
        MyCmd.Parameters.AddWithValue("@ScoreNow12", ScoreNow12)
        MyCmd.Parameters.AddWithValue("@ScoreNow13", ScoreNow13)
        MyCmd.Parameters.AddWithValue("@ScoreNow14", ScoreNow14)
        MyCmd.Parameters.AddWithValue("@ScoreNow15", ScoreNow15)
        MyCmd.Parameters.AddWithValue("@ScoreNow16", ScoreNow16)
        MyCmd.Parameters.AddWithValue("@ScoreNow17", ScoreNow17)
        MyCmd.Parameters.AddWithValue("@ScoreNow18", ScoreNow18)
        MyCmd.Parameters.AddWithValue("@ScoreNow19", ScoreNow19)
        MyCmd.Parameters.AddWithValue("@ScoreNow20", ScoreNow20)
        MyCmd.Parameters.AddWithValue("@ScoreNow21", ScoreNow21)
        MyCmd.Parameters.AddWithValue("@ScoreNow22", ScoreNow22)
        MyCmd.Parameters.AddWithValue("@ScoreNow23", ScoreNow23)
        MyCmd.Parameters.AddWithValue("@ScoreNow24", ScoreNow24)
        MyCmd.Parameters.AddWithValue("@ScoreNow25", ScoreNow25)
        ' As in InsertBrickwalling, the arguments ScoreAim1 to ScoreAim25 feed the ScoreAim1M
        ' columns, so the argument ScoreAim7 updates ScoreAim1M7.
        MyCmd.Parameters.AddWithValue("@ScoreAim1M1", ScoreAim1)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M2", ScoreAim2)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M3", ScoreAim3)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M4", ScoreAim4)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M5", ScoreAim5)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M6", ScoreAim6)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M7", ScoreAim7)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M8", ScoreAim8)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M9", ScoreAim9)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M10", ScoreAim10)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M11", ScoreAim11)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M12", ScoreAim12)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M13", ScoreAim13)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M14", ScoreAim14)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M15", ScoreAim15)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M16", ScoreAim16)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M17", ScoreAim17)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M18", ScoreAim18)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M19", ScoreAim19)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M20", ScoreAim20)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M21", ScoreAim21)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M22", ScoreAim22)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M23", ScoreAim23)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M24", ScoreAim24)
        MyCmd.Parameters.AddWithValue("@ScoreAim1M25", ScoreAim25)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M1", ScoreAim2M1)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M2", ScoreAim2M2)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M3", ScoreAim2M3)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M4", ScoreAim2M4)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M5", ScoreAim2M5)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M6", ScoreAim2M6)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M7", ScoreAim2M7)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M8", ScoreAim2M8)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M9", ScoreAim2M9)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M10", ScoreAim2M10)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M11", ScoreAim2M11)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M12", ScoreAim2M12)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M13", ScoreAim2M13)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M14", ScoreAim2M14)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M15", ScoreAim2M15)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M16", ScoreAim2M16)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M17", ScoreAim2M17)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M18", ScoreAim2M18)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M19", ScoreAim2M19)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M20", ScoreAim2M20)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M21", ScoreAim2M21)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M22", ScoreAim2M22)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M23", ScoreAim2M23)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M24", ScoreAim2M24)
        MyCmd.Parameters.AddWithValue("@ScoreAim2M25", ScoreAim2M25)

        ' BrickID is added after all 82 value parameters. Only its name links it to the WHERE, so
        ' where it is added makes no difference.
        MyCmd.Parameters.AddWithValue("@BrickID", BrickID)

        Dim strSql As String = ""
        strSql += " UPDATE tbl_Brickwallings "
        ' All 82 non-key columns are overwritten in one statement. To change one score, the caller
        ' must resend the other 74 and all the descriptive values.
        strSql += " SET EntityKey = @EntityKey, DocumentID = @DocumentID, CustomerName = @CustomerName, Description = @Description, DateCreated = @DateCreated, DoneBy = @DoneBy, UpdatedBy = @UpdatedBy, ScoreNow1 = @ScoreNow1, ScoreNow2 = @ScoreNow2, ScoreNow3 = @ScoreNow3, ScoreNow4 = @ScoreNow4, ScoreNow5 = @ScoreNow5, ScoreNow6 = @ScoreNow6, ScoreNow7 = @ScoreNow7, ScoreNow8 = @ScoreNow8, ScoreNow9 = @ScoreNow9, ScoreNow10 = @ScoreNow10, ScoreNow11 = @ScoreNow11, ScoreNow12 = @ScoreNow12, ScoreNow13 = @ScoreNow13, ScoreNow14 = @ScoreNow14, ScoreNow15 = @ScoreNow15, ScoreNow16 = @ScoreNow16, ScoreNow17 = @ScoreNow17, ScoreNow18 = @ScoreNow18, ScoreNow19 = @ScoreNow19, ScoreNow20 = @ScoreNow20, ScoreNow21 = @ScoreNow21, ScoreNow22 = @ScoreNow22, ScoreNow23 = @ScoreNow23, ScoreNow24 = @ScoreNow24, ScoreNow25 = @ScoreNow25,"
        strSql += " ScoreAim1M1 = @ScoreAim1M1, ScoreAim1M2 = @ScoreAim1M2, ScoreAim1M3 = @ScoreAim1M3, ScoreAim1M4 = @ScoreAim1M4, ScoreAim1M5 = @ScoreAim1M5, ScoreAim1M6 = @ScoreAim1M6, ScoreAim1M7 = @ScoreAim1M7, ScoreAim1M8 = @ScoreAim1M8, ScoreAim1M9 = @ScoreAim1M9, ScoreAim1M10 = @ScoreAim1M10, ScoreAim1M11 = @ScoreAim1M11, ScoreAim1M12 = @ScoreAim1M12, ScoreAim1M13 = @ScoreAim1M13, ScoreAim1M14 = @ScoreAim1M14, ScoreAim1M15 = @ScoreAim1M15, ScoreAim1M16 = @ScoreAim1M16, ScoreAim1M17 = @ScoreAim1M17, ScoreAim1M18 = @ScoreAim1M18, ScoreAim1M19 = @ScoreAim1M19, ScoreAim1M20 = @ScoreAim1M20, ScoreAim1M21 = @ScoreAim1M21, ScoreAim1M22 = @ScoreAim1M22, ScoreAim1M23 = @ScoreAim1M23, ScoreAim1M24 = @ScoreAim1M24, ScoreAim1M25 = @ScoreAim1M25,"
        strSql += " ScoreAim2M1 = @ScoreAim2M1, ScoreAim2M2 = @ScoreAim2M2, ScoreAim2M3 = @ScoreAim2M3, ScoreAim2M4 = @ScoreAim2M4, ScoreAim2M5 = @ScoreAim2M5, ScoreAim2M6 = @ScoreAim2M6, ScoreAim2M7 = @ScoreAim2M7, ScoreAim2M8 = @ScoreAim2M8, ScoreAim2M9 = @ScoreAim2M9, ScoreAim2M10 = @ScoreAim2M10, ScoreAim2M11 = @ScoreAim2M11, ScoreAim2M12 = @ScoreAim2M12, ScoreAim2M13 = @ScoreAim2M13, ScoreAim2M14 = @ScoreAim2M14, ScoreAim2M15 = @ScoreAim2M15, ScoreAim2M16 = @ScoreAim2M16, ScoreAim2M17 = @ScoreAim2M17, ScoreAim2M18 = @ScoreAim2M18, ScoreAim2M19 = @ScoreAim2M19, ScoreAim2M20 = @ScoreAim2M20, ScoreAim2M21 = @ScoreAim2M21, ScoreAim2M22 = @ScoreAim2M22, ScoreAim2M23 = @ScoreAim2M23, ScoreAim2M24 = @ScoreAim2M24, ScoreAim2M25 = @ScoreAim2M25 "

        ' The WHERE selects one BrickID. An unmatched id changes nothing and is not reported as a
        ' failure.
        strSql += " WHERE (BrickID = @BrickID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' "True" is returned whether or not a row matched, since the update count is not read.
            ReturnID = True
        Catch ex As Exception
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' GET SPEC BRICKWALLING WITH TABLE BRICKWALLING
    Public Function GetSpecBrickwalling(BrickID As Integer) As DataSet
        ' Returns the tbl_Brickwallings rows with this BrickID, all 75 score columns included. An
        ' unmatched id gives an empty table. Any exception is thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' BrickID binds as int. It is the same key used in the WHERE of UpdateBrickwalling, so a
        ' row read here can be passed back there after edits.
        MyCmd.Parameters.AddWithValue("@BrickID", BrickID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_Brickwallings "

        strSql += " WHERE (BrickID = @BrickID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The DataSet holds every column of the matched row, under the table's own names such
            ' as ScoreAim1M2. Those are the names to read, not the argument names of the insert.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

    ' GET ALL BRICKWALLING WITH TABLE BRICKWALLING
    Public Function GetAllBrickwalling(EntityKey As String, CustomerID As String) As DataSet
        ' Rows keyed by either argument are returned in one table. NULL keys never match, and a
        ' failure is thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' Both keys bind as nvarchar and are compared with EntityKey only. CustomerID is not
        ' matched against any separate customer column.
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@CustomerID", CustomerID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_Brickwallings "

        ' Rows under either key are merged into one table, each row listed once. With no ORDER BY,
        ' the database may return them in any order.
        strSql += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The rows include all 75 score columns for each record, so the table is wide when
            ' many rows match.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function
#End Region

#Region "CRUD KEY ACCOUNT MANAGEMENT TABLE"

    ' INSERT KEY ACCOUNT MANAGEMENT WITH TABLE KEY ACCOUNT MANAGEMENT
    Public Function InsertKAM(EntityKey As String, DocumentID As String, LifeOfMine As Integer, PriceSensitivity As Integer, PotentialTurnover As Integer, Profitability As Integer, Margins As Integer, DateCreated As Date, UpdatedBy As String) As String
        ' Unlike the other inserts, tbl_KAM takes no CustomerName or Originator. The row records
        ' UpdatedBy and five Integer ratings, and the result is the new identity as text or an
        ' exception message.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        ' The five ratings bind as int. An Integer argument cannot be Nothing, so a rating left
        ' out by a caller in VB arrives as 0 rather than NULL.
        MyCmd.Parameters.AddWithValue("@LifeOfMine", LifeOfMine)
        MyCmd.Parameters.AddWithValue("@PriceSensitivity", PriceSensitivity)
        MyCmd.Parameters.AddWithValue("@PotentialTurnover", PotentialTurnover)
        MyCmd.Parameters.AddWithValue("@Profitability", Profitability)
        MyCmd.Parameters.AddWithValue("@Margins", Margins)
        MyCmd.Parameters.AddWithValue("@UpdatedBy", UpdatedBy)

        Dim strSql As String = ""
        strSql += " INSERT INTO tbl_KAM "
        ' DateCreated sits third in this list and third in VALUES below. The two lists must stay
        ' aligned by position, since the INSERT pairs them that way.
        strSql += " (EntityKey, DocumentID, DateCreated, LifeOfMine, PriceSensitivity, PotentialTurnover, Profitability, Margins, UpdatedBy) "
        strSql += " VALUES "
        strSql += " (@EntityKey, @DocumentID, @DateCreated, @LifeOfMine, @PriceSensitivity, @PotentialTurnover, @Profitability, @Margins, @UpdatedBy) "

        ' The identity query shares the batch, and so the scope, with the INSERT above.
        strSql += "  SELECT SCOPE_IDENTITY() as ReturnId"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The identity decimal becomes its digits, such as "8" for a new row numbered 8.
            ReturnID = dsData.Tables(0).Rows(0)("ReturnID").ToString()
        Catch ex As Exception
            ' Any failure replaces the id with the message text. Callers separate the two by
            ' whether the string is a number.
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' UPDATE KEY ACCOUNT MANAGEMENT WITH TABLE KEY ACCOUNT MANAGEMENT
    Public Function UpdateKAM(KAMID As Integer, EntityKey As String, DocumentID As String, LifeOfMine As Integer, PriceSensitivity As Integer, PotentialTurnover As Integer, Profitability As Integer, Margins As Integer, DateCreated As Date, UpdatedBy As String) As String
        ' Returns "True" once the command has run, or the exception message. Nothing in the result
        ' says whether a row matched.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        MyCmd.Parameters.AddWithValue("@LifeOfMine", LifeOfMine)
        MyCmd.Parameters.AddWithValue("@PriceSensitivity", PriceSensitivity)
        MyCmd.Parameters.AddWithValue("@PotentialTurnover", PotentialTurnover)
        MyCmd.Parameters.AddWithValue("@Profitability", Profitability)
        MyCmd.Parameters.AddWithValue("@Margins", Margins)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@UpdatedBy", UpdatedBy)
        ' KAMID is added after the values. The binding is by name, so this order is free.
        MyCmd.Parameters.AddWithValue("@KAMID", KAMID)

        Dim strSql As String = ""
        strSql += " UPDATE tbl_KAM "
        ' The nine non-key columns are all set, including DateCreated and UpdatedBy. A caller
        ' keeping the old creation date must pass it back unchanged.
        strSql += " SET EntityKey = @EntityKey, DocumentID = @DocumentID,  LifeOfMine = @LifeOfMine, PriceSensitivity = @PriceSensitivity, PotentialTurnover = @PotentialTurnover, Profitability = @Profitability, Margins = @Margins, DateCreated = @DateCreated, UpdatedBy = @UpdatedBy "

        ' Only the row with this KAMID is changed. A KAMID that is not present leaves the table as
        ' it was.
        strSql += " WHERE (KAMID = @KAMID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' "True" is stored as text whatever number of rows the UPDATE touched.
            ReturnID = True
        Catch ex As Exception
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' GET SPEC KEY ACCOUNT MANAGEMENT WITH TABLE KEY ACCOUNT MANAGEMENT
    Public Function GetSpecKAM(KAMID As Integer) As DataSet
        ' An unmatched KAMID gives a table with no rows. Any exception is thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' KAMID binds as int. The rating columns come back under the names used in InsertKAM, such
        ' as LifeOfMine and Margins.
        MyCmd.Parameters.AddWithValue("@KAMID", KAMID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_KAM "

        strSql += " WHERE (KAMID = @KAMID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The connection is closed in Finally before the caller receives the DataSet.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

    ' GET ALL KEY ACCOUNT MANAGEMENT WITH TABLE KEY ACCOUNT MANAGEMENT
    Public Function GetAllKAM(EntityKey As String, CustomerID As String) As DataSet
        ' Both arguments are tested against EntityKey, so the result combines rows for either key.
        ' A Nothing argument or a database error is thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@CustomerID", CustomerID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_KAM "

        ' The two OR tests are on the same column, so rows stored under either key appear
        ' together, each once.
        strSql += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID)"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The result is disconnected. Edits to it stay in memory and are not saved by this
            ' class.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

#End Region

#Region "CRUD DOCUMENT TABLE"

    ' INSERT DOCUMENT WITH TABLE DOCUMENT
    Public Function InsertDocument(EntityKey As String, DocumentID As String, CustomerName As String, ToCustomer As String, FromCustomer As String, DocumentationType As String, SiteName As String, DateCreated As Date, DatePicked As Date, Originator As String) As String
        ' The return value is the new tbl_Documents identity as text, or the exception message
        ' when anything in the Try fails.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' The DocumentID argument is bound as @DocumentsID and feeds column DocumentsID. Further
        ' down, DatePicked is bound as @Date and feeds column Date. The SQL uses the table's
        ' names, not the argument names, so a rename must follow the SQL text.
        MyCmd.Parameters.AddWithValue("@DocumentsID", DocumentID)
        MyCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@Date", DatePicked)
        MyCmd.Parameters.AddWithValue("@Originator", Originator)
        MyCmd.Parameters.AddWithValue("@ToCustomer", ToCustomer)
        MyCmd.Parameters.AddWithValue("@FromCustomer", FromCustomer)
        MyCmd.Parameters.AddWithValue("@DocumentationType", DocumentationType)
        MyCmd.Parameters.AddWithValue("@SiteName", SiteName)

        Dim strSql As String = ""
        strSql += " INSERT INTO tbl_Documents "
        ' Column Date receives DatePicked, and DateCreated goes to its own column. Both are
        ' datetime-bound, so both need a year of 1753 or later.
        strSql += " (EntityKey, DocumentsID, CustomerName, Date, ToCustomer, FromCustomer, DocumentationType, SiteName,  DateCreated, Originator) "
        strSql += " VALUES "
        strSql += " (@EntityKey, @DocumentsID, @CustomerName, @Date, @ToCustomer, @FromCustomer, @DocumentationType, @SiteName, @DateCreated, @Originator) "

        ' The identity query returns the new row's key as the only result set.
        strSql += "  SELECT SCOPE_IDENTITY() as ReturnId"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The decimal identity becomes its digits, for example "103". ReturnId is found
            ' through the case-insensitive column match.
            ReturnID = dsData.Tables(0).Rows(0)("ReturnID").ToString()
        Catch ex As Exception
            ' A rejected date, a Nothing string or a failed connection all end here as message
            ' text in place of the id.
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' UPDATE DOCUMENT WITH TABLE DOCUMENT
    Public Function UpdateDocument(DocID As Integer, EntityKey As String, DocumentID As String, CustomerName As String, ToCustomer As String, FromCustomer As String, DocumentationType As String, SiteName As String, DateCreated As Date, DatePicked As Date, Originator As String) As String
        ' Returns "True" after the UPDATE runs, or the exception message. The count of changed
        ' rows is not reported.
        Dim ReturnID As String = ""
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' DocID is the key used in the WHERE, while the DocumentID argument is a separate value
        ' written to column DocumentsID. The two are not interchangeable.
        MyCmd.Parameters.AddWithValue("@DocID", DocID)
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@DocumentsID", DocumentID)
        MyCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        MyCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        MyCmd.Parameters.AddWithValue("@Date", DatePicked)
        MyCmd.Parameters.AddWithValue("@Originator", Originator)
        MyCmd.Parameters.AddWithValue("@ToCustomer", ToCustomer)
        MyCmd.Parameters.AddWithValue("@FromCustomer", FromCustomer)
        MyCmd.Parameters.AddWithValue("@DocumentationType", DocumentationType)
        MyCmd.Parameters.AddWithValue("@SiteName", SiteName)

        Dim strSql As String = ""
        strSql += " UPDATE tbl_Documents "
        ' All ten non-key columns are overwritten, including DateCreated and Date. Values the
        ' caller does not mean to change must be resent.
        strSql += " SET EntityKey = @EntityKey, DocumentsID = @DocumentsID, CustomerName = @CustomerName, Date = @Date, ToCustomer = @ToCustomer, FromCustomer = @FromCustomer, DocumentationType = @DocumentationType, SiteName = @SiteName, DateCreated = @DateCreated, Originator = @Originator "

        ' Only the row with this DocID changes. An unmatched DocID changes nothing and is still
        ' reported as "True".
        strSql += " WHERE (DocID = @DocID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The String is set to "True" by conversion. No check is made on how many rows were
            ' updated.
            ReturnID = True
        Catch ex As Exception
            ReturnID = ex.Message
        Finally
            MyConn.Close()
        End Try
        Return ReturnID
    End Function

    ' GET SPEC DOCUMENT WITH TABLE DOCUMENT
    Public Function GetSpecDocument(DocID As Integer) As DataSet
        ' Returns the tbl_Documents rows with this DocID. An unmatched id gives an empty table,
        ' and any exception is thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' DocID binds as int and matches the key used by UpdateDocument, so a row read here can be
        ' edited and sent back there.
        MyCmd.Parameters.AddWithValue("@DocID", DocID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_Documents "

        strSql += " WHERE (DocID = @DocID) "

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The DataSet carries the row under the table's column names, including DocumentsID
            ' and Date, not under the argument names of InsertDocument.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

    ' GET ALL DOCUMENTS WITH TABLE DOCUMENT
    Public Function GetAllDocuments(EntityKey As String, CustomerID As String) As DataSet
        ' Rows whose EntityKey equals either argument are returned in one table. A NULL EntityKey
        ' never matches, and a failure is thrown on to the caller.
        Dim dsData As New DataSet
        Dim MyConn As New SqlClient.SqlConnection
        MyConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim MyCmd As New SqlClient.SqlCommand
        ' Both arguments bind as nvarchar and are compared literally with EntityKey. Text in them
        ' cannot change the statement.
        MyCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        MyCmd.Parameters.AddWithValue("@CustomerID", CustomerID)

        Dim strSql As String = ""
        strSql += " SELECT * FROM tbl_Documents "

        ' Each row matching either key is returned once, in no guaranteed order since there is no
        ' ORDER BY.
        strSql += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID)"

        MyCmd.CommandText = strSql
        MyCmd.CommandType = CommandType.Text
        MyCmd.Connection = MyConn
        Try
            MyConn.Open()
            Dim MyDA As New SqlClient.SqlDataAdapter
            MyDA.SelectCommand = MyCmd
            MyDA.Fill(dsData)
            ' The connection is closed by Finally before this DataSet reaches the caller, and the
            ' rows stay usable without it.
            Return dsData
        Catch ex As Exception
            Throw
        Finally
            MyConn.Close()
        End Try
    End Function

#End Region

End Class
