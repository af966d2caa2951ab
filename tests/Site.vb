' Starts the program with the start command, as a user does, and drives its pages over HTTP
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Four directories above the test binaries, where start.sh and run/db.sqlite are looked up.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    Public Const Url As String = "http://127.0.0.1:8080/Admin/"
    Private ReadOnly Program As Process

    Public Sub New()
        ' Standard output is redirected so that the constructor can read what start.sh prints.
        Program = Process.Start(New ProcessStartInfo("bash", Path.Combine(Root, "start.sh")) With {.RedirectStandardOutput = True})
        Do
            Dim line As String = Program.StandardOutput.ReadLine()
            If line Is Nothing Then Throw New Exception("start.sh ended before the site answered")
            If line.StartsWith("http://") Then Exit Do
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, so programs started by bash stop along with it.
        Program.Kill(True)
    End Sub

    Public Shared Function NewClient() As HttpClient
        ' Redirects are not followed, so tests see a 302 as it is sent. Each client has its own
        ' cookie jar, which keeps its own session.
        Return New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(Url)}
    End Function

    Public Shared Function Post(ByVal client As HttpClient, ByVal page As String, ByVal ParamArray fields As String()) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        ' Fields are name, value pairs. An odd count fails on the last name, and a repeated name
        ' keeps its later value.
        For i As Integer = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return client.PostAsync(page, New FormUrlEncodedContent(form)).Result
    End Function

    Public Shared Function LogIn(ByVal user As String, ByVal password As String) As HttpClient
        LogIn = NewClient()
        ' A successful login answers 302 Found, and the returned client keeps the session cookie
        ' it set.
        Assert.Equal(HttpStatusCode.Found, Post(LogIn, "login.aspx", "username", user, "password", password).StatusCode)
    End Function

    Public Shared Function GetPage(ByVal client As HttpClient, ByVal page As String) As String
        Return client.GetStringAsync(page).Result
    End Function

    ' Posts the edit form of a row: the fields given over the valid values of a new row
    Public Shared Function PostEdit(ByVal client As HttpClient, ByVal id As Long, ByVal file As String, ByVal fileSize As Integer, ByVal ParamArray fields As String()) As HttpResponseMessage
        ' Defaults a valid edit needs; id becomes its decimal text.
        Dim form As New Dictionary(Of String, String) From {{"a_edit", "U"}, {"x_DetailsID", id}, {"x_ApplicationID", "1"}, {"x_Tittle_AR", "ar"}, {"x_TabName_AR", "tab"}, {"x_Sort", "5"}, {"a_Photo", "1"}}
        For i As Integer = 0 To fields.Length - 1 Step 2
            ' Given fields replace these defaults or add to them.
            form(fields(i)) = fields(i + 1)
        Next
        Dim content As New MultipartFormDataContent()
        For Each field As KeyValuePair(Of String, String) In form
            content.Add(New StringContent(field.Value), field.Key)
        Next
        ' Uploads fileSize zero bytes under the name file; a fileSize of 0 sends an empty file.
        If file IsNot Nothing Then content.Add(New ByteArrayContent(New Byte(fileSize - 1) {}), "x_Photo", file)
        Return client.PostAsync("ApplicationDetailsedit.aspx", content).Result
    End Function

    ' The database of the running program
    Public Shared Function Query(ByVal sql As String) As Object()
        Using db As New Microsoft.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Root, "run/db.sqlite"))
            db.Open()
            Using cmd As New Microsoft.Data.Sqlite.SqliteCommand(sql, db), r As Microsoft.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                ' Only the first row is returned, and Nothing when there is none.
                If Not r.Read() Then Return Nothing
                Dim row(r.FieldCount - 1) As Object
                r.GetValues(row)
                Return row
            End Using
        End Using
    End Function

    ' A row of ApplicationDetails of its own for a test
    Public Shared Function NewRow(ByVal photo As String) As Long
        ' The insert gives no rows, so the row read is the SELECT's, and field 0 is the new row's
        ' id.
        Return Query("INSERT INTO ApplicationDetails (ApplicationID, Tittle_AR, Tittle_EN, TabName_AR, Photo, Sort, Show) VALUES (1, 'ar', 'en', 'tab', " & If(photo Is Nothing, "NULL", "'" & photo & "'") & ", 5, 0); SELECT last_insert_rowid()")(0)
    End Function
End Class
