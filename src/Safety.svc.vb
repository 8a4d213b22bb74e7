' Stores and reads three kinds of records, PTO, checklist and SAR, each in its own table, plus the
' list of checklist types. Every method builds its own connection from the configured connection
' string and a SQL text command, runs it through SqlDataAdapter.Fill, and closes the connection in
' a Finally block. Insert and update methods report their outcome as a string: the new identity,
' "True", or an exception message. Read methods return the filled DataSet and rethrow any error.
' No state is kept between calls, so the methods have no required order.
Imports System.Data.SqlClient
Imports System.Web.Configuration.WebConfigurationManager

Public Class Safety

#Region "PTO"

    ''' <summary>
    ''' Adds one PTO row and returns its new identity as text, for example "17". On failure it
    ''' returns the exception message instead, so a caller can only tell the two apart by checking
    ''' whether the result is numeric.
    ''' </summary>
    Public Function InsertPTO(ByVal EntityKey As String,
                              ByVal DocumentID As String,
                              ByVal CustomerName As String,
                              ByVal DateCreated As Date,
                              ByVal Originator As String) As String

        Dim tmpresult As String = ""
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        ' If the "CydanexConnectionString" entry is missing, this lookup returns Nothing and
        ' ToString throws here. That happens before the Try, so the error reaches the caller
        ' instead of coming back as a message string.
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        ' AddWithValue infers each SQL type from the .NET value, so strings go as nvarchar and
        ' DateCreated as datetime. A Nothing string here would leave the parameter without a value
        ' rather than sending NULL.
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        SQLcmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        SQLcmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        SQLcmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        SQLcmd.Parameters.AddWithValue("@Originator", Originator)

        Dim SQLstr As String = " INSERT INTO tbl_PTO "
        SQLstr += " (EntityKey, DocumentID, CustomerName, DateCreated, Originator) "
        SQLstr += " VALUES "
        SQLstr += " (@EntityKey, @DocumentID, @CustomerName, @DateCreated, @Originator) "
        ' The INSERT and the SELECT run as one batch on one connection, so SCOPE_IDENTITY returns
        ' the identity generated by this INSERT. The SELECT's one-row result is the only result
        ' set Fill sees.
        SQLstr += "  SELECT SCOPE_IDENTITY() as ReturnId"

        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            ' Opening inside the Try means a bad server or login comes back as the message string
            ' rather than an exception.
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            ' DataRow lookup by name falls back to a case-insensitive match, so "ReturnID" finds
            ' the column aliased ReturnId. If the table has no identity column the value is
            ' DBNull, and ToString gives an empty string.
            tmpresult = SQLds.Tables(0).Rows(0).Item("ReturnID").ToString

        Catch ex As Exception
            tmpresult = ex.Message
        Finally
            ' Close runs on success, on error, and also when Open never succeeded, because closing
            ' an unopened connection does nothing.
            SQLconn.Close()
        End Try
        Return tmpresult
    End Function

    ''' <summary>
    ''' Overwrites all five data columns of the PTO row whose PTOID matches. It returns "True" when
    ''' the statement runs and the exception message otherwise.
    ''' </summary>
    Public Function UpdatePTO(ByVal PTOID As Integer,
                                ByVal EntityKey As String,
                                ByVal DocumentID As String,
                                ByVal CustomerName As String,
                                ByVal DateCreated As Date,
                                ByVal Originator As String) As String

        Dim tmpresult As String = ""
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@PTOID", PTOID)
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        SQLcmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        SQLcmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        SQLcmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        SQLcmd.Parameters.AddWithValue("@Originator", Originator)

        Dim SQLstr As String = " UPDATE tbl_PTO "
        SQLstr += " SET EntityKey = @EntityKey, DocumentID = @DocumentID, CustomerName = @CustomerName, DateCreated = @DateCreated, Originator = @Originator "
        SQLstr += " WHERE (PTOID = @PTOID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            ' An UPDATE produces no result set, so Fill only executes the statement and adds no
            ' table to SQLds.
            SQLadp.Fill(SQLds)

            ' Assigning the Boolean to a String stores "True". That happens even when no row has
            ' the given PTOID, because the affected-row count is never read.
            tmpresult = True

        Catch ex As Exception
            tmpresult = ex.Message
        Finally
            SQLconn.Close()
        End Try
        Return tmpresult
    End Function

    ''' <summary>
    ''' Returns a DataSet whose first table holds the PTO rows matching PTOID. That table has zero
    ''' rows when nothing matches.
    ''' </summary>
    Public Function GetSpecPTO(ByVal PTOID As Integer) As DataSet
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@PTOID", PTOID)

        Dim SQLstr As String = " SELECT * FROM tbl_PTO "
        SQLstr += " WHERE (PTOID = @PTOID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            ' The Return inside Try still runs the Finally block, so the connection is closed
            ' before the caller gets the DataSet.
            Return SQLds

        Catch ex As Exception
            ' The bare Throw rethrows the original exception with its stack trace intact, unlike
            ' the insert and update methods, which swallow the error.
            Throw
        Finally
            SQLconn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns PTO rows owned either by the given entity key or by the customer number.
    ''' </summary>
    Public Function GetAllPTO(ByVal EntityKey As String, ByVal CustomerID As Integer) As DataSet
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' The customer number is sent as text so that it can be compared with the string EntityKey
        ' column.
        SQLcmd.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)

        Dim SQLstr As String = " SELECT * FROM tbl_PTO "
        ' For EntityKey "ABC" and CustomerID 42, this returns every row whose EntityKey is "ABC"
        ' or "42". Rows matching both conditions appear once.
        SQLstr += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            Return SQLds

        Catch ex As Exception
            Throw
        Finally
            SQLconn.Close()
        End Try
    End Function

