'
' Base class of every page: the objects of the current request, the table objects, the global
' page events and the shared helper functions
'
Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ' Row types
    Public Const EW_ROWTYPE_VIEW As Integer = 1
    Public Const EW_ROWTYPE_ADD As Integer = 2
    Public Const EW_ROWTYPE_EDIT As Integer = 3
    Public Const EW_ROWTYPE_SEARCH As Integer = 4
    Public Const EW_ROWTYPE_AGGREGATEINIT As Integer = 6

    ' Date format 11: yyyy/mm/dd hh:mm:ss
    Public Const EW_DATE_FORMAT_11 As String = "yyyy/MM/dd HH:mm:ss"

    ' Table objects
    Public ApplicationDetails As cApplicationDetails

    ''' <summary>
    ''' Shadows hides Page.Application here and in derived pages, so Application names the table
    ''' object; application state stays reachable through Context.Application.
    ''' </summary>
    Public Shadows Application As cApplication

    Public Users As cUsers

    Public UserType As cUserType

    '
    ' Objects of the current request, kept in HttpContext.Items so that every request starts
    ' without them
    '
    Private Shared Property RequestItem(ByVal Name As String) As Object
        Get
            ' HttpContext.Items starts empty for each request, so these shared properties act as
            ' per-request globals rather than values shared by all users; an unset key reads as
            ' Nothing.
            Return HttpContext.Current.Items(Name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Items(Name) = v
        End Set
    End Property

    Public Shared Property Language() As cLanguage
        Get
            Return RequestItem("Language")
        End Get
        Set(ByVal v As cLanguage)
            RequestItem("Language") = v
        End Set
    End Property

    Public Shared Property Security() As cAdvancedSecurity
        Get
            Return RequestItem("Security")
        End Get
        Set(ByVal v As cAdvancedSecurity)
            RequestItem("Security") = v
        End Set
    End Property

    ''' <summary>
    ''' Opened by the page object's constructor and disposed in Page_Terminate; the security queries
    ''' in Page_Init need it to be set already.
    ''' </summary>
    Public Shared Property Conn() As cConnection
        Get
            Return RequestItem("Conn")
        End Get
        Set(ByVal v As cConnection)
            RequestItem("Conn") = v
        End Set
    End Property

    Public Shared Property ObjForm() As cFormObj
        Get
            Return RequestItem("ObjForm")
        End Get
        Set(ByVal v As cFormObj)
            RequestItem("ObjForm") = v
        End Set
    End Property

    Public Shared Property CurrentPage() As AspNetMakerPage
        Get
            Return RequestItem("CurrentPage")
        End Get
        Set(ByVal v As AspNetMakerPage)
            RequestItem("CurrentPage") = v
        End Set
    End Property

    Public Shared Property CurrentTable() As cTable
        Get
            Return RequestItem("CurrentTable")
        End Get
        Set(ByVal v As cTable)
            RequestItem("CurrentTable") = v
        End Set
    End Property

    ''' <summary>
    ''' ValidateForm resets it and appends a line for each failed check; the add page copies it into
    ''' FailureMessage when validation fails.
    ''' </summary>
    Public Shared Property gsFormError() As String
        Get
            Return RequestItem("gsFormError")
        End Get
        Set(ByVal v As String)
            RequestItem("gsFormError") = v
        End Set
    End Property

    ' Page Loading event
    Public Sub Page_Loading()

    End Sub

    ' Page Unloaded event
    Public Sub Page_Unloaded()

    End Sub

    ' Write no-cache headers unless the page may be cached
    Public Shared Sub ew_Header(ByVal Cache As Boolean)
        ' Passing False marks the response no-cache, so the browser asks again instead of showing
        ' a stored copy of a form.
        If Not Cache Then HttpContext.Current.Response.Cache.SetCacheability(HttpCacheability.NoCache)
    End Sub

    ''' <summary>
    ''' Unlike the request items, these values last across the requests of one session, so messages
    ''' and login status survive a redirect.
    ''' </summary>
    Public Shared Property ew_Session(ByVal Name As String) As Object
        Get
            Return HttpContext.Current.Session(Name)
        End Get
        Set(ByVal v As Object)
            HttpContext.Current.Session(Name) = v
        End Set
    End Property

    ' Append a message, one line each
    Public Shared Sub ew_AddMessage(ByRef Msg As String, ByVal MsgToAdd As String)
        ' Blank additions are dropped, and the separator goes only between two messages: adding
        ' "A" and then "B" to "" gives "A<br />B".
        If ew_Empty(MsgToAdd) Then Exit Sub
        If ew_NotEmpty(Msg) Then Msg = Msg & "<br />"
        Msg = Msg & MsgToAdd
    End Sub

    Public Shared Function ew_Empty(ByVal Value As Object) As Boolean
        ' Nothing, DBNull and whitespace-only text count as empty; the number 0 does not, since
        ' its text "0" has content.
        Return Value Is Nothing OrElse IsDBNull(Value) OrElse Convert.ToString(Value).Trim() = ""
    End Function

    Public Shared Function ew_NotEmpty(ByVal Value As Object) As Boolean
        Return Not ew_Empty(Value)
    End Function

    Public Shared Sub ew_Write(ByVal Value As Object)
        HttpContext.Current.Response.Write(Value)
    End Sub

    ' File name of the requested page
    Public Shared Function ew_CurrentPage() As String
        Return Path.GetFileName(HttpContext.Current.Request.FilePath)
    End Function

    Public Shared Function ew_Get(ByVal Name As String) As String
        Return Convert.ToString(HttpContext.Current.Request.QueryString(Name))
    End Function

    Public Shared Sub ew_End()
        HttpContext.Current.Response.End()
    End Sub

    Public Shared Function ew_FormatDateTime(ByVal Value As Object, ByVal NamedFormat As Integer) As Object
        ' Values that are not dates pass through unchanged; the invariant culture keeps "/" and
        ' ":" as separators and a 24-hour clock, whatever the server's locale.
        If Not IsDate(Value) Then Return Value
        Return CDate(Value).ToString(EW_DATE_FORMAT_11, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ew_UnformatDateTime(ByVal Value As Object, ByVal NamedFormat As Integer) As Object
        Dim dt As DateTime
        If DateTime.TryParseExact(Convert.ToString(Value), EW_DATE_FORMAT_11, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dt) Then Return dt
        Return Value
    End Function

    Public Shared Function ew_ConvertToBool(ByVal Value As Object) As Boolean
        Dim s As String = Convert.ToString(Value).Trim()
        ' Numeric text is true unless it is zero, so "1" and "-1" are true and "0" is false; other
        ' text is true only for "true" in any letter case, and Nothing or DBNull give False.
        If IsNumeric(s) Then Return CDbl(s) <> 0
        Return s.Equals("true", StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_AdjustSql(ByVal Value As Object) As String
        Return Convert.ToString(Value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_HtmlEncode(ByVal Value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(Value))
    End Function

    ' Upload folder as a physical path or as a URL, ending in "/"
    Public Shared Function ew_UploadPathEx(ByVal PhysicalPath As Boolean, ByVal UploadPath As String) As String
        ' Neither branch adds a final "/", so the trailing slash that callers append file names to
        ' must come from UploadPath.
        If PhysicalPath Then Return Path.Combine(HttpRuntime.AppDomainAppPath, UploadPath)
        Return VirtualPathUtility.ToAbsolute("~/" & UploadPath)
    End Function

    ' A file name not yet taken in the folder: name(1).ext, name(2).ext, ...
    Public Shared Function ew_UploadFileNameEx(ByVal Folder As String, ByVal FileName As String) As String
        Dim sResult As String = FileName
        Dim i As Integer = 0
        ' Folder must end with a separator; each retry starts from the original name, so photo.jpg
        ' tries photo(1).jpg, then photo(2).jpg, never photo(1)(2).jpg.
        While File.Exists(Folder & sResult)
            i += 1
            sResult = Path.GetFileNameWithoutExtension(FileName) & "(" & i & ")" & Path.GetExtension(FileName)
        End While
        Return sResult
    End Function

    Public Shared Sub ew_DeleteFile(ByVal FilePath As String)
        If File.Exists(FilePath) Then File.Delete(FilePath)
    End Sub

    Public Shared Function ew_ConvertFullUrl(ByVal Url As String) As String
        ' Text containing :// counts as absolute; otherwise the request's scheme, host and port
        ' are put in front, so Url should start with "/".
        If Url.Contains("://") Then Return Url
        Return HttpContext.Current.Request.Url.GetLeftPart(UriPartial.Authority) & Url
    End Function

    ' The file types allowed are the setting UploadAllowedFileExt
    Public Shared Function ew_CheckFileType(ByVal FileName As String) As Boolean
        If ew_Empty(FileName) Then Return True
        Dim sExt As String = Path.GetExtension(FileName).TrimStart("."c).ToLowerInvariant()
        ' The extension loses its dot and is lower-cased, so Report.PDF gives pdf; entries of the
        ' setting are not trimmed, so the list needs no spaces around its commas.
        Return Array.IndexOf(Configuration.ConfigurationManager.AppSettings("UploadAllowedFileExt").ToLowerInvariant().Split(","c), sExt) >= 0
    End Function

    Public Shared Function ew_CheckInteger(ByVal Value As String) As Boolean
        If ew_Empty(Value) Then Return True
        ' Empty passes, so the field may stay blank; otherwise only an optional sign followed by
        ' digits matches, e.g. "+12" or "-3", while "1.5" and "1e3" fail.
        Return Text.RegularExpressions.Regex.IsMatch(Value.Trim(), "^[+-]?\d+$")
    End Function

    Public Shared Function ew_SameText(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1), Convert.ToString(v2), StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function ew_SameStr(ByVal v1 As Object, ByVal v2 As Object) As Boolean
        ' Case-sensitive; the add page uses it to turn the checkbox's posted "1" into True.
        Return String.Equals(Convert.ToString(v1), Convert.ToString(v2))
    End Function

    Public Shared Function ew_CurrentDateTime() As DateTime
        Return DateTime.Now
    End Function

    Public Shared Function CurrentUserID() As Object
        ' Needs Page_Init to have run, which creates Security and, for a logged-in user, fills
        ' CurrentUserID through LoadUserID.
        Return Security.CurrentUserID
    End Function

    ' Encode for a JavaScript string in quotes
    Public Shared Function ew_JsEncode2(ByVal Value As Object) As String
        ' Backslashes are escaped first, so the backslashes added for quotes and line breaks are
        ' not doubled; a'b\c becomes a\'b\\c.
        Return Convert.ToString(Value).Replace("\", "\\").Replace("'", "\'").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Public Shared Function ew_BtnCaption(ByVal Caption As String) As String
        Return ew_HtmlEncode(Caption)
    End Function
End Class
