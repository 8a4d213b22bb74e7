''' <summary>
''' Reads and writes complaint records in the SQL Server table tbl_Complaints, using the connection
''' string named CydanexConnectionString from the web configuration. A ComplaintData object carries
''' one record. AddComplaintDataParameters turns every public property of that object into a named
''' SQL parameter, and InsertComplaint and UpdateComplaint both call it before running their own
''' statement, so property names and the @-names in their SQL must agree. The two write methods
''' catch every exception and return a string: the new identity, "True", or the exception's message.
''' The two read methods return a filled DataSet and rethrow failures. Each method opens its own
''' connection and closes it in Finally, so calls share no connection state and need no set order.
''' </summary>
Public Class Complaints

    ''' <summary>
    ''' Flat carrier for one tbl_Complaints row. Every public property here becomes an @-parameter
    ''' through reflection. Adding a property is harmless unless the SQL names it, but renaming one
    ''' breaks any statement that still uses the old @-name.
    ''' </summary>
    Public Class ComplaintData
        ''' <summary>
        ''' Not used by the INSERT, where the database assigns the identity and InsertComplaint
        ''' returns it. UpdateComplaint uses it only in its WHERE clause to pick the row to
        ''' overwrite.
        ''' </summary>
        Public Property ComplaintID As Integer
        Public Property Entity As String
        Public Property Document As String = ""
        Public Property Originator As String
        Public Property ComplaintNumberUser As String
        Public Property ComplaintNumberSeq As String
        Public Property ComplaintNumberYear As String
        Public Property ReceivedFromAgainst As String
        Public Property Customer As String
        Public Property ComplaintDateDate As Date?
        Public Property ReceivedBy As String
        Public Property PublicorPrivate As String
        Public Property ComplaintType As String
        Public Property ContactTelephone As String
        Public Property ContactName As String
        Public Property ContactMobile As String
        Public Property ContactEmail As String
        Public Property SiteName As String
        Public Property ProductIssueOrComplaint As String
        Public Property ProductName As String
        Public Property Reason As String
        Public Property ProductManager As String
        Public Property ComplaintDetails As String
        Public Property BatchNumber As String
        Public Property Department As String
        ''' <summary>
        ''' Nullable value types such as this box to Nothing when they have no value, and
        ''' AddComplaintDataParameters sends those as SQL NULL. An unset Quantity therefore stores
        ''' NULL, not 0.
        ''' </summary>
        Public Property Quantity As Integer?
        Public Property ResponsiblePerson As String
        Public Property DescriptionofProblem As String
        Public Property DetailsOfProblem As String
        Public Property ImmediteActionTaken As String
        Public Property ImmediateActionBy As String
        ''' <summary>
        ''' This name and falsetificationsSent below are used exactly as spelled by both writers'
        ''' SQL. A rename has to be made in the property, the column list and the @-parameter
        ''' together.
        ''' </summary>
        Public Property PersonsToBefalsetified As String
        Public Property falsetificationsSent As Boolean?
        ''' <summary>
        ''' Nothing in this class ties this count to how many of the five numbered investigation
        ''' slots below are filled; it is stored as given.
        ''' </summary>
        Public Property NumberofInvestigations As Integer?
        ''' <summary>
        ''' Investigations are five fixed groups of seven fields, numbered 1 to 5. A sixth would
        ''' need new properties plus matching entries in the INSERT column list, the VALUES list and
        ''' the UPDATE SET list.
        ''' </summary>
        Public Property InvestigationDescription1 As String
        Public Property InvestigationAssignedTo1 As String
        Public Property InvestigationDueDate1Date As Date?
        Public Property InvestigationCompletedDate1Date As Date?
        Public Property InvestigationSpecification1 As String
        Public Property InvestigationResults1 As String
        Public Property InvestigationComments1 As String
        Public Property InvestigationDescription2 As String
        Public Property InvestigationAssignedTo2 As String
        Public Property InvestigationDueDate2Date As Date?
        Public Property InvestigationCompletedDate2Date As Date?
        Public Property InvestigationSpecification2 As String
        Public Property InvestigationResults2 As String
        Public Property InvestigationComments2 As String
        Public Property InvestigationDescription3 As String
        Public Property InvestigationAssignedTo3 As String
        Public Property InvestigationDueDate3Date As Date?
        Public Property InvestigationCompletedDate3Date As Date?
        Public Property InvestigationSpecification3 As String
        Public Property InvestigationResults3 As String
        Public Property InvestigationComments3 As String
        Public Property InvestigationDescription4 As String
        Public Property InvestigationAssignedTo4 As String
        Public Property InvestigationDueDate4Date As Date?
        Public Property InvestigationCompletedDate4Date As Date?
        Public Property InvestigationSpecification4 As String
        Public Property InvestigationResults4 As String
        Public Property InvestigationComments4 As String
        Public Property InvestigationDescription5 As String
        Public Property InvestigationAssignedTo5 As String
        Public Property InvestigationDueDate5Date As Date?
        Public Property InvestigationCompletedDate5Date As Date?
        Public Property InvestigationSpecification5 As String
        Public Property InvestigationResults5 As String
        Public Property InvestigationComments5 As String
        ''' <summary>
        ''' Unlike the numbered slots, the date properties of this group have no trailing "Date" in
        ''' their names, and their columns are named the same way.
        ''' </summary>
        Public Property NewInvestigationDescription As String
        Public Property NewInvestigationAssignedTo As String
        Public Property NewInvestigationDueDate As Date?
        Public Property NewInvestigationCompletedDate As Date?
        Public Property NewInvestigationSpecification As String
        Public Property NewInvestigationResults As String
        Public Property ComplaintValid As Boolean?
        Public Property NumberofCorrectiveActions As Integer?
        ''' <summary>
        ''' Corrective actions follow the same five-slot pattern as investigations. Field names are
        ''' not uniform across slots: slot 1 uses PersoNotifiedofCorrectiveAction1, and slot 5 uses
        ''' FalsetificationofCorrectiveActionsSent5. The SQL repeats these spellings, so they must
        ''' stay in step.
        ''' </summary>
        Public Property CorrectiveActionDescription1 As String
        Public Property CorrectiveActionDue1Date As Date?
        Public Property CorrectiveActionAssignedTo1 As String
        Public Property CorrectiveActionCompletedDate1Date As Date?
        Public Property PersoNotifiedofCorrectiveAction1 As String
        ''' <summary>
        ''' Typed as String, not Boolean, even though the name suggests a sent flag. Whatever text
        ''' the caller puts here is stored as is.
        ''' </summary>
        Public Property NotificationofCorrectiveActionsSent1 As String
        Public Property ActiontoEliminateCause1 As String
        Public Property CorrectiveActionDescription2 As String
        Public Property CorrectiveActionDue2Date As Date?
        Public Property CorrectiveActionAssignedTo2 As String
        Public Property CorrectiveActionCompletedDate2Date As Date?
        Public Property PersonNotifiedofCorrectiveAction2 As String
        Public Property NotificationofCorrectiveActionsSent2 As String
        Public Property ActiontoEliminateCause2 As String
        Public Property CorrectiveActionDescription3 As String
        Public Property CorrectiveActionDue3Date As Date?
        Public Property CorrectiveActionAssignedTo3 As String
        Public Property CorrectiveActionCompletedDate3Date As Date?
        Public Property PersonNotifiedofCorrectiveAction3 As String
        Public Property NotificationofCorrectiveActionsSent3 As String
        Public Property ActiontoEliminateCause3 As String
        Public Property CorrectiveActionDescription4 As String
        Public Property CorrectiveActionDue4Date As Date?
        Public Property CorrectiveActionAssignedTo4 As String
        Public Property CorrectiveActionCompletedDate4Date As Date?
        Public Property PersonNotifiedofCorrectiveAction4 As String
        Public Property NotificationofCorrectiveActionsSent4 As String
        Public Property ActiontoEliminateCause4 As String
        Public Property CorrectiveActionDescription5 As String
        Public Property CorrectiveActionDue5Date As Date?
        Public Property CorrectiveActionAssignedTo5 As String
        Public Property CorrectiveActionCompletedDate5Date As Date?
        Public Property PersonNotifiedofCorrectiveAction5 As String
        Public Property FalsetificationofCorrectiveActionsSent5 As String
        Public Property ActiontoEliminateCause5 As String
        ''' <summary>
        ''' Final disposition, feedback and sign-off fields are single values, not numbered slots.
        ''' Their dates are nullable, so an unset date is stored as NULL.
        ''' </summary>
        Public Property FinalDispositionDueDateDate As Date?
        Public Property FinalDispositionAssignedTo As String
        Public Property FinalDispositionCompletionDateDate As Date?
        Public Property PersonNotifiedofFinalDisposition As String
        Public Property FinalDispositionfalsetificationsSent As String
        Public Property RelevantReports As String
        Public Property CustomerSupplierFeedback As String
        ''' <summary>
        ''' Spelled CustomerSuppierContact in both the property and the SQL, and bound by that exact
        ''' name.
        ''' </summary>
        Public Property CustomerSuppierContact As String
        Public Property FeedbackDueDateDate As Date?
        Public Property FeedbackAssignedTo As String
        Public Property FeedbackCompletionDateDate As Date?
        Public Property PersonNotifiedofFeedback As String
        Public Property CustomerSupplierResponse As String
        Public Property CustomerFeedbackDateDate As Date?
        Public Property CustomerFeedbackAttachments As String
        Public Property CustomerEmail As String
        Public Property CustomerComments As String
        Public Property FinalSignOffDetails As String
        ''' <summary>
        ''' GetAllComplaint filters on this column by exact equality, so the text stored here
        ''' decides which list query a complaint appears in.
        ''' </summary>
        Public Property FinalSignOffStatus As String
        Public Property FinalSignOffGroup As String
        Public Property FinalSignOffDateDate As Date?

    End Class

    Public Sub AddComplaintDataParameters(cmd As SqlClient.SqlCommand, complaint As ComplaintData)
        ' Clearing first lets a command object be reused without keeping stale or duplicate
        ' parameters from an earlier call.
        cmd.Parameters.Clear()
        Dim type As Type = complaint.GetType()
        ' The order of properties returned here does not matter, because SQL Server binds the
        ' parameters by name, not by position.
        Dim properties As System.Reflection.PropertyInfo() = type.GetProperties()
        For Each item As System.Reflection.PropertyInfo In properties
            Dim ParameterName As String = "@" & item.Name
            ' Reference-type properties holding Nothing, and nullable properties without a value,
            ' both come back as Nothing here.
            Dim value As Object = item.GetValue(complaint, Nothing)
            ' A parameter whose Value is Nothing is treated by SqlClient as not supplied. Mapping
            ' Nothing to DBNull.Value instead sends an explicit SQL NULL for that column.
            If value Is Nothing Then
                cmd.Parameters.AddWithValue(ParameterName, DBNull.Value)
            Else
                ' AddWithValue infers the SQL type from the runtime value: String becomes
                ' NVarChar, Date becomes DateTime, Integer becomes Int and Boolean becomes Bit.
                cmd.Parameters.AddWithValue(ParameterName, value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Inserts a new complaint and returns the identity value the database generated, as a string.
    ''' If anything inside the Try fails, it returns the exception's message instead, so callers
    ''' receive a string for both outcomes.
    ''' </summary>
    Public Function InsertComplaint(complaint As ComplaintData) As String
        ' Stays "" only if the Try finishes without reaching either assignment below. In practice
        ' it is always overwritten, by the ID or by an error message.
        Dim ReturnID As String = ""
        Dim CydanexDataSet As New DataSet
        Dim CydanexConnection As New SqlClient.SqlConnection
        ' If the named connection string is missing from configuration, the lookup returns Nothing
        ' and ToString throws. That happens before the Try, so the exception reaches the caller
        ' instead of being returned as a message.
        CydanexConnection.ConnectionString = Web.Configuration.WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        Dim CydanexCommand As New SqlClient.SqlCommand
        ' Adds a parameter for every property, including @ComplaintID, which this INSERT never
        ' references. SQL Server ignores declared parameters that the statement does not use.
        AddComplaintDataParameters(CydanexCommand, complaint)

        Dim strSQL As String = ""
        ' Columns and values are matched by position. The Nth column gets the Nth value, so any
        ' insert, removal or reorder must be made in the same place in both lists.
        strSQL &= "INSERT INTO tbl_Complaints "
        ' The column DocumentID takes @Document, and later ComplaintDate takes @ComplaintDateDate.
        ' These are the two places where a column name and its parameter name differ.
        strSQL &= "  (  Entity, DocumentID, Originator, "
        strSQL &= "    ComplaintNumberUser, ComplaintNumberSeq, ComplaintNumberYear, "
        strSQL &= "    ReceivedFromAgainst, Customer, ComplaintDate, ReceivedBy, "
        strSQL &= "    PublicorPrivate, ComplaintType, ContactTelephone, ContactName, "
        strSQL &= "    ContactMobile, ContactEmail, SiteName, ProductIssueOrComplaint, "
        strSQL &= "    ProductName, Reason, ProductManager, ComplaintDetails, "
        strSQL &= "    BatchNumber, Department, Quantity, ResponsiblePerson, "
        strSQL &= "    DescriptionofProblem, DetailsOfProblem, ImmediteActionTaken, "
        strSQL &= "    ImmediateActionBy, PersonsToBefalsetified, falsetificationsSent, "
        strSQL &= "    NumberofInvestigations, "
        strSQL &= "    InvestigationDescription1, InvestigationAssignedTo1, InvestigationDueDate1Date, InvestigationCompletedDate1Date, InvestigationSpecification1, InvestigationResults1, InvestigationComments1, "
        strSQL &= "    InvestigationDescription2, InvestigationAssignedTo2, InvestigationDueDate2Date, InvestigationCompletedDate2Date, InvestigationSpecification2, InvestigationResults2, InvestigationComments2, "
        strSQL &= "    InvestigationDescription3, InvestigationAssignedTo3, InvestigationDueDate3Date, InvestigationCompletedDate3Date, InvestigationSpecification3, InvestigationResults3, InvestigationComments3, "
        strSQL &= "    InvestigationDescription4, InvestigationAssignedTo4, InvestigationDueDate4Date, InvestigationCompletedDate4Date, InvestigationSpecification4, InvestigationResults4, InvestigationComments4, "
        strSQL &= "    InvestigationDescription5, InvestigationAssignedTo5, InvestigationDueDate5Date, InvestigationCompletedDate5Date, InvestigationSpecification5, InvestigationResults5, InvestigationComments5, "
        strSQL &= "    NewInvestigationDescription, NewInvestigationAssignedTo, NewInvestigationDueDate, NewInvestigationCompletedDate, NewInvestigationSpecification, NewInvestigationResults, "
        strSQL &= "    ComplaintValid, NumberofCorrectiveActions, "
        strSQL &= "    CorrectiveActionDescription1, CorrectiveActionDue1Date, CorrectiveActionAssignedTo1, CorrectiveActionCompletedDate1Date, PersoNotifiedofCorrectiveAction1, NotificationofCorrectiveActionsSent1, ActiontoEliminateCause1, "
        strSQL &= "    CorrectiveActionDescription2, CorrectiveActionDue2Date, CorrectiveActionAssignedTo2, CorrectiveActionCompletedDate2Date, PersonNotifiedofCorrectiveAction2, NotificationofCorrectiveActionsSent2, ActiontoEliminateCause2, "
        strSQL &= "    CorrectiveActionDescription3, CorrectiveActionDue3Date, CorrectiveActionAssignedTo3, CorrectiveActionCompletedDate3Date, PersonNotifiedofCorrectiveAction3, NotificationofCorrectiveActionsSent3, ActiontoEliminateCause3, "
        strSQL &= "    CorrectiveActionDescription4, CorrectiveActionDue4Date, CorrectiveActionAssignedTo4, CorrectiveActionCompletedDate4Date, PersonNotifiedofCorrectiveAction4, NotificationofCorrectiveActionsSent4, ActiontoEliminateCause4, "
        strSQL &= "    CorrectiveActionDescription5, CorrectiveActionDue5Date, CorrectiveActionAssignedTo5, CorrectiveActionCompletedDate5Date, PersonNotifiedofCorrectiveAction5, FalsetificationofCorrectiveActionsSent5, ActiontoEliminateCause5, "
        strSQL &= "    FinalDispositionDueDateDate, FinalDispositionAssignedTo, FinalDispositionCompletionDateDate, PersonNotifiedofFinalDisposition, FinalDispositionfalsetificationsSent, "
        strSQL &= "    RelevantReports, CustomerSupplierFeedback, CustomerSuppierContact, "
        strSQL &= "    FeedbackDueDateDate, FeedbackAssignedTo, FeedbackCompletionDateDate, PersonNotifiedofFeedback, "
        strSQL &= "    CustomerSupplierResponse, CustomerFeedbackDateDate, CustomerFeedbackAttachments, "
        strSQL &= "    CustomerEmail, CustomerComments, "
        ' Every fragment starts with spaces or ends with a space or comma. That keeps the
        ' concatenated statement well formed, and new fragments need the same padding.
        strSQL &= "    FinalSignOffDetails, FinalSignOffStatus, FinalSignOffGroup, FinalSignOffDateDate ) "
        strSQL &= " VALUES "
        strSQL &= "   ( @Entity, @Document, @Originator, "
        strSQL &= "    @ComplaintNumberUser, @ComplaintNumberSeq, @ComplaintNumberYear, "
        strSQL &= "    @ReceivedFromAgainst, @Customer, @ComplaintDateDate, @ReceivedBy, "
        strSQL &= "    @PublicorPrivate, @ComplaintType, @ContactTelephone, @ContactName, "
        strSQL &= "    @ContactMobile, @ContactEmail, @SiteName, @ProductIssueOrComplaint, "
        strSQL &= "    @ProductName, @Reason, @ProductManager, @ComplaintDetails, "
        strSQL &= "    @BatchNumber, @Department, @Quantity, @ResponsiblePerson, "
        strSQL &= "    @DescriptionofProblem, @DetailsOfProblem, @ImmediteActionTaken, "
        strSQL &= "    @ImmediateActionBy, @PersonsToBefalsetified, @falsetificationsSent, "
        strSQL &= "    @NumberofInvestigations, "
        strSQL &= "    @InvestigationDescription1, @InvestigationAssignedTo1, @InvestigationDueDate1Date, @InvestigationCompletedDate1Date, @InvestigationSpecification1, @InvestigationResults1, @InvestigationComments1, "
        strSQL &= "    @InvestigationDescription2, @InvestigationAssignedTo2, @InvestigationDueDate2Date, @InvestigationCompletedDate2Date, @InvestigationSpecification2, @InvestigationResults2, @InvestigationComments2, "
        strSQL &= "    @InvestigationDescription3, @InvestigationAssignedTo3, @InvestigationDueDate3Date, @InvestigationCompletedDate3Date, @InvestigationSpecification3, @InvestigationResults3, @InvestigationComments3, "
        strSQL &= "    @InvestigationDescription4, @InvestigationAssignedTo4, @InvestigationDueDate4Date, @InvestigationCompletedDate4Date, @InvestigationSpecification4, @InvestigationResults4, @InvestigationComments4, "
        strSQL &= "    @InvestigationDescription5, @InvestigationAssignedTo5, @InvestigationDueDate5Date, @InvestigationCompletedDate5Date, @InvestigationSpecification5, @InvestigationResults5, @InvestigationComments5, "
        strSQL &= "    @NewInvestigationDescription, @NewInvestigationAssignedTo, @NewInvestigationDueDate, @NewInvestigationCompletedDate, @NewInvestigationSpecification, @NewInvestigationResults, "
        strSQL &= "    @ComplaintValid, @NumberofCorrectiveActions, "
        strSQL &= "    @CorrectiveActionDescription1, @CorrectiveActionDue1Date, @CorrectiveActionAssignedTo1, @CorrectiveActionCompletedDate1Date, @PersoNotifiedofCorrectiveAction1, @NotificationofCorrectiveActionsSent1, @ActiontoEliminateCause1, "
        strSQL &= "    @CorrectiveActionDescription2, @CorrectiveActionDue2Date, @CorrectiveActionAssignedTo2, @CorrectiveActionCompletedDate2Date, @PersonNotifiedofCorrectiveAction2, @NotificationofCorrectiveActionsSent2, @ActiontoEliminateCause2, "
        strSQL &= "    @CorrectiveActionDescription3, @CorrectiveActionDue3Date, @CorrectiveActionAssignedTo3, @CorrectiveActionCompletedDate3Date, @PersonNotifiedofCorrectiveAction3, @NotificationofCorrectiveActionsSent3, @ActiontoEliminateCause3, "
        strSQL &= "    @CorrectiveActionDescription4, @CorrectiveActionDue4Date, @CorrectiveActionAssignedTo4, @CorrectiveActionCompletedDate4Date, @PersonNotifiedofCorrectiveAction4, @NotificationofCorrectiveActionsSent4, @ActiontoEliminateCause4, "
        strSQL &= "    @CorrectiveActionDescription5, @CorrectiveActionDue5Date, @CorrectiveActionAssignedTo5, @CorrectiveActionCompletedDate5Date, @PersonNotifiedofCorrectiveAction5, @FalsetificationofCorrectiveActionsSent5, @ActiontoEliminateCause5, "
        strSQL &= "    @FinalDispositionDueDateDate, @FinalDispositionAssignedTo, @FinalDispositionCompletionDateDate, @PersonNotifiedofFinalDisposition, @FinalDispositionfalsetificationsSent, "
        strSQL &= "    @RelevantReports, @CustomerSupplierFeedback, @CustomerSuppierContact, "
        strSQL &= "    @FeedbackDueDateDate, @FeedbackAssignedTo, @FeedbackCompletionDateDate, @PersonNotifiedofFeedback, "
        strSQL &= "    @CustomerSupplierResponse, @CustomerFeedbackDateDate, @CustomerFeedbackAttachments, "
        strSQL &= "    @CustomerEmail, @CustomerComments, "
        strSQL &= "    @FinalSignOffDetails, @FinalSignOffStatus, @FinalSignOffGroup, @FinalSignOffDateDate ) "
        ' Runs in the same batch and scope as the INSERT, so SCOPE_IDENTITY returns the identity
        ' of this row, not one created by a trigger. It is a numeric value, so a new row 42 is
        ' read back as the string "42".
        strSQL &= " SELECT SCOPE_IDENTITY() AS ReturnID "

        CydanexCommand.CommandText = strSQL
        CydanexCommand.CommandType = CommandType.Text
        ' The command and the connection are created in this call and never shared. Each insert
        ' uses its own connection from the pool.
        CydanexCommand.Connection = CydanexConnection

        Try
            ' Opening inside the Try means a connection failure is also returned as a message, not
            ' thrown.
            CydanexConnection.Open()
            Dim dataAdapter As New SqlClient.SqlDataAdapter

            dataAdapter.SelectCommand = CydanexCommand
            ' Fill executes the whole batch. The INSERT produces no result set, so table 0 of the
            ' DataSet is the one-row, one-column result of the SELECT.
            dataAdapter.Fill(CydanexDataSet)

            ' Reads the identity from the only row of the SELECT's result. If the insert fails,
            ' control jumps to the Catch before this line runs.
            ReturnID = CydanexDataSet.Tables(0).Rows(0).Item("ReturnID").ToString

        Catch ex As Exception
            ' The caller gets only the message text: the exception type and stack trace are
            ' dropped here.
            ReturnID = ex.Message

        Finally
            ' Runs on both success and failure, so the connection always goes back to the pool.
            ' Closing a connection that never opened does nothing.
            CydanexConnection.Close()
        End Try

        Return ReturnID
    End Function

    ''' <summary>
    ''' Overwrites every column of the row whose ComplaintID equals complaint.ComplaintID with the
    ''' object's current values. Unset properties therefore write NULL, and "" for Document, rather
    ''' than keeping what the row already held. Returns "True" on success or the exception's message
    ''' on failure.
    ''' </summary>
    Public Function UpdateComplaint(complaint As ComplaintData) As String
        Dim ReturnMessage As String = ""
        Dim CydanexDataSet As New DataSet
        Dim CydanexConnection As New SqlClient.SqlConnection
        ' As in InsertComplaint, a missing connection string throws here, outside the Try, so it
        ' reaches the caller.
        CydanexConnection.ConnectionString = Web.Configuration.WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        Dim CydanexCommand As New SqlClient.SqlCommand
        ' This uses the same parameter builder as InsertComplaint, so one property change affects
        ' both statements.
        AddComplaintDataParameters(CydanexCommand, complaint)

        Dim strSQL As String = ""
        ' Every SET fragment after this one starts with spaces and ends with a comma. The last one
        ' has no comma, and the WHERE fragment starts with a space.
        strSQL &= "UPDATE tbl_Complaints SET"
        strSQL &= "    Entity = @Entity,"
        ' The same two renamed mappings as the insert: DocumentID from @Document, and below,
        ' ComplaintDate from @ComplaintDateDate.
        strSQL &= "    DocumentID = @Document,"
        strSQL &= "    Originator = @Originator,"
        strSQL &= "    ComplaintNumberUser = @ComplaintNumberUser,"
        strSQL &= "    ComplaintNumberSeq = @ComplaintNumberSeq,"
        strSQL &= "    ComplaintNumberYear = @ComplaintNumberYear,"
        strSQL &= "    ReceivedFromAgainst = @ReceivedFromAgainst,"
        strSQL &= "    Customer = @Customer,"
        strSQL &= "    ComplaintDate = @ComplaintDateDate,"
        strSQL &= "    ReceivedBy = @ReceivedBy,"
        strSQL &= "    PublicorPrivate = @PublicorPrivate,"
        strSQL &= "    ComplaintType = @ComplaintType,"
        strSQL &= "    ContactTelephone = @ContactTelephone,"
        strSQL &= "    ContactName = @ContactName,"
        strSQL &= "    ContactMobile = @ContactMobile,"
        strSQL &= "    ContactEmail = @ContactEmail,"
        strSQL &= "    SiteName = @SiteName,"
        strSQL &= "    ProductIssueOrComplaint = @ProductIssueOrComplaint,"
        strSQL &= "    ProductName = @ProductName,"
        strSQL &= "    Reason = @Reason,"
        strSQL &= "    ProductManager = @ProductManager,"
        strSQL &= "    ComplaintDetails = @ComplaintDetails,"
        strSQL &= "    BatchNumber = @BatchNumber,"
        strSQL &= "    Department = @Department,"
        strSQL &= "    Quantity = @Quantity,"
        strSQL &= "    ResponsiblePerson = @ResponsiblePerson,"
        strSQL &= "    DescriptionofProblem = @DescriptionofProblem,"
        strSQL &= "    DetailsOfProblem = @DetailsOfProblem,"
        strSQL &= "    ImmediteActionTaken = @ImmediteActionTaken,"
        strSQL &= "    ImmediateActionBy = @ImmediateActionBy,"
        strSQL &= "    PersonsToBefalsetified = @PersonsToBefalsetified,"
        strSQL &= "    falsetificationsSent = @falsetificationsSent,"
        strSQL &= "    NumberofInvestigations = @NumberofInvestigations,"
        strSQL &= "    InvestigationDescription1 = @InvestigationDescription1,"
        strSQL &= "    InvestigationAssignedTo1 = @InvestigationAssignedTo1,"
        strSQL &= "    InvestigationDueDate1Date = @InvestigationDueDate1Date,"
        strSQL &= "    InvestigationCompletedDate1Date = @InvestigationCompletedDate1Date,"
        strSQL &= "    InvestigationSpecification1 = @InvestigationSpecification1,"
        strSQL &= "    InvestigationResults1 = @InvestigationResults1,"
        strSQL &= "    InvestigationComments1 = @InvestigationComments1,"
        strSQL &= "    InvestigationDescription2 = @InvestigationDescription2,"
        strSQL &= "    InvestigationAssignedTo2 = @InvestigationAssignedTo2,"
        strSQL &= "    InvestigationDueDate2Date = @InvestigationDueDate2Date,"
        strSQL &= "    InvestigationCompletedDate2Date = @InvestigationCompletedDate2Date,"
        strSQL &= "    InvestigationSpecification2 = @InvestigationSpecification2,"
        strSQL &= "    InvestigationResults2 = @InvestigationResults2,"
        strSQL &= "    InvestigationComments2 = @InvestigationComments2,"
        strSQL &= "    InvestigationDescription3 = @InvestigationDescription3,"
        strSQL &= "    InvestigationAssignedTo3 = @InvestigationAssignedTo3,"
        strSQL &= "    InvestigationDueDate3Date = @InvestigationDueDate3Date,"
        strSQL &= "    InvestigationCompletedDate3Date = @InvestigationCompletedDate3Date,"
        strSQL &= "    InvestigationSpecification3 = @InvestigationSpecification3,"
        strSQL &= "    InvestigationResults3 = @InvestigationResults3,"
        strSQL &= "    InvestigationComments3 = @InvestigationComments3,"
        strSQL &= "    InvestigationDescription4 = @InvestigationDescription4,"
        strSQL &= "    InvestigationAssignedTo4 = @InvestigationAssignedTo4,"
        strSQL &= "    InvestigationDueDate4Date = @InvestigationDueDate4Date,"
        strSQL &= "    InvestigationCompletedDate4Date = @InvestigationCompletedDate4Date,"
        strSQL &= "    InvestigationSpecification4 = @InvestigationSpecification4,"
        strSQL &= "    InvestigationResults4 = @InvestigationResults4,"
        strSQL &= "    InvestigationComments4 = @InvestigationComments4,"
        strSQL &= "    InvestigationDescription5 = @InvestigationDescription5,"
        strSQL &= "    InvestigationAssignedTo5 = @InvestigationAssignedTo5,"
        strSQL &= "    InvestigationDueDate5Date = @InvestigationDueDate5Date,"
        strSQL &= "    InvestigationCompletedDate5Date = @InvestigationCompletedDate5Date,"
        strSQL &= "    InvestigationSpecification5 = @InvestigationSpecification5,"
        strSQL &= "    InvestigationResults5 = @InvestigationResults5,"
        strSQL &= "    InvestigationComments5 = @InvestigationComments5,"
        strSQL &= "    NewInvestigationDescription = @NewInvestigationDescription,"
        strSQL &= "    NewInvestigationAssignedTo = @NewInvestigationAssignedTo,"
        strSQL &= "    NewInvestigationDueDate = @NewInvestigationDueDate,"
        strSQL &= "    NewInvestigationCompletedDate = @NewInvestigationCompletedDate,"
        strSQL &= "    NewInvestigationSpecification = @NewInvestigationSpecification,"
        strSQL &= "    NewInvestigationResults = @NewInvestigationResults,"
        strSQL &= "    ComplaintValid = @ComplaintValid,"
        strSQL &= "    NumberofCorrectiveActions = @NumberofCorrectiveActions,"
        strSQL &= "    CorrectiveActionDescription1 = @CorrectiveActionDescription1,"
        strSQL &= "    CorrectiveActionDue1Date = @CorrectiveActionDue1Date,"
        strSQL &= "    CorrectiveActionAssignedTo1 = @CorrectiveActionAssignedTo1,"
        strSQL &= "    CorrectiveActionCompletedDate1Date = @CorrectiveActionCompletedDate1Date,"
        strSQL &= "    PersoNotifiedofCorrectiveAction1 = @PersoNotifiedofCorrectiveAction1,"
        strSQL &= "    NotificationofCorrectiveActionsSent1 = @NotificationofCorrectiveActionsSent1,"
        strSQL &= "    ActiontoEliminateCause1 = @ActiontoEliminateCause1,"
        strSQL &= "    CorrectiveActionDescription2 = @CorrectiveActionDescription2,"
        strSQL &= "    CorrectiveActionDue2Date = @CorrectiveActionDue2Date,"
        strSQL &= "    CorrectiveActionAssignedTo2 = @CorrectiveActionAssignedTo2,"
        strSQL &= "    CorrectiveActionCompletedDate2Date = @CorrectiveActionCompletedDate2Date,"
        strSQL &= "    PersonNotifiedofCorrectiveAction2 = @PersonNotifiedofCorrectiveAction2,"
        strSQL &= "    NotificationofCorrectiveActionsSent2 = @NotificationofCorrectiveActionsSent2,"
        strSQL &= "    ActiontoEliminateCause2 = @ActiontoEliminateCause2,"
        strSQL &= "    CorrectiveActionDescription3 = @CorrectiveActionDescription3,"
        strSQL &= "    CorrectiveActionDue3Date = @CorrectiveActionDue3Date,"
        strSQL &= "    CorrectiveActionAssignedTo3 = @CorrectiveActionAssignedTo3,"
        strSQL &= "    CorrectiveActionCompletedDate3Date = @CorrectiveActionCompletedDate3Date,"
        strSQL &= "    PersonNotifiedofCorrectiveAction3 = @PersonNotifiedofCorrectiveAction3,"
        strSQL &= "    NotificationofCorrectiveActionsSent3 = @NotificationofCorrectiveActionsSent3,"
        strSQL &= "    ActiontoEliminateCause3 = @ActiontoEliminateCause3,"
        strSQL &= "    CorrectiveActionDescription4 = @CorrectiveActionDescription4,"
        strSQL &= "    CorrectiveActionDue4Date = @CorrectiveActionDue4Date,"
        strSQL &= "    CorrectiveActionAssignedTo4 = @CorrectiveActionAssignedTo4,"
        strSQL &= "    CorrectiveActionCompletedDate4Date = @CorrectiveActionCompletedDate4Date,"
        strSQL &= "    PersonNotifiedofCorrectiveAction4 = @PersonNotifiedofCorrectiveAction4,"
        strSQL &= "    NotificationofCorrectiveActionsSent4 = @NotificationofCorrectiveActionsSent4,"
        strSQL &= "    ActiontoEliminateCause4 = @ActiontoEliminateCause4,"
        strSQL &= "    CorrectiveActionDescription5 = @CorrectiveActionDescription5,"
        strSQL &= "    CorrectiveActionDue5Date = @CorrectiveActionDue5Date,"
        strSQL &= "    CorrectiveActionAssignedTo5 = @CorrectiveActionAssignedTo5,"
        strSQL &= "    CorrectiveActionCompletedDate5Date = @CorrectiveActionCompletedDate5Date,"
        strSQL &= "    PersonNotifiedofCorrectiveAction5 = @PersonNotifiedofCorrectiveAction5,"
        strSQL &= "    FalsetificationofCorrectiveActionsSent5 = @FalsetificationofCorrectiveActionsSent5,"
        strSQL &= "    ActiontoEliminateCause5 = @ActiontoEliminateCause5,"
        strSQL &= "    FinalDispositionDueDateDate = @FinalDispositionDueDateDate,"
        strSQL &= "    FinalDispositionAssignedTo = @FinalDispositionAssignedTo,"
        strSQL &= "    FinalDispositionCompletionDateDate = @FinalDispositionCompletionDateDate,"
        strSQL &= "    PersonNotifiedofFinalDisposition = @PersonNotifiedofFinalDisposition,"
        strSQL &= "    FinalDispositionfalsetificationsSent = @FinalDispositionfalsetificationsSent,"
        strSQL &= "    RelevantReports = @RelevantReports,"
        strSQL &= "    CustomerSupplierFeedback = @CustomerSupplierFeedback,"
        strSQL &= "    CustomerSuppierContact = @CustomerSuppierContact,"
        strSQL &= "    FeedbackDueDateDate = @FeedbackDueDateDate,"
        strSQL &= "    FeedbackAssignedTo = @FeedbackAssignedTo,"
        strSQL &= "    FeedbackCompletionDateDate = @FeedbackCompletionDateDate,"
        strSQL &= "    PersonNotifiedofFeedback = @PersonNotifiedofFeedback,"
        strSQL &= "    CustomerSupplierResponse = @CustomerSupplierResponse,"
        strSQL &= "    CustomerFeedbackDateDate = @CustomerFeedbackDateDate,"
        strSQL &= "    CustomerFeedbackAttachments = @CustomerFeedbackAttachments,"
        strSQL &= "    CustomerEmail = @CustomerEmail,"
        strSQL &= "    CustomerComments = @CustomerComments,"
        strSQL &= "    FinalSignOffDetails = @FinalSignOffDetails,"
        strSQL &= "    FinalSignOffStatus = @FinalSignOffStatus,"
        strSQL &= "    FinalSignOffGroup = @FinalSignOffGroup,"
        ' The last assignment has no trailing comma. A column added after it has to add a comma to
        ' this line too.
        strSQL &= "    FinalSignOffDateDate = @FinalSignOffDateDate"
        ' Only rows whose ComplaintID matches the property are changed. If none match, nothing is
        ' written and no exception is raised.
        strSQL &= " WHERE ComplaintID = @ComplaintID "

        CydanexCommand.CommandText = strSQL
        CydanexCommand.CommandType = CommandType.Text
        ' The command and connection belong only to this call, as in InsertComplaint.
        CydanexCommand.Connection = CydanexConnection

        Try
            CydanexConnection.Open()
            Dim dataAdapter As New SqlClient.SqlDataAdapter

            dataAdapter.SelectCommand = CydanexCommand
            ' Fill is used here only to execute the statement. An UPDATE returns no result set, so
            ' the DataSet stays empty, and the number of affected rows is not read.
            dataAdapter.Fill(CydanexDataSet)

            ' The Boolean True is converted implicitly to the string "True". Callers therefore get
            ' "True" even when the WHERE clause matched no row.
            ReturnMessage = True

        Catch ex As Exception
            ' As with the insert, a failure is returned as message text. This string takes the
            ' place of "True", with no separate error flag.
            ReturnMessage = ex.Message

        Finally
            ' Always closes the connection, whether the update succeeded or failed.
            CydanexConnection.Close()
        End Try

        Return ReturnMessage
    End Function

    ''' <summary>
    ''' Fetches the complaint with the given ID as a DataSet. Table 0 holds the matching rows and is
    ''' empty when the ID does not exist.
    ''' </summary>
    Public Function GetSpecComplaint(ComplaintID As Integer) As DataSet
        Dim CydanexDataSet As New DataSet
        Dim CydanexConnection As New SqlClient.SqlConnection
        ' A missing connection string throws here, before the Try.
        CydanexConnection.ConnectionString = Web.Configuration.WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        Dim CydanexCommand As New SqlClient.SqlCommand

        ' The Integer argument is bound as an Int parameter, so the ID is compared as a number.
        CydanexCommand.Parameters.AddWithValue("@ComplaintID", ComplaintID)

        ' SELECT * returns the table's own column names, so values arrive as DocumentID and
        ' ComplaintDate, not as the ComplaintData names Document and ComplaintDateDate. Any
        ' mapping back to ComplaintData has to allow for that.
        Dim strSQL As String = " SELECT * FROM tbl_Complaints   "
        strSQL &= " WHERE (ComplaintID = @ComplaintID) "

        CydanexCommand.CommandText = strSQL
        CydanexCommand.CommandType = CommandType.Text
        CydanexCommand.Connection = CydanexConnection

        Try
            CydanexConnection.Open()
            Dim dataAdapter As New SqlClient.SqlDataAdapter

            dataAdapter.SelectCommand = CydanexCommand
            ' Fill adds a table even when no row matches, so Tables(0) exists and has zero rows.
            dataAdapter.Fill(CydanexDataSet)

            ' The result is assigned only inside Try. If the query throws, the exception is
            ' thrown on to the caller.
            GetSpecComplaint = CydanexDataSet

        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace, after the
            ' Finally below has closed the connection.
            Throw

        Finally
            ' Closes the connection on both paths, before the DataSet is returned or the exception
            ' leaves.
            CydanexConnection.Close()
        End Try

    End Function

    ''' <summary>
    ''' Lists complaints whose Entity matches either the entity key or the customer ID, and whose
    ''' FinalSignOffStatus equals Completed exactly. For example, EntityKey "ABC", CustomerID 17 and
    ''' Completed "Yes" return rows where Entity is "ABC" or "17" and the status is "Yes".
    ''' </summary>
    Public Function GetAllComplaint(EntityKey As String, CustomerID As Integer, Completed As String) As DataSet
        Dim CydanexDataSet As New DataSet
        Dim CydanexConnection As New SqlClient.SqlConnection
        ' As in the other methods, a missing connection string throws here, before the Try.
        CydanexConnection.ConnectionString = Web.Configuration.WebConfigurationManager.ConnectionStrings("CydanexConnectionString").ToString

        Dim CydanexCommand As New SqlClient.SqlCommand

        CydanexCommand.Parameters.AddWithValue("@EntityKey", EntityKey)
        ' The customer ID is converted to text so it can be compared with the Entity column, which
        ' also holds entity keys. The number 17 is compared as the string "17".
        CydanexCommand.Parameters.AddWithValue("@CustomerID", CustomerID.ToString)
        ' Completed is matched by plain equality. Rows whose FinalSignOffStatus is NULL never
        ' satisfy this comparison, whatever string is passed.
        CydanexCommand.Parameters.AddWithValue("@Completed", Completed)

        Dim strSQL As String = " SELECT * FROM tbl_Complaints "
        ' The inner parentheses group the two Entity tests, so the status filter applies to both
        ' branches of the OR.
        strSQL &= " WHERE ((Entity = @EntityKey) OR (Entity = @CustomerID)) AND (FinalSignOffStatus = @Completed) "

        CydanexCommand.CommandText = strSQL
        CydanexCommand.CommandType = CommandType.Text
        CydanexCommand.Connection = CydanexConnection

        Try
            CydanexConnection.Open()
            Dim dataAdapter As New SqlClient.SqlDataAdapter

            dataAdapter.SelectCommand = CydanexCommand
            ' All matching rows go into table 0. When none match, the table is present but empty.
            dataAdapter.Fill(CydanexDataSet)

            ' As in GetSpecComplaint, a failed query is thrown on to the caller.
            GetAllComplaint = CydanexDataSet

        Catch ex As Exception
            ' Rethrows the original exception unchanged, after the Finally has run.
            Throw

        Finally
            ' Closes the connection on both the success path and the exception path.
            CydanexConnection.Close()
        End Try

    End Function

End Class
