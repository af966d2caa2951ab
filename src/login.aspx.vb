Partial Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized

    ' Page object
    Public login_page As clogin

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The constructor reuses Language and Conn when they already exist. Page_Init must run
        ' before Page_Main, because Page_Main reads the Security and ObjForm objects that
        ' Page_Init creates.
        login_page = New clogin(Me)
        CurrentPage = login_page
        login_page.Page_Init()
        ' Buffering holds the page's output back, so Page_Terminate can still clear it and
        ' redirect after a successful login.
        Response.Buffer = True
        ew_Header(False)
        login_page.Page_Main()
    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Page_Unload can run when the page object was never created, hence the check. Dispose
        ' ends in Page_Terminate with an empty url, which only cleans up.
        If login_page IsNot Nothing Then login_page.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class clogin
        Inherits AspNetMakerPage
        Implements IDisposable

        ' User name as typed
        Public Username As String = ""

        '
        ' Failure Message
        '
        Public Property FailureMessage As String
            Get
                Return CType(ew_Session("Travel_System_Centralized_Failure_Message"), String)
            End Get
            Set(ByVal v As String)
                ' The setter does not assign v directly. It passes the stored message to
                ' ew_AddMessage and saves whatever sMessage then holds back to the session.
                ' Convert.ToString turns a missing entry into an empty string.
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        '
        ' Show Message
        '
        Public Sub ShowMessage()
            Dim sFailureMessage As String = FailureMessage
            If ew_NotEmpty(sFailureMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ' The message is cleared only after it is written, so each one is shown once.
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message
            End If
        End Sub

        '
        ' Page Is Terminated
        '
        Public Sub Page_Terminate(ByVal url As String)
            ' The order is: the parent's unload hook, then disposal of the connection, then the
            ' redirect. With an empty url only the first two steps run.
            ParentPage.Page_Unloaded()

            ' Clean up and close database connection
            Conn.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()
            ' A request without a username field, such as the first GET, only shows the form and
            ' sets no message.
            If Not ObjForm.HasValue("username") Then Exit Sub ' Show the form
            Username = ObjForm.GetValue("username")
            Dim Password As String = ObjForm.GetValue("password")
            ' The checks run in order, so with both fields empty only the user ID message is set.
            ' ValidateUser is called only when both fields are filled.
            If ew_Empty(Username) Then
                FailureMessage = Language.Phrase("EnterUid")
            ElseIf ew_Empty(Password) Then
                FailureMessage = Language.Phrase("EnterPwd")
            ElseIf Security.ValidateUser(Username, Password) Then

                ' Remember me: keep what AutoLogin needs for a year
                If ObjForm.GetValue("rememberme") <> "" Then
                    ' Any non-empty rememberme value counts, and HttpOnly keeps the cookie away
                    ' from page scripts.
                    Dim Cookie As New HttpCookie(cAdvancedSecurity.EW_COOKIE_AUTOLOGIN)
                    Cookie("username") = Username
                    Cookie("password") = Password
                    Cookie.Expires = DateTime.Now.AddDays(365)
                    Cookie.HttpOnly = True
                    HttpContext.Current.Response.Cookies.Add(Cookie)
                End If

                ' Go to the page that sent the user here
                Page_Terminate(If(ew_NotEmpty(Security.LastUrl), Security.LastUrl, "UserTypeadd.aspx"))
            Else
                ' On success the branch above redirects to Security.LastUrl, or to
                ' UserTypeadd.aspx when that is empty, so the form comes back only after a
                ' refusal.
                FailureMessage = Language.Phrase("InvalidUidPwd")
            End If
        End Sub

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "login"
            m_PageObjName = "login_page"
            m_PageObjTypeName = "clogin"

            ' Initialize language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Open connection to the database
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        '
        ' Initialize page object
        '
        Public Sub Page_Init()
            Security = New cAdvancedSecurity(Me)
            ObjForm = New cFormObj()
            Me.ParentPage.Page_Loading()
        End Sub

        '
        ' Page Unload
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            Page_Terminate("")
        End Sub
    End Class
End Class
