' Stores and reads two kinds of SQL Server rows, spot checks and monthly sales forecasts, and each
' method repeats the same pattern. It fills a SqlCommand with named parameters, builds
' parameterised SQL text by concatenation, opens the connection, runs the command through
' SqlDataAdapter.Fill and closes the connection. Insert and update methods report their outcome as
' a string: the new identity value for inserts, "True" for updates, or the exception message on
' failure. Read methods return a DataSet and let errors propagate. No state is kept between calls,
' so the methods can be called in any order.
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Web.Configuration
''' <summary>
''' WCF service class that adds, updates and reads spot-check and sales-forecast rows. Every method
''' opens its own connection from the "CydanexConnectionString" entry and closes it in Finally.
''' </summary>
Public Class Operational


#Region "Spot Check"

    ''' <summary>
    ''' Adds one spot-check row and returns the identity value generated for it as a string, for
    ''' example "42". On any failure it returns the exception's message instead, so a caller can
    ''' only tell success from failure by checking whether the result is numeric.
    ''' </summary>
    Function InsertSpotCheck(ByVal EntityKey As String, ByVal Description As String, ByVal DocumentID As String, ByVal CustomerName As String, ByVal DateCreated As DateTime, ByVal Originator As String) As String
        Dim mOutCome As String = ""
        Dim ds As New DataSet
        Dim mConnection As New SqlConnection
        ' The indexer returns Nothing for an unknown name, so a missing configuration entry fails
        ' here, before the Try block. That exception reaches the caller instead of being turned
        ' into a returned message.
        mConnection.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim mCmd As New SqlCommand
        ' Every value travels as a parameter rather than as SQL text. AddWithValue infers the SQL
        ' type from the .NET type, so DateCreated is sent as a date/time value. A string argument
        ' of Nothing leaves its parameter without a value, and SQL Server then reports that
        ' parameter as not supplied.
        mCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        mCmd.Parameters.AddWithValue("@Description", Description)
        mCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        mCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        mCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        mCmd.Parameters.AddWithValue("@Originator", Originator)

        ' The column list and the VALUES list must stay in the same order; here DocumentID is last
        ' in both, even though it comes earlier in the method's parameter list.
        Dim mQuery As String = " INSERT INTO tbl_SpotCheck "
        mQuery += " (EntityKey, Description, CustomerName, DateCreated, Originator, DocumentID) "
        mQuery += " VALUES "
        mQuery += " (@EntityKey, @Description, @CustomerName, @DateCreated, @Originator, @DocumentID) "
        ' Appending the SELECT to the same batch makes the command return a one-row result set
        ' after the INSERT. SCOPE_IDENTITY is limited to this batch's scope, so an insert made at
        ' the same moment by another session or by a trigger does not change the value.
        mQuery += "  SELECT SCOPE_IDENTITY() as ReturnId"

        mCmd.CommandText = mQuery
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        Try
            mConnection.Open()

            Dim adp As New SqlDataAdapter
            adp.SelectCommand = mCmd
            ' Fill runs the whole batch; the INSERT produces no result set, so the SELECT's result
            ' becomes the first table in the DataSet.
            adp.Fill(ds)
            ' The alias is written ReturnId in the SQL but read as ReturnID here; this works
            ' because DataTable column lookup by name falls back to a case-insensitive match.
            mOutCome = ds.Tables(0).Rows(0)("ReturnID").ToString
        Catch ex As Exception
            ' Failures such as constraint violations or connection errors are not rethrown; the
            ' message text becomes the return value.
            mOutCome = ex.Message
        Finally
            ' Fill was called on a connection that was already open, so it leaves the connection
            ' open; this explicit Close is what releases it on every path.
            mConnection.Close()
        End Try
        Return mOutCome
    End Function

    ''' <summary>
    ''' Rewrites every column of the spot-check row whose SpotCheckID matches. Success is reported
    ''' as "True" and failure as the exception message.
    ''' </summary>
    Function UpdateSpotCheck(ByVal SpotCheckID As Integer, ByVal EntityKey As String, ByVal Description As String, ByVal DocumentID As String, ByVal CustomerName As String, ByVal DateCreated As DateTime, ByVal Originator As String) As String
        Dim mOutCome As String = ""
        Dim ds As New DataSet
        Dim mConnection As New SqlConnection
        mConnection.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim mCmd As New SqlCommand
        ' The ID parameter is used only in the WHERE clause; the other six overwrite the stored
        ' values, so a caller must pass the current value for any field it does not mean to
        ' change.
        mCmd.Parameters.AddWithValue("@SpotCheckID", SpotCheckID)
        mCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        mCmd.Parameters.AddWithValue("@Description", Description)
        mCmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        mCmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        mCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        mCmd.Parameters.AddWithValue("@Originator", Originator)

        Dim mQuery As String = " UPDATE tbl_SpotCheck "
        mQuery += " SET EntityKey = @EntityKey, Description = @Description, DocumentID = @DocumentID, CustomerName = @CustomerName, DateCreated = @DateCreated, Originator = @Originator "
        mQuery += " WHERE (SpotCheckID = @SpotCheckID) "

        mCmd.CommandText = mQuery
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        Try
            mConnection.Open()

            Dim adp As New SqlDataAdapter
            adp.SelectCommand = mCmd
            ' An UPDATE returns no result set, so Fill leaves the DataSet empty and is used here
            ' only to execute the command. The number of affected rows is not examined, so an ID
            ' that matches no row still reaches the next line.
            adp.Fill(ds)
            ' The function returns String, so VB converts the Boolean True to the text "True".
            mOutCome = True
        Catch ex As Exception
            mOutCome = ex.Message
        Finally
            mConnection.Close()
        End Try
        Return mOutCome
    End Function

    ''' <summary>
    ''' Returns a DataSet whose first table holds the spot-check rows with the given SpotCheckID,
    ''' with every column of the table. The table is empty when no row matches.
    ''' </summary>
    Function GetSpecSpotCheck(ByVal SpotCheckID As Integer) As DataSet
        Dim ds As New DataSet
        Dim mConnection As New SqlConnection
        mConnection.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim mCmd As New SqlCommand
        mCmd.Parameters.AddWithValue("@SpotCheckID", SpotCheckID)

        ' SELECT * means the columns returned follow the table's current schema, so callers that
        ' read by position depend on the column order.
        Dim mQuery As String = " SELECT * FROM tbl_SpotCheck "
        mQuery += " WHERE (SpotCheckID = @SpotCheckID) "

        mCmd.CommandText = mQuery
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        Try
            mConnection.Open()
            Dim adp As New SqlDataAdapter
            adp.SelectCommand = mCmd
            ' When Fill is given a DataSet, it names the first table it creates "Table"; callers
            ' can read it as ds.Tables(0).
            adp.Fill(ds)
            Return ds
        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace, and the
            ' Finally block still closes the connection before it leaves the method.
            Throw

        Finally
            mConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns spot-check rows that belong either to the given entity key or to the customer ID
    ''' written as text. For example, EntityKey "ABC" with CustomerID 17 matches rows whose
    ''' EntityKey is "ABC" or "17".
    ''' </summary>
    Function GetAllSpotCheck(ByVal EntityKey As String, ByVal CustomerID As Integer) As DataSet
        Dim ds As New DataSet
        Dim mConnection As New SqlConnection
        mConnection.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim mCmd As New SqlCommand
        mCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' The integer is converted to a string because it is compared against the EntityKey
        ' column, the same column that the string EntityKey parameter is compared with.
        mCmd.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)

        Dim mQuery As String = " SELECT * FROM tbl_SpotCheck "
        ' The OR makes the result the union of both matches, so a row whose key equals both values
        ' appears once.
        mQuery += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "

        mCmd.CommandText = mQuery
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        Try
            mConnection.Open()

            Dim adp As New SqlDataAdapter
            adp.SelectCommand = mCmd
            adp.Fill(ds)
            Return ds
        Catch ex As Exception
            Throw

        Finally
            mConnection.Close()
        End Try
    End Function