#End Region

#Region "Checklist"

    ''' <summary>
    ''' Same pattern as InsertPTO, with the extra ChecklistType and Description columns written to
    ''' tbl_Checklists. It returns the new identity or an exception message.
    ''' </summary>
    Public Function InsertChecklist(ByVal EntityKey As String,
                              ByVal DocumentID As String,
                              ByVal CustomerName As String,
                              ByVal DateCreated As Date,
                              ByVal Originator As String,
                              ByVal ChecklistType As String,
                              ByVal Description As String) As String

        Dim tmpresult As String = ""
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        SQLcmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        SQLcmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        SQLcmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        SQLcmd.Parameters.AddWithValue("@Originator", Originator)
        SQLcmd.Parameters.AddWithValue("@ChecklistType", ChecklistType)
        SQLcmd.Parameters.AddWithValue("@Description", Description)

        Dim SQLstr As String = " INSERT INTO tbl_Checklists "
        SQLstr += " (EntityKey, DocumentID, CustomerName, DateCreated, Originator, ChecklistType, Description) "
        SQLstr += " VALUES "
        SQLstr += " (@EntityKey, @DocumentID, @CustomerName, @DateCreated, @Originator, @ChecklistType, @Description) "
        ' As in the other inserts, SCOPE_IDENTITY limits the returned id to the row inserted by
        ' this batch.
        SQLstr += "  SELECT SCOPE_IDENTITY() as ReturnId"

        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            ' A failed insert never reaches this line; its exception message becomes the result
            ' instead.
            tmpresult = SQLds.Tables(0).Rows(0).Item("ReturnID").ToString

        Catch ex As Exception
            tmpresult = ex.Message
        Finally
            SQLconn.Close()
        End Try
        Return tmpresult
    End Function

    ''' <summary>
    ''' Rewrites every data column of one checklist row. It returns "True" or an exception message.
    ''' </summary>
    Public Function UpdateChecklist(ByVal CheckID As Integer,
                                ByVal EntityKey As String,
                                ByVal DocumentID As String,
                                ByVal CustomerName As String,
                                ByVal DateCreated As Date,
                                ByVal Originator As String,
                                ByVal ChecklistType As String,
                                ByVal Description As String) As String

        Dim tmpresult As String = ""
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@CheckID", CheckID)
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        SQLcmd.Parameters.AddWithValue("@DocumentID", DocumentID)
        SQLcmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        SQLcmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        SQLcmd.Parameters.AddWithValue("@Originator", Originator)
        SQLcmd.Parameters.AddWithValue("@ChecklistType", ChecklistType)
        SQLcmd.Parameters.AddWithValue("@Description", Description)

        Dim SQLstr As String = " UPDATE tbl_Checklists "
        SQLstr += " SET EntityKey = @EntityKey, DocumentID = @DocumentID, CustomerName = @CustomerName, DateCreated = @DateCreated, Originator = @Originator, ChecklistType = @ChecklistType, Description = @Description  "
        ' The method takes the key as CheckID, but the table's key column is ChecklistID, so only
        ' the parameter name differs.
        SQLstr += " WHERE (ChecklistID = @CheckID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            ' Stores "True" whether the UPDATE changed one row or none.
            tmpresult = True

        Catch ex As Exception
            tmpresult = ex.Message
        Finally
            SQLconn.Close()
        End Try
        Return tmpresult
    End Function

    ''' <summary>
    ''' Returns the checklist row matching ChecklistID, or a table with no rows if none exists.
    ''' </summary>
    Public Function GetSpecChecklist(ByVal ChecklistID As Integer) As DataSet
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@ChecklistID", ChecklistID)

        Dim SQLstr As String = " SELECT * FROM tbl_Checklists "
        SQLstr += " WHERE (ChecklistID = @ChecklistID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            Return SQLds

        Catch ex As Exception
            Throw
        Finally
            SQLconn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns checklist rows by the same "entity key or customer number as text" rule as
    ''' GetAllPTO.
    ''' </summary>
    Public Function GetAllChecklist(ByVal EntityKey As String, ByVal CustomerID As Integer) As DataSet
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        SQLcmd.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)

        Dim SQLstr As String = " SELECT * FROM tbl_Checklists "
        ' With CustomerID 0, rows whose EntityKey is the text "0" are also returned.
        SQLstr += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            Return SQLds

        Catch ex As Exception
            Throw
        Finally
            SQLconn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns every row of tbl_ChecklistTypes, with no filter and no parameters.
    ''' </summary>
    Public Function GetChecklistTypes() As DataSet
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand

        Dim SQLstr As String = " SELECT * FROM tbl_ChecklistTypes "

        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            Return SQLds

        Catch ex As Exception
            Throw
        Finally
            SQLconn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Adds one checklist type. It returns "True" when a numeric identity comes back, "False"
    ''' otherwise, and the exception message on error, rather than the new id.
    ''' </summary>
    Public Function InsertChecklistType(ByVal Type As String) As String

        ' Assigning False to a String stores "False", which is the result if the insert runs but
        ' yields no numeric identity.
        Dim tmpresult As String = False
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@Type", Type)

        Dim SQLstr As String = " INSERT INTO tbl_ChecklistTypes "
        SQLstr += " (Type) VALUES (@Type) "
        SQLstr += " SELECT SCOPE_IDENTITY() as ReturnId "

        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            ' IsNumeric is False for DBNull, so a table without an identity column leaves the
            ' result as "False" even though the row was inserted.
            If IsNumeric(SQLds.Tables(0).Rows(0)("ReturnId")) Then
                tmpresult = True
            End If

        Catch ex As Exception
            tmpresult = ex.Message
        Finally
            SQLconn.Close()
        End Try
        Return tmpresult
    End Function

#End Region

#Region "SAR"

    ''' <summary>
    ''' Adds one SAR row, using Description in place of DocumentID. It returns the new identity as
    ''' text or the exception message.
    ''' </summary>
    Public Function InsertSAR(ByVal EntityKey As String,
                              ByVal Description As String,
                              ByVal CustomerName As String,
                              ByVal DateCreated As Date,
                              ByVal Originator As String) As String

        Dim tmpresult As String = ""
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        SQLcmd.Parameters.AddWithValue("@Description", Description)
        SQLcmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        SQLcmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        SQLcmd.Parameters.AddWithValue("@Originator", Originator)

        Dim SQLstr As String = " INSERT INTO tbl_SAR "
        SQLstr += " (EntityKey, Description, CustomerName, DateCreated, Originator) "
        SQLstr += " VALUES "
        SQLstr += " (@EntityKey, @Description, @CustomerName, @DateCreated, @Originator) "
        SQLstr += "  SELECT SCOPE_IDENTITY() as ReturnId"

        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            ' Gives the identity from the SCOPE_IDENTITY result set, for example "5" for the fifth
            ' identity value.
            tmpresult = SQLds.Tables(0).Rows(0).Item("ReturnID").ToString

        Catch ex As Exception
            ' Callers must check the result for non-numeric text to notice a failed insert.
            tmpresult = ex.Message
        Finally
            SQLconn.Close()
        End Try
        Return tmpresult
    End Function

    ''' <summary>
    ''' Overwrites the data columns of the SAR row with this SARID. It returns "True" or an
    ''' exception message.
    ''' </summary>
    Public Function UpdateSAR(ByVal SARID As Integer,
                                ByVal EntityKey As String,
                                ByVal Description As String,
                                ByVal CustomerName As String,
                                ByVal DateCreated As Date,
                                ByVal Originator As String) As String

        Dim tmpresult As String = ""
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@SARID", SARID)
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        SQLcmd.Parameters.AddWithValue("@Description", Description)
        SQLcmd.Parameters.AddWithValue("@CustomerName", CustomerName)
        SQLcmd.Parameters.AddWithValue("@DateCreated", DateCreated)
        SQLcmd.Parameters.AddWithValue("@Originator", Originator)

        Dim SQLstr As String = " UPDATE tbl_SAR "
        SQLstr += " SET EntityKey = @EntityKey, Description = @Description, CustomerName = @CustomerName, DateCreated = @DateCreated, Originator = @Originator "
        SQLstr += " WHERE (SARID = @SARID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            ' No affected-row count is read, so an unknown SARID still yields "True".
            tmpresult = True

        Catch ex As Exception
            tmpresult = ex.Message
        Finally
            SQLconn.Close()
        End Try
        Return tmpresult
    End Function

    ''' <summary>
    ''' Returns the SAR row for SARID in the first table of a new DataSet. Any database error is
    ''' rethrown to the caller.
    ''' </summary>
    Public Function GetSpecSAR(ByVal SARID As Integer) As DataSet
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@SARID", SARID)

        Dim SQLstr As String = " SELECT * FROM tbl_SAR "
        SQLstr += " WHERE (SARID = @SARID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            Return SQLds

        Catch ex As Exception
            Throw
        Finally
            SQLconn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns SAR rows matching the entity key or the customer number.
    ''' </summary>
    Public Function GetAllSAR(ByVal EntityKey As String, ByVal CustomerID As Integer) As DataSet
        Dim SQLds As New DataSet
        Dim SQLconn As New SqlClient.SqlConnection
        SQLconn.ConnectionString = ConnectionStrings("CydanexConnectionString").ToString

        Dim SQLcmd As New SqlClient.SqlCommand
        SQLcmd.Parameters.AddWithValue("@EntityKey", EntityKey)
        SQLcmd.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)

        Dim SQLstr As String = " SELECT * FROM tbl_SAR "
        ' Both conditions compare against the same EntityKey column, so a row is returned if its
        ' key equals either value.
        SQLstr += " WHERE (EntityKey = @EntityKey) OR (EntityKey = @CustomerID) "
        SQLcmd.CommandText = SQLstr
        SQLcmd.CommandType = CommandType.Text
        SQLcmd.Connection = SQLconn

        Try
            SQLconn.Open()
            Dim SQLadp As New SqlClient.SqlDataAdapter
            SQLadp.SelectCommand = SQLcmd
            SQLadp.Fill(SQLds)

            Return SQLds

        Catch ex As Exception
            ' Errors propagate to the caller, but the Finally block still closes the connection
            ' first.
            Throw
        Finally
            SQLconn.Close()
        End Try
    End Function

#End Region

End Class
