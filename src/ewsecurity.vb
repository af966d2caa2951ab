'
' Security: the logged-in user, kept in the session, and the rights of the user's type on a
' table, from dbo.UserTypePermissions
'
Public Class cAdvancedSecurity
    Public Const EW_SESSION_STATUS As String = "Travel_System_Centralized_Status"
    Public Const EW_COOKIE_AUTOLOGIN As String = "Travel_System_Centralized_AutoLogin"

    Public CanAdd As Boolean = False
    Public CanEdit As Boolean = False
    Public CurrentUserID As Object

    Public Sub New(ByVal APage As AspNetMakerPage)
    End Sub

    Public Function IsLoggedIn() As Boolean
        Return Convert.ToString(ew_Session(EW_SESSION_STATUS)) = "login"
    End Function

    ' Log the user in when user name and password match a row of dbo.Users
    Public Function ValidateUser(ByVal Username As String, ByVal Password As String) As Boolean
        Dim Params As New OrderedDictionary
        Params("UserName") = Username
        Params("Password") = Password
        Using dr As Data.SqlClient.SqlDataReader = Conn.GetDataReader("SELECT [UserID], [UserTypeID] FROM [dbo].[Users] WHERE [UserName] = @UserName AND [Password] = @Password", Params)
            If Not dr.Read() Then Return False
            ew_Session(EW_SESSION_STATUS) = "login"
            ew_Session("Travel_System_Centralized_UserID") = dr("UserID")
            ew_Session("Travel_System_Centralized_UserTypeID") = dr("UserTypeID")
        End Using
        Return True
    End Function

    ' Log in again with what "remember me" kept in the cookie
    Public Sub AutoLogin()
        Dim Cookie As HttpCookie = HttpContext.Current.Request.Cookies(EW_COOKIE_AUTOLOGIN)
        If Cookie IsNot Nothing AndAlso ew_NotEmpty(Cookie("username")) Then ValidateUser(Cookie("username"), Cookie("password"))
    End Sub

    Public Sub SaveLastUrl()
        ew_Session("Travel_System_Centralized_LastUrl") = HttpContext.Current.Request.RawUrl
    End Sub

    Public ReadOnly Property LastUrl() As String
        Get
            Return Convert.ToString(ew_Session("Travel_System_Centralized_LastUrl"))
        End Get
    End Property

    ' Rights of the current user's type on the table
    Public Sub LoadCurrentUserLevel(ByVal Table As String)
        CanAdd = False
        CanEdit = False
        If Not IsLoggedIn() Then Exit Sub
        Dim Params As New OrderedDictionary
        Params("UserTypeID") = ew_Session("Travel_System_Centralized_UserTypeID")
        Params("TableName") = Table
        Using dr As Data.SqlClient.SqlDataReader = Conn.GetDataReader("SELECT [CanAdd], [CanEdit] FROM [dbo].[UserTypePermissions] WHERE [UserTypeID] = @UserTypeID AND [TableName] = @TableName", Params)
            If dr.Read() Then
                CanAdd = ew_ConvertToBool(dr("CanAdd"))
                CanEdit = ew_ConvertToBool(dr("CanEdit"))
            End If
        End Using
    End Sub

    Public Sub LoadUserID()
        CurrentUserID = ew_Session("Travel_System_Centralized_UserID")
    End Sub

    ' Table Permission Loading event
    Public Sub TablePermission_Loading()

    End Sub

    ' Table Permission Loaded event
    Public Sub TablePermission_Loaded()

    End Sub

    ' User ID Loading event
    Public Sub UserID_Loading()

    End Sub

    ' User ID Loaded event
    Public Sub UserID_Loaded()

    End Sub
End Class
