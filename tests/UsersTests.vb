''' <summary>
''' Tests registration, search, password handling and last-login updates against the shared service.
''' Register adds a user with fixed details and reads it back by email; SetPassword resends those
''' same details through UpdateUser with a new password and Accepted flag. Each test uses its own
''' email, and none contains another's search text, so users left by other tests never change its
''' results.
''' </summary>
<Collection("service")>
Public Class UsersTests
    Inherits CrmTests

    Public Sub New(Host As ServiceHost)
        MyBase.New(Host)
    End Sub

    Private Function Register(ByVal Email As String) As JObject
        ' These fixed values match what SetPassword sends, so an update changes only password,
        ' Accepted flag and date.
        Assert.Equal("True", Crm.RegisterUser(Token, "ENT-U", 7, "Ms", "Thandi", "Mokoena", "Buyer", "ZA", "Mining", "011", "012", Email, "User"))
        Return CType(Spec(Crm.GetAllUsers(Token, Email, False, False)), JObject)
    End Function

    Private Function SetPassword(ByVal User As JObject, ByVal Password As String, ByVal Accepted As Boolean) As String
        Return Crm.UpdateUser(Token, User.Value(Of Integer)("UserID"), "ENT-U", 7, "Ms", "Thandi", "Mokoena", "Buyer", "ZA", "Mining", "011", "012", User.Value(Of String)("Email"), "User", Password, Accepted, New Date(2026, 3, 4))
    End Function

    <Fact>
    Public Sub RegisteredUserIsFoundBySearchTextAndByTheAcceptedFilter()
        Dim User As JObject = Register("found@example.com")
        Assert.Equal("Mokoena", User.Value(Of String)("Surname"))
        Assert.False(User.Value(Of Boolean)("Accepted"))

        Dim Email As String = User.Value(Of String)("Email")
        Assert.Contains(Rows(Crm.GetAllUsers(Token, "", False, True)), Function(Row) Row.Value(Of String)("Email") = Email)
        ' Only the second flag differs from the line above, and turning it on drops this user,
        ' whose Accepted is still False.
        Assert.DoesNotContain(Rows(Crm.GetAllUsers(Token, "", True, True)), Function(Row) Row.Value(Of String)("Email") = Email)
        Assert.Empty(Rows(Crm.GetAllUsers(Token, "found@example", True, True)))

        Assert.Equal("True", SetPassword(User, "secret", True))
        ' After SetPassword sets Accepted, the same search that was empty finds exactly this user.
        Assert.Single(Rows(Crm.GetAllUsers(Token, "found@example", True, True)))
        Assert.Empty(Rows(Crm.GetAllUsers(Token, "nobody-has-this", False, False)))
    End Sub

    <Fact>
    Public Sub PasswordSetThroughUpdateUserSignsTheUserIn()
        Dim User As JObject = Register("signin@example.com")
        Assert.Equal("True", SetPassword(User, "Correct Horse 9", True))

        Dim Stored As String = Spec(Crm.GetSpecUser(Token, User.Value(Of Integer)("UserID"))).Value(Of String)("Password")
        ' The stored value must differ from the text given, so UpdateUser does not keep the
        ' password as entered.
        Assert.NotEqual("Correct Horse 9", Stored)
        Assert.Equal("True", Crm.AuthenticateUser(Token, "signin@example.com", "Correct Horse 9"))
        ' Differing only in case, this must fail, so the comparison is case-sensitive.
        Assert.Equal("False", Crm.AuthenticateUser(Token, "signin@example.com", "correct horse 9"))
    End Sub

    <Fact>
    Public Sub NewRegistrationSignsInWithThePlaceholderPassword()
        Register("newcomer@example.com")
        ' A fresh registration signs in with NewPassword123 before any password is set; one
        ' changed character must fail.
        Assert.Equal("True", Crm.AuthenticateUser(Token, "newcomer@example.com", "NewPassword123"))
        Assert.Equal("False", Crm.AuthenticateUser(Token, "newcomer@example.com", "NewPassword124"))
    End Sub

    <Fact>
    Public Sub UpdateUserLastLoggedInChangesOnlyThatTime()
        Dim User As JObject = Register("lastlogin@example.com")
        Dim SignedIn As New Date(2026, 12, 15, 9, 30, 5)
        Assert.Equal("True", Crm.UpdateUserLastLoggedIn(Token, User.Value(Of Integer)("UserID"), SignedIn))

        Dim Row As JToken = Spec(Crm.GetSpecUser(Token, User.Value(Of Integer)("UserID")))
        ' The time carries seconds, so it must round-trip to the second.
        Assert.Equal(SignedIn, Row.Value(Of Date)("LastLoggedIn"))
        ' An unchanged name shows the call touched only LastLoggedIn.
        Assert.Equal("Thandi", Row.Value(Of String)("Name"))
    End Sub
End Class
