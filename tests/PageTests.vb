''' <summary>
''' xUnit tests drive the admin site over HTTP with the Site fixture, which IClassFixture creates
''' once and shares across every test in this class. They cover login and the remember-me cookie,
''' rights-based redirects, editing ApplicationDetails rows with photo uploads, validation and a
''' fixed master, and adding UserType rows. Each test acts through HttpClient requests. It then
''' checks the returned HTML, the redirect target read by Location, or the stored row read back with
''' Site.Query. The tests that edit ApplicationDetails work on rows made by Site.NewRow and use the
''' id it returns.
''' </summary>
Public Class PageTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' The helper demands a 302 Found before reading the header, so a test fails here when a page
    ''' answers with content instead of a redirect. OriginalString keeps the target as sent, such as
    ''' /Admin/login.aspx.
    ''' </summary>
    Private Shared Function Location(ByVal r As HttpResponseMessage) As String
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Return r.Headers.Location.OriginalString
    End Function

    ' Security

    <Fact>
    Public Sub EditPageSendsToLoginWhichLeadsBackAndRemembersTheUser()
        Dim c As HttpClient = Site.NewClient()
        ' Without a login the edit page redirects to login.aspx. The later login must lead back to
        ' this exact URL, query string included.
        Assert.Equal("/Admin/login.aspx", Location(c.GetAsync("ApplicationDetailsedit.aspx?DetailsID=1").Result))
        ' A non-empty rememberme value makes login.aspx add the autologin cookie to this same
        ' redirect response, whose Set-Cookie headers are reused below.
        Dim r As HttpResponseMessage = Site.Post(c, "login.aspx", "username", "admin", "password", "admin123", "rememberme", "a")
        Assert.Equal("/Admin/ApplicationDetailsedit.aspx?DetailsID=1", Location(r))
        Dim html As String = Site.GetPage(c, "ApplicationDetailsedit.aspx?DetailsID=1")
        Assert.Contains("<title>Travel System Centralized</title>", html)
        Assert.Contains("id=""x_DetailsID"" value=""1""", html)

        ' A later visit with only the cookie of "remember me" is logged in again
        Dim jar As New CookieContainer()
        ' All Set-Cookie headers of the login response are joined with commas, the form that
        ' CookieContainer.SetCookies parses.
        jar.SetCookies(New Uri(Site.Url), String.Join(",", r.Headers.GetValues("Set-Cookie")))
        Dim later As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = jar}) With {.BaseAddress = New Uri(Site.Url)}
        ' Replacing the session id means the session from the login cannot be reused, so the check
        ' below passes only through the remember-me cookie.
        jar.Add(New Uri(Site.Url), New Cookie("ASP.NET_SessionId", "none")) ' A new session
        Assert.Contains("id=""x_DetailsID"" value=""1""", Site.GetPage(later, "ApplicationDetailsedit.aspx?DetailsID=1"))
    End Sub

    ''' <summary>
    ''' Each refused post must leave the user logged out, which the last request confirms by its
    ''' redirect to login. The empty-field messages follow the order of checks in login.aspx, user
    ''' ID first.
    ''' </summary>
    <Fact>
    Public Sub LoginRefusesWrongPasswordAndEmptyFields()
        Dim c As HttpClient = Site.NewClient()
        Assert.Contains("Incorrect user ID or password", Site.Post(c, "login.aspx", "username", "admin", "password", "wrong").Content.ReadAsStringAsync().Result)
        Assert.Contains("Please enter user ID", Site.Post(c, "login.aspx", "username", "", "password", "x").Content.ReadAsStringAsync().Result)
        Assert.Contains("Please enter password", Site.Post(c, "login.aspx", "username", "admin", "password", "").Content.ReadAsStringAsync().Result)
        Assert.Equal("/Admin/login.aspx", Location(c.GetAsync("UserTypeadd.aspx").Result))
    End Sub

    <Fact>
    Public Sub UserWithoutEditRightIsSentToList()
        ' The editor account logs in but lacks edit and add rights, so each page sends it to its
        ' table's list page instead of to login.
        Dim c As HttpClient = Site.LogIn("editor", "editor123")
        Assert.Equal("/Admin/ApplicationDetailslist.aspx", Location(c.GetAsync("ApplicationDetailsedit.aspx?DetailsID=1").Result))
        Assert.Equal("/Admin/UserTypelist.aspx", Location(c.GetAsync("UserTypeadd.aspx").Result))
    End Sub

    ' Edit job

    <Fact>
    Public Sub EditShowsRowAndSavesChanges()
        ' The assertions rely on the new row starting with Tittle_EN "en" and ApplicationID 1
        ' (Hajj).
        Dim id As Long = Site.NewRow("pic.png")
        Dim c As HttpClient = Site.LogIn("admin", "admin123")
        Dim html As String = Site.GetPage(c, "ApplicationDetailsedit.aspx?DetailsID=" & id)
        Assert.Contains("id=""x_Tittle_EN"" size=""30"" maxlength=""255"" value=""en""", html)
        Assert.Contains("<option value=""1"" selected=""selected"">Hajj</option>", html)
        Assert.Contains("<option value=""2"">Umrah</option>", html)
        Assert.Contains("<a href=""/uploads/pic.png"" target=""_blank"">pic.png</a>", html)

        ' With Nothing and 0, no file is posted. A save that passes validation redirects to the
        ' list.
        Assert.Equal("/Admin/ApplicationDetailslist.aspx", Location(Site.PostEdit(c, id, Nothing, 0, "x_ApplicationID", "2", "x_Tittle_AR", "new ar", "x_Tittle_EN", "new en", "x_Sort", "9", "x_Show", "1")))
        Dim row As Object() = Site.Query("SELECT ApplicationID, Tittle_AR, Tittle_EN, Sort, Show, UserID_Edit, Date_Edit, Photo FROM ApplicationDetails WHERE DetailsID = " & id)
        ' The first six columns are compared as one array, so the numbers must be Long (2L, 9L,
        ' 1L) to count as equal. Date_Edit must fall within the last minute.
        Assert.Equal(New Object() {2L, "new ar", "new en", 9L, 1L, 1L}, row.Take(6).ToArray())
        Assert.InRange(CDate(row(6)), DateTime.Now.AddMinutes(-1), DateTime.Now)
        Assert.Equal("pic.png", CStr(row(7)))
        ' The success message appears on the next page rendered, here an unrelated one.
        Assert.Contains("Update succeeded", Site.GetPage(c, "UserTypeadd.aspx"))

        ' "No" posts "0", which hides the row
        Site.PostEdit(c, id, Nothing, 0, "x_Show", "0")
        Assert.Equal(0L, Site.Query("SELECT Show FROM ApplicationDetails WHERE DetailsID = " & id)(0))
    End Sub

    <Fact>
    Public Sub PhotoIsSavedUnderFreeNameReplacedAndRemoved()
        ' The other row takes p.png first, so the same name posted for id must become p(1).png.
        ' The results below show that a_Photo 3 replaces the photo and 2 removes it.
        Dim id As Long = Site.NewRow(Nothing), other As Long = Site.NewRow(Nothing)
        Dim c As HttpClient = Site.LogIn("admin", "admin123")
        Dim uploads As String = Path.Combine(Site.Root, "src/uploads/")
        Site.PostEdit(c, other, "p.png", 10, "a_Photo", "3")
        Site.PostEdit(c, id, "p.png", 10, "a_Photo", "3")
        Assert.Equal("p(1).png", CStr(Site.Query("SELECT Photo FROM ApplicationDetails WHERE DetailsID = " & id)(0)))
        Assert.True(File.Exists(uploads & "p.png") AndAlso File.Exists(uploads & "p(1).png"))

        Site.PostEdit(c, id, "q.png", 10, "a_Photo", "3")
        Assert.Equal("q.png", CStr(Site.Query("SELECT Photo FROM ApplicationDetails WHERE DetailsID = " & id)(0)))
        ' Replacing the photo deletes the row's previous file.
        Assert.False(File.Exists(uploads & "p(1).png"))

        Site.PostEdit(c, id, Nothing, 0, "a_Photo", "2")
        Assert.IsType(Of DBNull)(Site.Query("SELECT Photo FROM ApplicationDetails WHERE DetailsID = " & id)(0))
        Assert.False(File.Exists(uploads & "q.png"))
    End Sub

    <Fact>
    Public Sub InvalidFormComesBackWithValuesAndEveryMessage()
        Dim id As Long = Site.NewRow(Nothing)
        Dim c As HttpClient = Site.LogIn("admin", "admin123")
        ' One post with several bad fields must report all of them at once, in form order, joined
        ' by <br />, and echo back what was typed.
        Dim html As String = Site.PostEdit(c, id, Nothing, 0, "x_ApplicationID", "", "x_Tittle_AR", "", "x_TabName_AR", "", "x_Sort", "1.5", "x_Tittle_EN", "typed").Content.ReadAsStringAsync().Result
        Assert.Contains("Please enter required field - ApplicationID<br />Please enter required field - Tittle_AR<br />Please enter required field - TabName_AR<br />Incorrect integer value - Sort", html)
        Assert.Contains("value=""typed""", html)
        Assert.Contains("value=""1.5""", html)
        ' An empty Sort gives the required-field message rather than the integer one.
        Assert.Contains("Please enter required field - Sort", Site.PostEdit(c, id, Nothing, 0, "x_Sort", "").Content.ReadAsStringAsync().Result)
        ' Neither invalid post changed the row, so Tittle_EN and Sort keep the values they had at
        ' creation.
        Assert.Equal(New Object() {"en", 5L}, Site.Query("SELECT Tittle_EN, Sort FROM ApplicationDetails WHERE DetailsID = " & id))
    End Sub

    <Fact>
    Public Sub FileOfWrongTypeOrTooLargeIsRefused()
        Dim id As Long = Site.NewRow(Nothing)
        Dim c As HttpClient = Site.LogIn("admin", "admin123")
        ' The file type and size are checked before anything is saved. 2000001 bytes is one over
        ' the limit, while exactly 2000000 is accepted and redirects, so the limit is inclusive.
        Assert.Contains("File type is not allowed.", Site.PostEdit(c, id, "virus.exe", 10, "a_Photo", "3").Content.ReadAsStringAsync().Result)
        Assert.Contains("Max. file size (2000000 bytes) exceeded.", Site.PostEdit(c, id, "big.png", 2000001, "a_Photo", "3").Content.ReadAsStringAsync().Result)
        Assert.IsType(Of DBNull)(Site.Query("SELECT Photo FROM ApplicationDetails WHERE DetailsID = " & id)(0))
        Assert.Equal(HttpStatusCode.Found, Site.PostEdit(c, id, "full.png", 2000000, "a_Photo", "3").StatusCode)
    End Sub

    <Fact>
    Public Sub UnknownOrMissingKeyGoesBackToList()
        Dim c As HttpClient = Site.LogIn("admin", "admin123")
        ' An id with no row and a missing id both lead back to the list. The "No records found"
        ' message shows on the next page opened.
        Assert.Equal("/Admin/ApplicationDetailslist.aspx", Location(c.GetAsync("ApplicationDetailsedit.aspx?DetailsID=999999").Result))
        Assert.Contains("No records found", Site.GetPage(c, "UserTypeadd.aspx"))
        Assert.Equal("/Admin/ApplicationDetailslist.aspx", Location(c.GetAsync("ApplicationDetailsedit.aspx").Result))
    End Sub

    <Fact>
    Public Sub MasterFixesTheApplicationAlsoOnThePost()
        Dim id As Long = Site.NewRow(Nothing)
        Dim c As HttpClient = Site.LogIn("admin", "admin123")
        ' showmaster=Application with ApplicationID=2 fixes the master, so the application is
        ' shown as text with a hidden input instead of a select. After a post that fails on Sort
        ' x, the page must keep that fixed form.
        Dim html As String = Site.GetPage(c, "ApplicationDetailsedit.aspx?showmaster=Application&ApplicationID=2&DetailsID=" & id)
        Assert.Contains("<div>Umrah</div>" & vbCrLf & "<input type=""hidden"" id=""x_ApplicationID"" name=""x_ApplicationID"" value=""2"" />", html)
        Assert.DoesNotContain("<select", html)
        html = Site.PostEdit(c, id, Nothing, 0, "x_ApplicationID", "2", "x_Sort", "x").Content.ReadAsStringAsync().Result
        Assert.Contains("<div>Umrah</div>", html)
        Assert.DoesNotContain("<select", html)
    End Sub

    ' Add job

    <Fact>
    Public Sub AddInsertsUserType()
        Dim c As HttpClient = Site.LogIn("admin", "admin123")
        Assert.Contains("<title>Travel System Centralized</title>", Site.GetPage(c, "UserTypeadd.aspx"))
        ' a_add A selects the add action. The insert then redirects to the UserType list, and the
        ' row stores Sort 7 and Show 1.
        Assert.Equal("/Admin/UserTypelist.aspx", Location(Site.Post(c, "UserTypeadd.aspx", "a_add", "A", "x_UserTypeName", "Guide", "x_Sort", "7", "x_Show", "1")))
        Assert.Equal(New Object() {7L, 1L}, Site.Query("SELECT Sort, Show FROM UserType WHERE UserTypeName = 'Guide'"))
        Assert.Contains("Add succeeded", Site.GetPage(c, "UserTypeadd.aspx"))
    End Sub

    <Fact>
    Public Sub AddRefusesSortThatIsNoWholeNumber()
        Dim c As HttpClient = Site.LogIn("admin", "admin123")
        ' A Sort of "abc" is refused before any insert: the page shows the message and keeps both
        ' typed values, and Site.Query finds no row.
        Dim html As String = Site.Post(c, "UserTypeadd.aspx", "a_add", "A", "x_UserTypeName", "Nope", "x_Sort", "abc").Content.ReadAsStringAsync().Result
        Assert.Contains("<p class=""ewErrorMessage"">Incorrect integer value - Sort</p>", html)
        Assert.Contains("value=""Nope""", html)
        Assert.Contains("value=""abc""", html)
        Assert.Null(Site.Query("SELECT * FROM UserType WHERE UserTypeName = 'Nope'"))
    End Sub
End Class
