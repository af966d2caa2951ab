Partial Public Class UserTypeadd
    Inherits AspNetMaker9_Travel_System_Centralized

    ' Page object
    Public UserType_add As cUserType_add

    ' Scratch value of the view
    Public selwrk As String

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The constructor must run before Page_Init: it sets up Language, the table object,
        ' CurrentTable and the connection that the security checks query.
        UserType_add = New cUserType_add(Me)
        CurrentPage = UserType_add
        UserType_add.Page_Init()
        ' Buffering keeps output unsent, so Page_Terminate can still clear it and redirect.
        Response.Buffer = True
        ew_Header(False)
        UserType_add.Page_Main()
    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The Nothing test covers a request whose constructor threw before the field was set;
        ' Dispose ends in Page_Terminate with no URL.
        If UserType_add IsNot Nothing Then UserType_add.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cUserType_add
        Inherits AspNetMakerPage
        Implements IDisposable

        '
        ' Message
        '
        Public Property Message() As String
            Get
                ' Kept in the session rather than on the page object, so a message set just before
                ' a redirect is still there on the next request.
                Return CType(ew_Session("Travel_System_Centralized_Message"), String)
            End Get
            Set(ByVal v As String)
                ' The setter appends instead of replacing: assigning "A" then "B" stores "A<br
                ' />B", and assigning "" changes nothing because ew_AddMessage drops blanks.
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        '
        ' Failure Message
        '
        Public Property FailureMessage As String
            Get
                Return CType(ew_Session("Travel_System_Centralized_Failure_Message"), String)
            End Get
            Set(ByVal v As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        '
        ' Success Message
        '
        Public Property SuccessMessage() As String
            Get
                Return CType(ew_Session("Travel_System_Centralized_Success_Message"), String)
            End Get
            Set(ByVal v As String)
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        '
        ' Show Messages
        '
        Public Sub ShowMessage()
            ' Each kind is written once and its session key is then set to "", so a reload does
            ' not show it again; the text goes out as HTML, so the <br /> between appended
            ' messages renders as a line break.
            Dim sMessage As String = Message
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message
            End If
            Dim sSuccessMessage As String = SuccessMessage
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message
            End If
            Dim sFailureMessage As String = FailureMessage
            If ew_NotEmpty(sFailureMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message
            End If
        End Sub

        '
        ' Show Page Header
        '
        Public PageHeader As String = ""

        Public Sub ShowPageHeader()
            If ew_NotEmpty(PageHeader) Then ew_Write("<p class=""aspnetmaker"">" & PageHeader & "</p>")
        End Sub

        '
        ' Show Page Footer
        '
        Public PageFooter As String = ""

        Public Sub ShowPageFooter()
            If ew_NotEmpty(PageFooter) Then ew_Write("<p class=""aspnetmaker"">" & PageFooter & "</p>")
        End Sub

        ' UserType
        Public Property UserType() As cUserType
            Get
                ' The table object lives on the ASPX page, so this page object and the markup
                ' share one instance.
                Return ParentPage.UserType
            End Get
            Set(ByVal v As cUserType)
                ParentPage.UserType = v
            End Set
        End Property

        '
        ' Page Is Terminated
        '
        Public Sub Page_Terminate(ByVal url As String)
            ' Runs on normal unload, with no URL, and on early exits; the Page_Unloaded event
            ' comes before the connection is disposed.
            ParentPage.Page_Unloaded()

            ' Clean up and close database connection
            Conn.Dispose()

            ' Clean up table object
            UserType.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                System.Web.HttpContext.Current.Response.Clear()
                ' Clear drops any buffered output first; Redirect also ends the request, so the
                ' caller's following statements do not run.
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()

            ' Process form if post back
            If ObjForm.GetValue("a_add") <> "" Then
                ' A first visit posts no a_add, which VB compares equal to "" even when GetValue
                ' returns Nothing; only "A" triggers an insert below.
                UserType.CurrentAction = ObjForm.GetValue("a_add") ' Get form action
                LoadFormValues() ' Load form values

                ' Validate form
                If Not ValidateForm() Then
                    ' Action "I" makes the Select skip the insert, so the form is shown again with
                    ' the posted values that LoadFormValues put in CurrentValue.
                    UserType.CurrentAction = "I" ' Form error, reset action
                    UserType.EventCancelled = True ' Event cancelled
                    FailureMessage = gsFormError
                End If
            Else
                UserType.CurrentAction = "I" ' Display blank record
            End If

            ' Perform action
            Select Case UserType.CurrentAction
                Case "A" ' Add new record
                    UserType.SendEmail = True ' Send email on add success
                    If AddRow() Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        ' A successful add leaves through the redirect, so the rendering below
                        ' runs only when nothing was added.
                        Page_Terminate(UserType.ReturnUrl) ' Return to caller
                    Else
                        UserType.EventCancelled = True ' Event cancelled, form is shown again
                    End If
            End Select

            ' Render row based on row type
            UserType.RowType = EW_ROWTYPE_ADD ' Render add type
            ' Clears row and link attributes left on the shared table object before RenderRow sets
            ' the edit values.
            UserType.ResetAttrs()
            RenderRow()
        End Sub

        '
        ' Load form values
        '
        Public Sub LoadFormValues()
            ' Setting FormValue also sets CurrentValue, which RenderRow and AddRow read; an
            ' unchecked x_Show is not posted at all, so Show gets Nothing.
            UserType.UserTypeName.FormValue = ObjForm.GetValue("x_UserTypeName")
            UserType.Sort.FormValue = ObjForm.GetValue("x_Sort")
            UserType.Show.FormValue = ObjForm.GetValue("x_Show")
        End Sub

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()
            If UserType.RowType = EW_ROWTYPE_ADD Then ' Add row

                ' UserTypeName
                UserType.UserTypeName.EditCustomAttributes = ""
                ' Encoded because the value goes into an HTML attribute: a&b"c comes back as
                ' a&amp;b&quot;c.
                UserType.UserTypeName.EditValue = ew_HtmlEncode(UserType.UserTypeName.CurrentValue)

                ' Sort
                UserType.Sort.EditCustomAttributes = ""
                UserType.Sort.EditValue = ew_HtmlEncode(UserType.Sort.CurrentValue)

                ' Show: the view checks the box when its current value is "1"
                UserType.Show.EditCustomAttributes = ""
            End If
        End Sub

        '
        ' Validate form
        '
        Public Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""
            ' Only Sort is checked: blank or a signed whole number passes, so "12" and "" are
            ' fine, while "1.5" adds Sort's error message.
            If Not ew_CheckInteger(CType(UserType.Sort.FormValue, String)) Then
                ew_AddMessage(gsFormError, UserType.Sort.FldErrMsg)
            End If

            ' Return validate result
            Return ew_Empty(gsFormError)
        End Function

        '
        ' Add record
        '
        Public Function AddRow() As Boolean
            Dim RsNew As New OrderedDictionary

            ' Field UserTypeName
            UserType.UserTypeName.SetDbValue(RsNew, UserType.UserTypeName.CurrentValue, DBNull.Value, False)

            ' Field Sort
            UserType.Sort.SetDbValue(RsNew, UserType.Sort.CurrentValue, DBNull.Value, False)

            ' Field Show
            UserType.Show.SetDbValue(RsNew, ew_SameStr(UserType.Show.CurrentValue, "1"), DBNull.Value, False)

            ' Call Row Inserting event
            If UserType.Row_Inserting(Nothing, RsNew) Then
                ' The insert runs only when Row_Inserting returns True; a database exception
                ' becomes the failure message instead of propagating.
                Try
                    AddRow = (UserType.Insert(RsNew) > 0)
                Catch ex As Exception
                    FailureMessage = ex.Message
                    AddRow = False
                End Try
            Else
                ' A cancel message from the event is shown and then cleared on the table object;
                ' without one, the generic InsertCancelled phrase is used.
                If UserType.CancelMessage <> "" Then
                    FailureMessage = UserType.CancelMessage
                    UserType.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                AddRow = False
            End If

            ' Call Row Inserted event
            If AddRow Then UserType.Row_Inserted(Nothing, RsNew)
        End Function

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "UserType_add"
            m_PageObjTypeName = "cUserType_add"

            ' Initialize language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Initialize table object
            If UserType Is Nothing Then UserType = New cUserType(Me)

            ' Table name
            m_TableName = "UserType"

            ' Current table
            m_Table = UserType
            ' Set before Page_Init, which reads the table name for permissions; the Nothing tests
            ' here create Language, the table object and Conn only when the request has none yet.
            CurrentTable = UserType

            ' Open connection to the database
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        '
        ' Initialize page object
        '
        Public Sub Page_Init()

            ' Init security
            Security = New cAdvancedSecurity(Me)

            ' Check security
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            ' Tested again because AutoLogin may have logged the user in from the cookie; if there
            ' is still no login, the URL is saved and the redirect to login.aspx ends the request.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' The Loading and Loaded hooks bracket the permission query; CanAdd stays False unless
            ' a UserTypePermissions row grants it for this table.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
            ' Users without add rights are sent to the list page, with their URL saved as for a
            ' login.
            If Security.CanAdd = False Then
                Security.SaveLastUrl()
                Page_Terminate("UserTypelist.aspx")
            End If
            Security.UserID_Loading()
            If Security.IsLoggedIn Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj()
            ' Page_Loading runs last, once security is checked and the form object that Page_Main
            ' reads is ready.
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
