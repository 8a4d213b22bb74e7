Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web.Configuration

''' <summary>
''' Each method except AuthenticateUser builds its own SqlConnection from the
''' CydanexConnectionString setting and a parameterized command on tbl_Users, runs it through a
''' SqlDataAdapter and closes the connection in Finally. Write methods report their outcome as text,
''' while read methods return a DataSet and rethrow errors.
''' </summary>
Public Class Users

    ''' <summary>
    ''' Inserts one user row built from the arguments. On success it returns "True", because the
    ''' Boolean True is converted when assigned to a String. On failure it returns the exception
    ''' message instead, so callers must compare the result text rather than catch an exception.
    ''' </summary>
    Public Function RegisterUser(ByVal EntityKey As String, ByVal CustomerID As Integer, ByVal Title As String, ByVal Name As String, ByVal Surname As String,
                         ByVal Position As String, ByVal Country As String, ByVal SBU As String, ByVal Telephone As String, ByVal FaxCode As String,
                         ByVal Email As String, ByVal Access As String) As String

        'Create the datatable to work with
        Dim ReturnString As String = ""
        Dim ds As New DataSet
        Dim conConn As New SqlConnection
        conConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()

        Dim cmdCommand As New SqlClient.SqlCommand

        'Setup the parameters of the insertquery
        cmdCommand.Parameters.AddWithValue("@CustomerID", CustomerID)
        cmdCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        cmdCommand.Parameters.AddWithValue("@Title", Title)
        ' CydanexPersID is stored as "0" for every registration made here, whatever the caller
        ' passes.
        cmdCommand.Parameters.AddWithValue("@CydanexPersID", "0")
        cmdCommand.Parameters.AddWithValue("@Name", Name)
        cmdCommand.Parameters.AddWithValue("@Surname", Surname)
        cmdCommand.Parameters.AddWithValue("@Position", Position)
        cmdCommand.Parameters.AddWithValue("@Country", Country)
        cmdCommand.Parameters.AddWithValue("@SBU", SBU)
        cmdCommand.Parameters.AddWithValue("@Telephone", Telephone)
        cmdCommand.Parameters.AddWithValue("@FaxCode", FaxCode)
        cmdCommand.Parameters.AddWithValue("@Email", Email)
        cmdCommand.Parameters.AddWithValue("@Access", Access)
        ' A new user starts unaccepted. GetAllUsers with Filter True and Accepted False can list
        ' such users.
        cmdCommand.Parameters.AddWithValue("@Accepted", False)
        ' Every registration gets the same fixed LastLoggedIn value until UpdateUserLastLoggedIn
        ' or UpdateUser overwrites it.
        cmdCommand.Parameters.AddWithValue("@LastLoggedIn", New DateTime(2024, 1, 1))
        ' New users get one fixed initial password, encrypted with CryptoHelper.Encrypt. This is
        ' the form AuthenticateUser later passes to Decrypt.
        cmdCommand.Parameters.AddWithValue("@Password", CydanexCRM.CryptoHelper.Encrypt("NewPassword123"))

        Dim strSQL As String = " INSERT INTO tbl_Users "
        ' This column list and the VALUES list below are matched by position, so both must change
        ' together.
        strSQL += " (Email, Password, EntityKey, CustomerID, CydanexPersID, Title, Name, Surname, Position, Country, SBU, Telephone, FaxCode, Access, Accepted, LastLoggedIn) "
        strSQL += " VALUES "
        strSQL += " (@Email, @Password, @EntityKey, @CustomerID, @CydanexPersID, @Title, @Name, @Surname, @Position, @Country, @SBU, @Telephone, @FaxCode, @Access, @Accepted, @LastLoggedIn) "

        cmdCommand.CommandText = strSQL
        cmdCommand.CommandType = CommandType.Text
        cmdCommand.Connection = conConn

        Try
            'Open the connection
            conConn.Open()

            'Fill the datatable
            Dim da As New SqlDataAdapter

            da.SelectCommand = cmdCommand
            ' Fill still executes the INSERT even though the statement returns no result set. ds
            ' is left without tables and is never read.
            da.Fill(ds)

            ReturnString = True

        Catch ex As Exception
            ' Any failure, such as an unreachable server or a constraint violation, is reported as
            ' message text instead of being thrown.
            ReturnString = ex.Message
        Finally
            'Close the connection
            conConn.Close()
        End Try

        Return ReturnString

    End Function

    ''' <summary>
    ''' Overwrites every column of one user. Password is written as passed and is not encrypted
    ''' here, so it must already be in the form CryptoHelper.Decrypt accepts, or later logins for
    ''' that user fail. Returns "True" or an exception message, like RegisterUser.
    ''' </summary>
    Public Function UpdateUser(ByVal UserID As Integer, ByVal EntityKey As String, ByVal CustomerID As Integer, ByVal Title As String, ByVal Name As String, ByVal Surname As String,
                           ByVal Position As String, ByVal Country As String, ByVal SBU As String, ByVal Telephone As String, ByVal FaxCode As String,
                           ByVal Email As String, ByVal Access As String, ByVal Password As String, ByVal Accepted As Boolean, ByVal LastLoggedIn As DateTime) As String

        'Create the datatable to work with
        Dim ReturnString As String = ""
        Dim ds As New DataSet
        Dim conConn As New SqlConnection
        conConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim cmdCommand As New SqlClient.SqlCommand

        'Setup the parameters of the updatequery
        cmdCommand.Parameters.AddWithValue("@UserID", UserID)
        cmdCommand.Parameters.AddWithValue("@CustomerID", CustomerID)
        cmdCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        cmdCommand.Parameters.AddWithValue("@Password", Password)
        cmdCommand.Parameters.AddWithValue("@Title", Title)
        cmdCommand.Parameters.AddWithValue("@Name", Name)
        cmdCommand.Parameters.AddWithValue("@Surname", Surname)
        cmdCommand.Parameters.AddWithValue("@Position", Position)
        cmdCommand.Parameters.AddWithValue("@Country", Country)
        cmdCommand.Parameters.AddWithValue("@SBU", SBU)
        cmdCommand.Parameters.AddWithValue("@Telephone", Telephone)
        cmdCommand.Parameters.AddWithValue("@FaxCode", FaxCode)
        cmdCommand.Parameters.AddWithValue("@Email", Email)
        cmdCommand.Parameters.AddWithValue("@Access", Access)
        cmdCommand.Parameters.AddWithValue("@Accepted", Accepted)
        cmdCommand.Parameters.AddWithValue("@LastLoggedIn", LastLoggedIn)
        Dim strSQL As String = " UPDATE tbl_Users "
        strSQL += " SET EntityKey = @EntityKey, CustomerID = @CustomerID, Title = @Title, Name = @Name, Surname =@Surname, Position = @Position, Country = @Country, SBU = @SBU, Telephone = @Telephone, FaxCode = @FaxCode, Email = @Email, Password = @Password, Access = @Access, Accepted = @Accepted, LastLoggedIn = @LastLoggedIn "
        ' Only the row with this UserID changes. If no row matches, nothing is updated and the
        ' method still returns "True", since no error is raised.
        strSQL += " WHERE (UserID = @UserID) "
        cmdCommand.CommandText = strSQL
        cmdCommand.CommandType = CommandType.Text
        cmdCommand.Connection = conConn

        Try
            'Open the connection
            conConn.Open()

            'Fill the datatable
            Dim da As New SqlDataAdapter

            da.SelectCommand = cmdCommand
            ' Fill is used only to execute the UPDATE; the DataSet stays empty.
            da.Fill(ds)

            ReturnString = True

        Catch ex As Exception
            ReturnString = ex.Message
        Finally
            'Close the connection
            conConn.Close()
        End Try

        Return ReturnString

    End Function

    ''' <summary>
    ''' Changes only LastLoggedIn and leaves the password and other columns untouched. Returns
    ''' "True" or an exception message.
    ''' </summary>
    Public Function UpdateUserLastLoggedIn(ByVal UserID As Integer, ByVal LastLoggedIn As DateTime) As String
        'Create the datatable to work with
        Dim ReturnString As String = ""
        Dim ds As New DataSet
        Dim conConn As New SqlConnection
        conConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim cmdCommand As New SqlClient.SqlCommand

        'Setup the parameters of the updatequery
        cmdCommand.Parameters.AddWithValue("@UserID", UserID)
        cmdCommand.Parameters.AddWithValue("@LastLoggedIn", LastLoggedIn)
        Dim strSQL As String = " UPDATE tbl_Users "
        strSQL += " SET LastLoggedIn = @LastLoggedIn "
        strSQL += " WHERE (UserID = @UserID) "

        cmdCommand.CommandText = strSQL
        cmdCommand.CommandType = CommandType.Text
        cmdCommand.Connection = conConn

        Try
            'Open the connection
            conConn.Open()

            'Fill the datatable
            Dim da As New SqlDataAdapter

            da.SelectCommand = cmdCommand
            da.Fill(ds)

            ReturnString = True

        Catch ex As Exception
            ReturnString = ex.Message
        Finally
            'Close the connection
            conConn.Close()
        End Try

        Return ReturnString

    End Function

    ''' <summary>
    ''' Checks credentials against the decrypted stored password. It returns "True" or "False"
    ''' through Boolean-to-String conversion. If no row's Email matches, the loop ends without
    ''' assigning a result, so the function returns Nothing.
    ''' </summary>
    Public Function AuthenticateUser(ByVal Email As String, ByVal Password As String) As String
        Dim Found As Boolean = False
        ' An empty search string with Filter False makes GetAllUsers add no WHERE clause, so every
        ' user, accepted or not, is loaded and scanned here in memory.
        Dim data As DataSet = GetAllUsers("", False, False)

        For Each row As DataRow In data.Tables(0).Rows
            ' The Email match is an exact string comparison in .NET, not a SQL LIKE.
            If row("Email").ToString = Email Then
                Found = True
                If (Found) Then
                    ' Decrypt reverses the Encrypt call made at registration, so the comparison
                    ' below is done on plain text.
                    Dim storedPassword As String = CydanexCRM.CryptoHelper.Decrypt(row.Item("Password"))

                    If storedPassword = Password Then
                        AuthenticateUser = True
                        ' Both branches exit at the first row whose Email matches. Any later row
                        ' with the same Email is never checked.
                        Exit Function
                    Else
                        AuthenticateUser = False
                        Exit Function
                    End If
                Else
                    Exit For
                End If

            End If
        Next
    End Function

    ''' <summary>
    ''' Builds the WHERE clause from two independent switches. A non-empty SearchString adds a
    ''' substring match across several columns, and Filter adds an exact match on Accepted. If both
    ''' are off, the whole table is returned.
    ''' </summary>
    Public Function GetAllUsers(ByVal SearchString As String, ByVal Accepted As Boolean, ByVal Filter As Boolean) As DataSet

        'Create the datatable to work with
        Dim ds As New DataSet
        Dim conConn As New SqlConnection
        conConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim cmdCommand As New SqlClient.SqlCommand

        'Setup the parameters of the selectquery
        cmdCommand.Parameters.AddWithValue("@Searchstring", "%" & SearchString & "%")
        cmdCommand.Parameters.AddWithValue("@Accepted", Accepted)

        Dim strSQL As String = " SELECT * FROM tbl_Users "

        If SearchString <> "" Then
            ' CustomerID is cast to text so the same substring pattern applies to it. For example,
            ' searching "12" matches CustomerID 3120 as well as a surname containing "12".
            strSQL += " WHERE (Title LIKE @Searchstring OR Name LIKE @Searchstring OR Surname LIKE @Searchstring OR Email LIKE @Searchstring OR Position LIKE @SearchString  OR CAST(CustomerID AS VARCHAR) LIKE @Searchstring OR EntityKey LIKE @SearchString) "
            If Filter Then
                ' With both switches on, e.g. SearchString "ab", Filter True and Accepted False,
                ' the query returns only unaccepted users where some listed column contains "ab".
                strSQL += " AND (Accepted = @Accepted) "
            End If
        ElseIf Filter Then
            ' With Filter on and no search text, Accepted becomes the only condition.
            strSQL += " WHERE (Accepted = @Accepted) "
        End If

        cmdCommand.CommandText = strSQL
        cmdCommand.CommandType = CommandType.Text
        cmdCommand.Connection = conConn

        Try
            'Open the connection
            conConn.Open()

            'Fill the datatable
            Dim da As New SqlDataAdapter

            da.SelectCommand = cmdCommand
            da.Fill(ds)

            GetAllUsers = ds

        Catch ex As Exception
            ' Throw rethrows the original exception with its stack trace. The Finally block still
            ' closes the connection first.
            Throw

        Finally
            'Close the connection
            conConn.Close()
        End Try

    End Function
    ''' <summary>
    ''' Returns a DataSet whose first table holds the rows with this UserID, or no rows if none
    ''' exists. Errors are rethrown, as in GetAllUsers.
    ''' </summary>
    Public Function GetSpecUser(ByVal UserID As Integer) As DataSet
        'Create the datatable to work with
        Dim ds As New DataSet
        Dim conConn As New SqlConnection
        conConn.ConnectionString = WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString()
        Dim cmdCommand As New SqlClient.SqlCommand

        'Setup the parameters of the selectquery
        cmdCommand.Parameters.AddWithValue("@UserID", UserID)

        Dim strSQL As String = " SELECT * FROM tbl_Users "
        strSQL += " WHERE UserID = @UserID "

        cmdCommand.CommandText = strSQL
        cmdCommand.CommandType = CommandType.Text
        cmdCommand.Connection = conConn

        Try
            'Open the connection
            conConn.Open()

            'Fill the datatable
            Dim da As New SqlDataAdapter

            da.SelectCommand = cmdCommand
            da.Fill(ds)

            GetSpecUser = ds

        Catch ex As Exception
            ' Database errors propagate to the caller here, unlike the write methods, which return
            ' the message text.
            Throw

        Finally

            'Close the connection
            conConn.Close()

        End Try
    End Function


End Class
