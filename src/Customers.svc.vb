Imports System.Data.SqlClient
Imports System.Web.Configuration

''' <summary>
''' Each method opens its own connection from the CydanexConnectionString setting and closes it in a
''' Finally block, so no connection state is shared between calls.
''' </summary>
Public Class Customers

    ''' <summary>
    ''' Inserts one row into Entity from the 22 supplied values and reports the outcome as a string:
    ''' "True" on success, or the exception message on any failure, so callers must compare the text
    ''' rather than catch errors.
    ''' </summary>
    Public Function InsertCustomer(ByVal EntityName As String, ByVal EntityType As String, ByVal EntityNumber As String, ByVal Branches As String, ByVal Street As String, ByVal Suburb As String, ByVal Town As String, ByVal Province As String, ByVal Country As String, ByVal PostalBoxNumber As String, ByVal PostalDistrict As String, ByVal TelNumber As String, ByVal PostalCountry As String, ByVal Website As String, ByVal FaxAdress As String, ByVal MarketSegment As String, ByVal Industry As String, ByVal ProductSold As String, ByVal ProductsBought As String, ByVal SalesPerson As String, ByVal OnHold As String, ByVal Contract As String) As String
        Dim Resp As String = ""

        Dim Ds As New DataSet
        Dim cnInfo As New SqlConnection
        cnInfo.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim cmdCust As New SqlCommand

        ' Each placeholder in the INSERT text below needs a parameter of the same name here;
        ' AddWithValue infers the SQL type from the .NET String, so every column receives text.
        cmdCust.Parameters.AddWithValue("@EntityName", EntityName)
        cmdCust.Parameters.AddWithValue("@EntityType", EntityType)
        cmdCust.Parameters.AddWithValue("@EntityNumber", EntityNumber)
        cmdCust.Parameters.AddWithValue("@Branches", Branches)
        cmdCust.Parameters.AddWithValue("@Street", Street)
        cmdCust.Parameters.AddWithValue("@Suburb", Suburb)
        cmdCust.Parameters.AddWithValue("@Town", Town)
        cmdCust.Parameters.AddWithValue("@Province", Province)
        cmdCust.Parameters.AddWithValue("@Country", Country)
        cmdCust.Parameters.AddWithValue("@PostalBoxNumber", PostalBoxNumber)
        cmdCust.Parameters.AddWithValue("@PostalDistrict", PostalDistrict)
        cmdCust.Parameters.AddWithValue("@PostalCountry", PostalCountry)
        cmdCust.Parameters.AddWithValue("@TelNumber", TelNumber)
        cmdCust.Parameters.AddWithValue("@Website", Website)
        cmdCust.Parameters.AddWithValue("@FaxAddress", FaxAdress)
        cmdCust.Parameters.AddWithValue("@MarketSegment", MarketSegment)
        cmdCust.Parameters.AddWithValue("@Industry", Industry)
        cmdCust.Parameters.AddWithValue("@ProductSold", ProductSold)
        cmdCust.Parameters.AddWithValue("@ProductsBought", ProductsBought)
        cmdCust.Parameters.AddWithValue("@SalesPerson", SalesPerson)
        cmdCust.Parameters.AddWithValue("@OnHold", OnHold)
        cmdCust.Parameters.AddWithValue("@Contract", Contract)

        Dim str As String
        str = " INSERT INTO Entity "
        str += " (EntityName, EntityType, EntityNumber, Branches, Street, Suburb, Town, Province, Country, PostalBoxNumber, PostalDistrict, PostalCountry, TelNumber, Website, FaxAddress, MarketSegment, Industry, ProductSold, ProductsBought, SalesPerson, OnHold, Contract) "
        str += " VALUES "
        str += " (@EntityName, @EntityType, @EntityNumber, @Branches, @Street, @Suburb, @Town, @Province, @Country, @PostalBoxNumber, @PostalDistrict, @PostalCountry, @TelNumber, @Website, @FaxAddress, @MarketSegment, @Industry, @ProductSold, @ProductsBought, @SalesPerson, @OnHold, @Contract) "

        cmdCust.CommandText = str
        cmdCust.CommandType = CommandType.Text
        cmdCust.Connection = cnInfo

        Try
            cnInfo.Open()
            Dim Da As New SqlDataAdapter
            Da.SelectCommand = cmdCust
            ' The INSERT runs through the adapter's Fill, which executes the command; an INSERT
            ' returns no result set, so Ds stays empty and is never returned.
            Da.Fill(Ds)
            ' Assigning the Boolean True to a String variable converts it to "True", which is the
            ' success value callers see.
            Resp = True
        Catch ex As Exception
            Resp = ex.Message
        Finally
            ' Runs after both success and failure, so the connection is closed even when Open or
            ' the insert throws.
            cnInfo.Close()
        End Try

        Return Resp
    End Function
    ''' <summary>
    ''' Overwrites every listed column of the Entity row whose CustomerID matches, returning "True"
    ''' or the exception message like InsertCustomer; a CustomerID that matches no row still returns
    ''' "True" because the affected-row count is not checked.
    ''' </summary>
    Public Function UpdateCustomer(ByVal CustomerID As Integer, ByVal EntityName As String, ByVal EntityType As String, ByVal EntityNumber As String, ByVal Branches As String, ByVal Street As String, ByVal Suburb As String, ByVal Town As String, ByVal Province As String, ByVal Country As String, ByVal PostalBoxNumber As String, ByVal PostalDistrict As String, ByVal TelNumber As String, ByVal PostalCountry As String, ByVal Website As String, ByVal FaxAdress As String, ByVal MarketSegment As String, ByVal Industry As String, ByVal ProductSold As String, ByVal ProductsBought As String, ByVal SalesPerson As String, ByVal OnHold As String, ByVal Contract As String) As String
        Dim Resp As String = ""

        Dim cnInfo As New SqlConnection
        cnInfo.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim cmdCust As New SqlCommand

        ' The Integer CustomerID is bound only for the WHERE clause; it is not among the columns
        ' being set.
        cmdCust.Parameters.AddWithValue("@CustomerID", CustomerID)
        cmdCust.Parameters.AddWithValue("@EntityName", EntityName)
        cmdCust.Parameters.AddWithValue("@EntityType", EntityType)
        cmdCust.Parameters.AddWithValue("@EntityNumber", EntityNumber)
        cmdCust.Parameters.AddWithValue("@Branches", Branches)
        cmdCust.Parameters.AddWithValue("@Street", Street)
        cmdCust.Parameters.AddWithValue("@Suburb", Suburb)
        cmdCust.Parameters.AddWithValue("@Town", Town)
        cmdCust.Parameters.AddWithValue("@Province", Province)
        cmdCust.Parameters.AddWithValue("@Country", Country)
        cmdCust.Parameters.AddWithValue("@PostalBoxNumber", PostalBoxNumber)
        cmdCust.Parameters.AddWithValue("@PostalDistrict", PostalDistrict)
        cmdCust.Parameters.AddWithValue("@PostalCountry", PostalCountry)
        cmdCust.Parameters.AddWithValue("@TelNumber", TelNumber)
        cmdCust.Parameters.AddWithValue("@Website", Website)
        cmdCust.Parameters.AddWithValue("@FaxAddress", FaxAdress)
        cmdCust.Parameters.AddWithValue("@MarketSegment", MarketSegment)
        cmdCust.Parameters.AddWithValue("@Industry", Industry)
        ' This parameter is named @ProductsSold, unlike @ProductSold in the insert, and the SET
        ' clause uses this name, so renaming one side requires renaming the other.
        cmdCust.Parameters.AddWithValue("@ProductsSold", ProductSold)
        cmdCust.Parameters.AddWithValue("@ProductsBought", ProductsBought)
        cmdCust.Parameters.AddWithValue("@SalesPerson", SalesPerson)
        cmdCust.Parameters.AddWithValue("@OnHold", OnHold)
        cmdCust.Parameters.AddWithValue("@Contract", Contract)

        Dim str As String
        str = " UPDATE Entity "
        str += " SET EntityName = @EntityName, EntityType = @EntityType, EntityNumber = @EntityNumber, Branches = @Branches, Street = @Street, Suburb = @Suburb, Town = @Town, Province = @Province, Country = @Country, PostalBoxNumber = @PostalBoxNumber, PostalDistrict = @PostalDistrict, PostalCountry = @PostalCountry, TelNumber = @TelNumber, Website = @Website, FaxAddress = @FaxAddress, MarketSegment = @MarketSegment, Industry = @Industry, ProductSold = @ProductsSold, ProductsBought = @ProductsBought, SalesPerson = @SalesPerson, OnHold = @OnHold, Contract = @Contract"
        str += " WHERE (CustomerID = @CustomerID) "

        cmdCust.CommandText = str
        cmdCust.CommandType = CommandType.Text
        cmdCust.Connection = cnInfo

        Try
            cnInfo.Open()
            ' ExecuteNonQuery returns the number of rows changed, but the value is discarded.
            cmdCust.ExecuteNonQuery()
            Resp = True
        Catch ex As Exception
            Resp = ex.Message
        Finally
            cnInfo.Close()
        End Try

        Return Resp
    End Function
    ''' <summary>
    ''' Returns a DataSet whose single table holds every column of the Entity rows matching
    ''' CustomerID, or no rows if none match; the id arrives as a String and is bound as text.
    ''' </summary>
    Public Function GetSpecCustomer(ByVal CustomerID As String) As DataSet
        Dim Ds As New DataSet

        Dim cnInfo As New SqlConnection
        cnInfo.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim cmdCust As New SqlCommand

        cmdCust.Parameters.AddWithValue("@CustomerID", CustomerID)

        Dim str As String
        str = " SELECT * FROM Entity WHERE (CustomerID = @CustomerID) "

        cmdCust.CommandText = str
        cmdCust.CommandType = CommandType.Text
        cmdCust.Connection = cnInfo

        Try
            cnInfo.Open()
            Dim da As New SqlDataAdapter(cmdCust)
            da.Fill(Ds)
        Catch ex As Exception
            ' Rethrows with the original stack trace, so unlike the insert and update methods,
            ' failures here reach the caller as exceptions.
            Throw
        Finally
            ' The Finally still closes the connection before the rethrown exception leaves the
            ' method.
            cnInfo.Close()
        End Try
        Return Ds
    End Function
    ''' <summary>
    ''' Returns all Entity rows when SearchString is Nothing or empty; otherwise only rows whose
    ''' EntityNumber, EntityName or EntityId contains the text.
    ''' </summary>
    Public Function GetAllCustomers(ByVal SearchString As String) As DataSet
        Dim Ds As New DataSet

        Dim cnInfo As New SqlConnection
        cnInfo.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString
        Dim cmdCust As New SqlCommand

        Dim str As String
        str = " SELECT * FROM Entity "

        If Not String.IsNullOrEmpty(SearchString) Then
            ' Wrapping the value in % turns LIKE into a substring match: "ab" becomes "%ab%" and
            ' matches "Cabco". Any % or _ typed by the user is not escaped and also acts as a
            ' wildcard.
            cmdCust.Parameters.AddWithValue("@SearchString", "%" & SearchString & "%")
            ' The WHERE clause and its parameter are added together, so the unfiltered query never
            ' references @SearchString.
            str += " WHERE (EntityNumber LIKE @SearchString OR EntityName LIKE @SearchString OR EntityId LIKE @SearchString)"
        End If

        cmdCust.CommandText = str
        cmdCust.CommandType = CommandType.Text
        cmdCust.Connection = cnInfo

        Try
            cnInfo.Open()
            Dim da As New SqlDataAdapter(cmdCust)
            da.Fill(Ds)
        Catch ex As Exception
            Throw
        Finally
            cnInfo.Close()
        End Try
        Return Ds
    End Function
End Class