#End Region

#Region "Sale Forecast"

    ''' <summary>
    ''' Adds one sales-forecast row and returns its new identity value as a string, or the exception
    ''' message on failure. Besides the six descriptive fields, it takes twelve months of three
    ''' string values each, thirty-six in all, named by month and by the suffixes F, A and B.
    ''' </summary>
    Function InsertSaleForecast(ByVal EntityKey As String, ByVal SalesPerson As String, ByVal Product As String, ByVal DateCreated As DateTime, ByVal Originator As String, ByVal ProductID As Integer, ByVal JanF As String, ByVal JanA As String, ByVal JanB As String, ByVal FebF As String, ByVal FebA As String, ByVal FebB As String, ByVal MarF As String, ByVal MarA As String, ByVal MarB As String, ByVal AprF As String, ByVal AprA As String, ByVal AprB As String, ByVal MayF As String, ByVal MayA As String, ByVal MayB As String, ByVal JunF As String, ByVal JunA As String, ByVal JunB As String, ByVal JulF As String, ByVal JulA As String, ByVal JulB As String, ByVal AugF As String, ByVal AugA As String, ByVal AugB As String, ByVal SepF As String, ByVal SepA As String, ByVal SepB As String, ByVal OctF As String, ByVal OctA As String, ByVal OctB As String, ByVal NovF As String, ByVal NovA As String, ByVal NovB As String, ByVal DecF As String, ByVal DecA As String, ByVal DecB As String) As String
        Dim mOutCome As String = ""
        Dim ds As New DataSet
        Dim mConnection As New SqlConnection
        mConnection.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim mCmd As New SqlCommand
        ' The method argument SalesPerson is bound to @SalesPerson but stored in the column
        ' SalePerson, as the column list below shows.
        mCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        mCmd.Parameters.AddWithValue("@SalesPerson", SalesPerson)
        mCmd.Parameters.AddWithValue("@Product", Product)
        mCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        mCmd.Parameters.AddWithValue("@Originator", Originator)
        mCmd.Parameters.AddWithValue("@ProductID", ProductID)
        ' The month values are strings, so whatever text the caller sends is passed unchanged, and
        ' any conversion to the column's type happens in SQL Server.
        mCmd.Parameters.AddWithValue("@JanF", JanF)
        mCmd.Parameters.AddWithValue("@JanA", JanA)
        mCmd.Parameters.AddWithValue("@JanB", JanB)
        mCmd.Parameters.AddWithValue("@FebF", FebF)
        mCmd.Parameters.AddWithValue("@FebA", FebA)
        mCmd.Parameters.AddWithValue("@FebB", FebB)
        mCmd.Parameters.AddWithValue("@MarF", MarF)
        mCmd.Parameters.AddWithValue("@MarA", MarA)
        mCmd.Parameters.AddWithValue("@MarB", MarB)
        mCmd.Parameters.AddWithValue("@AprF", AprF)
        mCmd.Parameters.AddWithValue("@AprA", AprA)
        mCmd.Parameters.AddWithValue("@AprB", AprB)
        mCmd.Parameters.AddWithValue("@MayF", MayF)
        mCmd.Parameters.AddWithValue("@MayA", MayA)
        mCmd.Parameters.AddWithValue("@MayB", MayB)
        mCmd.Parameters.AddWithValue("@JunF", JunF)
        mCmd.Parameters.AddWithValue("@JunA", JunA)
        mCmd.Parameters.AddWithValue("@JunB", JunB)
        mCmd.Parameters.AddWithValue("@JulF", JulF)
        mCmd.Parameters.AddWithValue("@JulA", JulA)
        mCmd.Parameters.AddWithValue("@JulB", JulB)
        mCmd.Parameters.AddWithValue("@AugF", AugF)
        mCmd.Parameters.AddWithValue("@AugA", AugA)
        mCmd.Parameters.AddWithValue("@AugB", AugB)
        mCmd.Parameters.AddWithValue("@SepF", SepF)
        mCmd.Parameters.AddWithValue("@SepA", SepA)
        mCmd.Parameters.AddWithValue("@SepB", SepB)
        mCmd.Parameters.AddWithValue("@OctF", OctF)
        mCmd.Parameters.AddWithValue("@OctA", OctA)
        mCmd.Parameters.AddWithValue("@OctB", OctB)
        mCmd.Parameters.AddWithValue("@NovF", NovF)
        mCmd.Parameters.AddWithValue("@NovA", NovA)
        mCmd.Parameters.AddWithValue("@NovB", NovB)
        mCmd.Parameters.AddWithValue("@DecF", DecF)
        mCmd.Parameters.AddWithValue("@DecA", DecA)
        mCmd.Parameters.AddWithValue("@DecB", DecB)

        ' The forty-two columns and the forty-two parameters below are matched by position, so
        ' adding or moving a month field means editing both lists in the same place.
        Dim mQuery As String = " INSERT INTO tbl_SaleForecast "
        mQuery += " (EntityKey, SalePerson, Product, DateCreated, Originator, ProductID, JanF, JanA, JanB, FebF, FebA, FebB, MarF, MarA, MarB, AprF, AprA, AprB, MayF, MayA, MayB, JunF, JunA, JunB, JulF, JulA, JulB, AugF, AugA, AugB, SepF, SepA, SepB, OctF, OctA, OctB, NovF, NovA, NovB, DecF, DecA, DecB) "
        mQuery += " VALUES "
        mQuery += " (@EntityKey, @SalesPerson, @Product, @DateCreated, @Originator, @ProductID, @JanF, @JanA, @JanB, @FebF, @FebA, @FebB, @MarF, @MarA, @MarB, @AprF, @AprA, @AprB, @MayF, @MayA, @MayB, @JunF, @JunA, @JunB, @JulF, @JulA, @JulB, @AugF, @AugA, @AugB, @SepF, @SepA, @SepB, @OctF, @OctA, @OctB, @NovF, @NovA, @NovB, @DecF, @DecA, @DecB) "
        ' As in InsertSpotCheck, the trailing SELECT returns the identity created by this INSERT,
        ' which Fill places in the first table.
        mQuery += "  SELECT SCOPE_IDENTITY() as ReturnId"
        mCmd.CommandText = mQuery
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        Try
            mConnection.Open()

            Dim adp As New SqlDataAdapter
            adp.SelectCommand = mCmd
            adp.Fill(ds)
            ' The row is read by the name ReturnID, which matches the alias ReturnId through
            ' DataTable's case-insensitive column lookup.
            mOutCome = ds.Tables(0).Rows(0)("ReturnID").ToString
        Catch ex As Exception
            mOutCome = ex.Message
        Finally
            mConnection.Close()
        End Try
        Return mOutCome
    End Function

    ''' <summary>
    ''' Overwrites every column of the forecast row whose SaleID matches and returns "True", or the
    ''' exception message on failure. It takes the same arguments as InsertSaleForecast, with SaleID
    ''' added first.
    ''' </summary>
    Function UpdateSaleForecast(ByVal SaleID As Integer, ByVal EntityKey As String, ByVal SalesPerson As String, ByVal Product As String, ByVal DateCreated As DateTime, ByVal Originator As String, ByVal ProductID As Integer, ByVal JanF As String, ByVal JanA As String, ByVal JanB As String, ByVal FebF As String, ByVal FebA As String, ByVal FebB As String, ByVal MarF As String, ByVal MarA As String, ByVal MarB As String, ByVal AprF As String, ByVal AprA As String, ByVal AprB As String, ByVal MayF As String, ByVal MayA As String, ByVal MayB As String, ByVal JunF As String, ByVal JunA As String, ByVal JunB As String, ByVal JulF As String, ByVal JulA As String, ByVal JulB As String, ByVal AugF As String, ByVal AugA As String, ByVal AugB As String, ByVal SepF As String, ByVal SepA As String, ByVal SepB As String, ByVal OctF As String, ByVal OctA As String, ByVal OctB As String, ByVal NovF As String, ByVal NovA As String, ByVal NovB As String, ByVal DecF As String, ByVal DecA As String, ByVal DecB As String) As String
        Dim mOutCome As String = ""
        Dim ds As New DataSet
        Dim mConnection As New SqlConnection
        mConnection.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim mCmd As New SqlCommand
        ' SaleID only selects the row; all forty-two other parameters replace stored values, so
        ' omitted months cannot be left unchanged.
        mCmd.Parameters.AddWithValue("@SaleID", SaleID)
        mCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        mCmd.Parameters.AddWithValue("@SalesPerson", SalesPerson)
        mCmd.Parameters.AddWithValue("@Product", Product)
        mCmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        mCmd.Parameters.AddWithValue("@Originator", Originator)
        mCmd.Parameters.AddWithValue("@ProductID", ProductID)
        mCmd.Parameters.AddWithValue("@JanF", JanF)
        mCmd.Parameters.AddWithValue("@JanA", JanA)
        mCmd.Parameters.AddWithValue("@JanB", JanB)
        mCmd.Parameters.AddWithValue("@FebF", FebF)
        mCmd.Parameters.AddWithValue("@FebA", FebA)
        mCmd.Parameters.AddWithValue("@FebB", FebB)
        mCmd.Parameters.AddWithValue("@MarF", MarF)
        mCmd.Parameters.AddWithValue("@MarA", MarA)
        mCmd.Parameters.AddWithValue("@MarB", MarB)
        mCmd.Parameters.AddWithValue("@AprF", AprF)
        mCmd.Parameters.AddWithValue("@AprA", AprA)
        mCmd.Parameters.AddWithValue("@AprB", AprB)
        mCmd.Parameters.AddWithValue("@MayF", MayF)
        mCmd.Parameters.AddWithValue("@MayA", MayA)
        mCmd.Parameters.AddWithValue("@MayB", MayB)
        mCmd.Parameters.AddWithValue("@JunF", JunF)
        mCmd.Parameters.AddWithValue("@JunA", JunA)
        mCmd.Parameters.AddWithValue("@JunB", JunB)
        mCmd.Parameters.AddWithValue("@JulF", JulF)
        mCmd.Parameters.AddWithValue("@JulA", JulA)
        mCmd.Parameters.AddWithValue("@JulB", JulB)
        mCmd.Parameters.AddWithValue("@AugF", AugF)
        mCmd.Parameters.AddWithValue("@AugA", AugA)
        mCmd.Parameters.AddWithValue("@AugB", AugB)
        mCmd.Parameters.AddWithValue("@SepF", SepF)
        mCmd.Parameters.AddWithValue("@SepA", SepA)
        mCmd.Parameters.AddWithValue("@SepB", SepB)
        mCmd.Parameters.AddWithValue("@OctF", OctF)
        mCmd.Parameters.AddWithValue("@OctA", OctA)
        mCmd.Parameters.AddWithValue("@OctB", OctB)
        mCmd.Parameters.AddWithValue("@NovF", NovF)
        mCmd.Parameters.AddWithValue("@NovA", NovA)
        mCmd.Parameters.AddWithValue("@NovB", NovB)
        mCmd.Parameters.AddWithValue("@DecF", DecF)
        mCmd.Parameters.AddWithValue("@DecA", DecA)
        mCmd.Parameters.AddWithValue("@DecB", DecB)

        Dim mQuery As String = " UPDATE tbl_SaleForecast "
        ' Each column is paired by name with its parameter here, unlike the positional INSERT
        ' list, so the order of the assignments does not matter.
        mQuery += " SET EntityKey = @EntityKey, SalePerson = @SalesPerson, Product = @Product, DateCreated = @DateCreated, Originator = @Originator, ProductID = @ProductID, JanF = @JanF, JanA = @JanA, JanB = @JanB, FebF = @FebF, FebA = @FebA, FebB = @FebB, MarF = @MarF, MarA = @MarA, MarB = @MarB, AprF = @AprF, AprA = @AprA, AprB = @AprB, MayF = @MayF, MayA = @MayA, MayB = @MayB, JunF = @JunF, JunA = @JunA, JunB = @JunB, JulF = @JulF, JulA = @JulA, JulB = @JulB, AugF = @AugF, AugA = @AugA, AugB = @AugB, SepF = @SepF, SepA = @SepA, SepB = @SepB, OctF = @OctF, OctA = @OctA, OctB = @OctB, NovF = @NovF, NovA = @NovA, NovB = @NovB, DecF = @DecF, DecA = @DecA, DecB = @DecB "
        mQuery += " WHERE (SaleID = @SaleID) "

        mCmd.CommandText = mQuery
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        Try
            mConnection.Open()

            Dim adp As New SqlDataAdapter
            adp.SelectCommand = mCmd
            adp.Fill(ds)
            ' The result is "True" whether or not a row with this SaleID exists, because the
            ' affected-row count is not checked.
            mOutCome = True
        Catch ex As Exception
            mOutCome = ex.Message
        Finally
            mConnection.Close()
        End Try
        Return mOutCome
    End Function

    ''' <summary>
    ''' Returns the forecast rows whose SaleID matches, in a DataSet's first table. The table is
    ''' empty when there is no match, and errors are rethrown after the connection is closed.
    ''' </summary>
    Function GetSpecSaleForecast(ByVal SaleID As Integer) As DataSet
        Dim ds As New DataSet
        Dim mConnection As New SqlConnection
        mConnection.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim mCmd As New SqlCommand
        mCmd.Parameters.AddWithValue("@SaleID", SaleID)

        Dim mQuery As String = " SELECT * FROM tbl_SaleForecast "
        mQuery += " WHERE (SaleID = @SaleID) "

        mCmd.CommandText = mQuery
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        Try
            mConnection.Open()
            Dim adp As New SqlDataAdapter
            adp.SelectCommand = mCmd
            adp.Fill(ds)
            ' The Return inside Try still runs the Finally block, so the connection is closed
            ' before the caller receives the DataSet.
            Return ds
        Catch ex As Exception
            Throw

        Finally
            mConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Selects forecast rows whose EntityKey equals either the given key or the customer ID as
    ''' text. For example, a CustomerID of 5 also matches rows whose key is "5".
    ''' </summary>
    Function GetAllSaleForecast(ByVal EntityKey As String, ByVal CustomerID As Integer) As DataSet
        Dim ds As New DataSet
        Dim mConnection As New SqlConnection
        mConnection.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim mCmd As New SqlCommand
        mCmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' The integer is passed as a string so that it is compared as text with the EntityKey
        ' column.
        mCmd.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)

        Dim mQuery As String = " SELECT * FROM tbl_SaleForecast "
        mQuery += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "

        mCmd.CommandText = mQuery
        mCmd.CommandType = CommandType.Text
        mCmd.Connection = mConnection
        Try
            mConnection.Open()

            Dim adp As New SqlDataAdapter
            adp.SelectCommand = mCmd
            adp.Fill(ds)
            Return ds
        Catch ex As Exception
            ' Any database error leaves the method after the Finally block has closed the
            ' connection, so the caller receives the exception instead of a partly filled DataSet.
            Throw

        Finally
            mConnection.Close()
        End Try
    End Function

#End Region

End Class
