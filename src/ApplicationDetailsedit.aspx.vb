' Serves a form for editing one ApplicationDetails record, chosen by the DetailsID key in the
' query string. Page_Load builds the nested page object, whose constructor puts language, table
' and connection objects on the parent page, and then Page_Init checks login and edit permission
' before Page_Main runs. Page_Main reads the key and any Application master context from the query
' string. It then either loads the stored row for display or, on a post carrying a_edit, reads,
' validates and saves the posted values through EditRow. Messages wait in session keys until
' ShowMessage writes and clears them. Page_Terminate disposes the shared objects and can redirect;
' the guard checks, Page_Main and Dispose all call it.
Partial Class ApplicationDetailsedit
    Inherits AspNetMaker9_Travel_System_Centralized

    ' Page object
    Public ApplicationDetails_edit As cApplicationDetails_edit

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The constructor must run first: it creates the language, table and connection objects
        ' that Page_Init's security checks and Page_Main's loading and saving use.
        ApplicationDetails_edit = New cApplicationDetails_edit(Me)
        CurrentPage = ApplicationDetails_edit
        ApplicationDetails_edit.Page_Init()
        ' Buffering keeps output on the server, so Page_Terminate can discard anything written so
        ' far when it clears the response before a redirect.
        Response.Buffer = True
        ew_Header(False)
        ' Page_Main runs only after Page_Init has finished its login and permission checks, so a
        ' user who fails them is redirected before any record is read.
        ApplicationDetails_edit.Page_Main()
    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disposing the page object calls Page_Terminate with an empty URL, which releases the
        ' shared table objects and the connection without redirecting. The null check covers a
        ' request where Page_Load never assigned the field.
        If ApplicationDetails_edit IsNot Nothing Then ApplicationDetails_edit.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cApplicationDetails_edit
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Page Variables
        '
        ''' <summary>
        ''' Scratch state shared by every lookup in RenderRow; each lookup overwrites what the
        ''' previous one left.
        ''' </summary>
        Private drWrk As Data.Common.DbDataReader
        ''' <summary>
        ''' Working SQL text for the current lookup in RenderRow; every lookup rebuilds it from a
        ''' fresh SELECT.
        ''' </summary>
        Private sSqlWrk As String
        ''' <summary>
        ''' WHERE clause under construction; each lookup resets it to empty before adding its
        ''' filter.
        ''' </summary>
        Private sWhereWrk As String
        ''' <summary>
        ''' Single filter condition for the current lookup; it is empty for the unfiltered option
        ''' list.
        ''' </summary>
        Private sFilterWrk As String
        ''' <summary>
        ''' Option list given to a field as its EditValue: each entry is an OrderedDictionary whose
        ''' key "0" holds the stored value and key "1" the display text.
        ''' </summary>
        Private alwrk As ArrayList
        ''' <summary>
        ''' One option entry, used while the two choices for Show are built.
        ''' </summary>
        Private odwrk As OrderedDictionary

        ' Master/detail filters
        Public DbMasterFilter As String
        ''' <summary>
        ''' SetUpMasterParms overwrites both filters from the table object's MasterFilter and
        ''' DetailFilter on every request.
        ''' </summary>
        Public DbDetailFilter As String

        '
        ' Message
        '
        Public Property Message() As String
            Get
                ' CType of a missing session entry yields Nothing, so callers should treat Nothing
                ' and an empty string alike.
                Return CType(ew_Session("Travel_System_Centralized_Message"), String)
            End Get
            Set(ByVal v As String)
                ' The setter appends instead of replacing: it reads the stored text
                ' (Convert.ToString turns a missing entry into an empty string), lets
                ' ew_AddMessage merge v into it, and writes the result back. Several assignments
                ' in one request therefore build up until ShowMessage clears the key.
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
                ' Reads the failure text kept under its own session key, separate from the general
                ' and success messages.
                Return CType(ew_Session("Travel_System_Centralized_Failure_Message"), String)
            End Get
            Set(ByVal v As String)
                ' Same append pattern as Message. Page_Main and EditRow feed it validation errors,
                ' the missing-record phrase, exception texts and cancel reasons.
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
                ' Success text lives in session, so it survives the redirect Page_Main makes after
                ' a successful update.
                Return CType(ew_Session("Travel_System_Centralized_Success_Message"), String)
            End Get
            Set(ByVal v As String)
                ' Appends through ew_AddMessage just like the other two message properties.
                Dim sMessage As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        '
        ' Show Messages
        '
        Public Sub ShowMessage()
            ' The three kinds are handled in a fixed order (general, success, failure), each
            ' written in a paragraph with its own CSS class.
            Dim sMessage As String = Message
            ' Message_Showing receives the text by reference and may rewrite it; the empty type
            ' string marks the general message.
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ' The key is cleared only after the text is written, so a message stays queued
                ' until some page actually shows it. If the event empties the text, the session
                ' entry is left untouched.
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message
            End If
            Dim sSuccessMessage As String = SuccessMessage
            ' The event's type argument tells it which of the three messages it is handling.
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ' Clearing here stops the same success text from appearing again on the next
                ' request.
                ew_Session("Travel_System_Centralized_Success_Message") = ""  ' Clear message
            End If
            Dim sFailureMessage As String = FailureMessage
            Message_Showing(sFailureMessage, "failure")
            If ew_NotEmpty(sFailureMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sFailureMessage & "</p>")
                ' Failure text is cleared the same way, once it has been written.
                ew_Session("Travel_System_Centralized_Failure_Message") = ""  ' Clear message
            End If
        End Sub

        '
        ' Show Page Header
        '
        Public PageHeader As String = ""

        ''' <summary>
        ''' Page_DataRendering may replace the header text by reference before it is checked.
        ''' </summary>
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            ' Nothing is written when the header is empty, which is the default value of
            ' PageHeader.
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        '
        ' Show Page Footer
        '
        Public PageFooter As String = ""

        ''' <summary>
        ''' Mirrors ShowPageHeader, with the Page_DataRendered hook getting the chance to replace
        ''' the footer text.
        ''' </summary>
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        '
        ' Page Url
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' The URL always ends in "?" or "&", so callers can append "name=value" pairs
                ' directly. With the token on it reads current page, "?t=", the table variable,
                ' then "&".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If ApplicationDetails.UseTokenInUrl Then sUrl = sUrl & "t=" & ApplicationDetails.TableVar & "&"
                Return sUrl
            End Get
        End Property

        '
        ' Validate page request
        '
        Public Function IsPageRequest() As Boolean
            ' With tokens on, a request belongs to this page only when its t value equals the
            ' table variable; with tokens off, every request counts.
            If ApplicationDetails.UseTokenInUrl Then
                Dim bResult As Boolean = False
                ' The form value is checked first, and the query-string check below overrides it
                ' whenever t is present there.
                If ObjForm IsNot Nothing Then bResult = (ApplicationDetails.TableVar = ObjForm.GetValue("t"))
                ' Example: a posted t that matches but a query-string t naming another table gives
                ' False, because this line runs last.
                If ew_Get("t") <> "" Then bResult = (ApplicationDetails.TableVar = ew_Get("t"))
                Return bResult
            Else
                Return True
            End If
        End Function

        '
        ' ASP.NET page object
        '
        Public ReadOnly Property AspNetPage() As ApplicationDetailsedit
            Get
                ' Casts the stored parent page back to its concrete page type.
                Return CType(m_ParentPage, ApplicationDetailsedit)
            End Get
        End Property

        ' ApplicationDetails
        Public Property ApplicationDetails() As cApplicationDetails
            Get
                ' The table object lives on the parent page, so this page object and the parent
                ' share one instance; the constructor creates it only when the parent has none.
                Return ParentPage.ApplicationDetails
            End Get
            Set(ByVal v As cApplicationDetails)
                ParentPage.ApplicationDetails = v
            End Set
        End Property

        ' Application
        Public Property Application() As cApplication
            Get
                ' The master table object; SetUpMasterParms copies its ApplicationID query-string
                ' value into the detail field.
                Return ParentPage.Application
            End Get
            Set(ByVal v As cApplication)
                ParentPage.Application = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                ' Created and disposed with the page. RenderRow's user lookups query the Users
                ' table with their own SQL rather than through this object.
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page Is Terminated 
        '
        Public Sub Page_Terminate(ByVal url As String)
            ' Order matters: the unload hook and the parent's Page_Unloaded run first, then
            ' Page_Redirecting may change the URL by reference, then objects are disposed, and
            ' only then does the redirect happen.
            Page_Unload()
            ParentPage.Page_Unloaded()

            ' Page Terminating
            Page_Redirecting(url)

            ' Clean up and close database connection
            Conn.Dispose()

            ' Clean up table object
            ApplicationDetails.Dispose()
            ' The Application and Users table objects are released along with the main table
            ' object.
            Application.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                ' Clearing the buffered response means the redirect does not carry a half-written
                ' page.
                System.Web.HttpContext.Current.Response.Clear()
                ' Response.Redirect with one argument ends the response, so code after a
                ' Page_Terminate call with a URL does not run. With an empty URL, execution
                ' returns to the caller.
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub


        '
        ' Page Main
        '
        Public Sub Page_Main()

            ' Load key from QueryString
            If ew_Get("DetailsID") <> "" Then
                ' The key is taken from the query string only when it is present. On a post back
                ' without it, LoadFormValues can still fill DetailsID from the x_DetailsID form
                ' field.
                ApplicationDetails.DetailsID.QueryStringValue = ew_Get("DetailsID")
            End If

            ' Set up master detail parameters
            SetUpMasterParms()

            ' Process form if post back
            If ObjForm.GetValue("a_edit") <> "" Then
                ' The posted a_edit value becomes the action; "U" triggers the update below, and
                ' any other value matches neither case and just re-renders the form.
                ApplicationDetails.CurrentAction = ObjForm.GetValue("a_edit") ' Get action 
                ' Must come before ValidateForm, which checks the FormValue fields and the upload
                ' details this call fills in.
                LoadFormValues() ' Get form values

                ' Validate form
                If Not ValidateForm() Then
                    ' Clearing the action makes the Select below skip both cases, so nothing is
                    ' saved after a validation error.
                    ApplicationDetails.CurrentAction = "" ' Form error, reset action
                    ' gsFormError holds every message ValidateForm collected, joined by
                    ' ew_AddMessage.
                    FailureMessage = gsFormError
                    ApplicationDetails.EventCancelled = True
                    ' Reloads the stored row and then lays the posted values over it, so the form
                    ' shows what the user typed next to the stored photo data.
                    Call RestoreFormValues()
                End If
            Else
                ' A plain GET has no a_edit field, so the page just loads the record for editing.
                ApplicationDetails.CurrentAction = "I" ' Default action is display
            End If

            ' Check if valid key
            If ew_Empty(ApplicationDetails.DetailsID.CurrentValue) Then
                ' An empty key sends the user to the list page; the redirect ends the request, so
                ' the Select below is never reached.
                Page_Terminate("ApplicationDetailslist.aspx")
            End If

            ' Perform action
            Select Case ApplicationDetails.CurrentAction
                ' LoadRow returns False when no row matches and also when the query throws, and
                ' both cases take the same path back to the list.
                Case "I" ' Get a record to display
                    If Not LoadRow() Then   ' Load record based on key
                        ' The phrase is queued in session, so it survives the redirect made on the
                        ' next line.
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("ApplicationDetailslist.aspx") ' No matching record, return to list
                    End If
                ' Only a post with a_edit equal to "U" that passed validation reaches the update.
                Case "U" ' Update
                    ' Set before EditRow runs, so the table object's update logic sees it during
                    ' the save.
                    ApplicationDetails.SendEmail = True ' Send email on update success
                    ' EditRow returns True when the row was updated or when there was nothing to
                    ' change.
                    If EditRow() Then ' Update record based on key
                        SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                        ' ReturnUrl decides where the user goes after a successful save; the
                        ' redirect ends the request.
                        Page_Terminate(ApplicationDetails.ReturnUrl) ' Return to caller
                    Else
                        ApplicationDetails.EventCancelled = True ' Event cancelled
                        ' On failure the page stays put and re-renders the posted values, with the
                        ' reason EditRow put in FailureMessage.
                        Call RestoreFormValues() ' Restore form values if update failed
                    End If
            End Select

            ' Render the record
            ApplicationDetails.RowType = EW_ROWTYPE_EDIT ' Render as Edit
            ' Attributes are reset before RenderRow fills them again. With RowType set to edit,
            ' only the edit branch and SetupFieldTitles run there.
            ApplicationDetails.ResetAttrs()
            RenderRow()
        End Sub

        ' 
        '  Get upload files
        '
        Sub GetUploadFiles()
            Dim bIsPost As Boolean
            ' The current form index is saved because a_confirm is read at index 0 and the upload
            ' must then be bound to the original index.
            Dim nIndex As Integer = ObjForm.Index

            ObjForm.Index = 0
            ' A non-empty a_confirm marks a confirmation post; the upload is then taken from
            ' session instead of from a new file in the request.
            bIsPost = ew_NotEmpty(ObjForm.GetValue("a_confirm"))

            ' Restore upload settings from session
            ObjForm.Index = nIndex
            ApplicationDetails.Photo.Upload.Index = ObjForm.Index
            ' The stored database value is restored from session on both paths, so EditRow can
            ' compare against it.
            ApplicationDetails.Photo.Upload.RestoreDbFromSession()
            If bIsPost Then
                ' A confirmation post reuses the upload details saved on the earlier request.
                ApplicationDetails.Photo.Upload.RestoreFromSession()
            Else
                ApplicationDetails.Photo.Upload.SetForm(ObjForm) ' Set form object reference
                ' A failed upload writes its message and ends the request at once; Page_Terminate
                ' with an empty URL releases objects without redirecting.
                If Not ApplicationDetails.Photo.Upload.UploadFile() Then
                    ew_Write(ApplicationDetails.Photo.Upload.Message)
                    Page_Terminate("")
                    ew_End()
                End If
                ' Saving to session lets a later confirmation post reuse this upload.
                ApplicationDetails.Photo.Upload.SaveToSession() ' Save upload settings to Session
                ' The uploaded file name becomes the photo's current value, while ValidateForm
                ' checks type and size through the Upload object.
                ApplicationDetails.Photo.CurrentValue = ApplicationDetails.Photo.Upload.FileName
            End If
        End Sub


        '
        ' Load Form values
        '
        Public Sub LoadFormValues()
            GetUploadFiles() ' Get upload files

            ' Fields flagged as detail keys are never overwritten by posted values, so a key fixed
            ' by the master record cannot be changed through the form.
            If Not ApplicationDetails.ApplicationID.FldIsDetailKey Then ApplicationDetails.ApplicationID.FormValue = ObjForm.GetValue("x_ApplicationID")
            If Not ApplicationDetails.Tittle_AR.FldIsDetailKey Then ApplicationDetails.Tittle_AR.FormValue = ObjForm.GetValue("x_Tittle_AR")
            If Not ApplicationDetails.Tittle_EN.FldIsDetailKey Then ApplicationDetails.Tittle_EN.FormValue = ObjForm.GetValue("x_Tittle_EN")
            If Not ApplicationDetails.TabName_AR.FldIsDetailKey Then ApplicationDetails.TabName_AR.FormValue = ObjForm.GetValue("x_TabName_AR")
            If Not ApplicationDetails.TabName_EN.FldIsDetailKey Then ApplicationDetails.TabName_EN.FormValue = ObjForm.GetValue("x_TabName_EN")
            If Not ApplicationDetails.PhotoCaption_AR.FldIsDetailKey Then ApplicationDetails.PhotoCaption_AR.FormValue = ObjForm.GetValue("x_PhotoCaption_AR")
            If Not ApplicationDetails.PhotoCaption_EN.FldIsDetailKey Then ApplicationDetails.PhotoCaption_EN.FormValue = ObjForm.GetValue("x_PhotoCaption_EN")
            If Not ApplicationDetails.Description_AR.FldIsDetailKey Then ApplicationDetails.Description_AR.FormValue = ObjForm.GetValue("x_Description_AR")
            If Not ApplicationDetails.Description_EN.FldIsDetailKey Then ApplicationDetails.Description_EN.FormValue = ObjForm.GetValue("x_Description_EN")
            If Not ApplicationDetails.Sort.FldIsDetailKey Then ApplicationDetails.Sort.FormValue = ObjForm.GetValue("x_Sort")
            If Not ApplicationDetails.Show.FldIsDetailKey Then ApplicationDetails.Show.FormValue = ObjForm.GetValue("x_Show")
            If Not ApplicationDetails.UserID_Add.FldIsDetailKey Then ApplicationDetails.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            If Not ApplicationDetails.Date_Add.FldIsDetailKey Then
                ApplicationDetails.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' The date is unformatted only when the form sent the field. It uses the same
                ' format code that RenderRow uses with ew_FormatDateTime, so display and parsing
                ' match.
                If ObjForm.HasValue("x_Date_Add") Then ApplicationDetails.Date_Add.CurrentValue = ew_UnformatDateTime(ApplicationDetails.Date_Add.CurrentValue, 11)
            End If
            If Not ApplicationDetails.UserID_Edit.FldIsDetailKey Then ApplicationDetails.UserID_Edit.FormValue = ObjForm.GetValue("x_UserID_Edit")
            If Not ApplicationDetails.Date_Edit.FldIsDetailKey Then
                ApplicationDetails.Date_Edit.FormValue = ObjForm.GetValue("x_Date_Edit")
                ' Same conversion as for Date_Add, with the same format code.
                If ObjForm.HasValue("x_Date_Edit") Then ApplicationDetails.Date_Edit.CurrentValue = ew_UnformatDateTime(ApplicationDetails.Date_Edit.CurrentValue, 11)
            End If
            ' The key is read from the form too, unless it is a detail key, which gives a post
            ' without DetailsID in the query string a key to use.
            If Not ApplicationDetails.DetailsID.FldIsDetailKey Then ApplicationDetails.DetailsID.FormValue = ObjForm.GetValue("x_DetailsID")
        End Sub


        '
        ' Restore form values
        '
        Public Sub RestoreFormValues()
            ' Loading the stored row first fills the database values the form does not post, such
            ' as the photo's stored file name. The posted values below then replace the current
            ' values.
            LoadRow()
            ApplicationDetails.ApplicationID.CurrentValue = ApplicationDetails.ApplicationID.FormValue
            ApplicationDetails.Tittle_AR.CurrentValue = ApplicationDetails.Tittle_AR.FormValue
            ApplicationDetails.Tittle_EN.CurrentValue = ApplicationDetails.Tittle_EN.FormValue
            ApplicationDetails.TabName_AR.CurrentValue = ApplicationDetails.TabName_AR.FormValue
            ApplicationDetails.TabName_EN.CurrentValue = ApplicationDetails.TabName_EN.FormValue
            ApplicationDetails.PhotoCaption_AR.CurrentValue = ApplicationDetails.PhotoCaption_AR.FormValue
            ApplicationDetails.PhotoCaption_EN.CurrentValue = ApplicationDetails.PhotoCaption_EN.FormValue
            ApplicationDetails.Description_AR.CurrentValue = ApplicationDetails.Description_AR.FormValue
            ApplicationDetails.Description_EN.CurrentValue = ApplicationDetails.Description_EN.FormValue
            ApplicationDetails.Sort.CurrentValue = ApplicationDetails.Sort.FormValue
            ApplicationDetails.Show.CurrentValue = ApplicationDetails.Show.FormValue
            ApplicationDetails.UserID_Add.CurrentValue = ApplicationDetails.UserID_Add.FormValue
            ApplicationDetails.Date_Add.CurrentValue = ApplicationDetails.Date_Add.FormValue
            ' Unlike LoadFormValues, this unformats the date whether or not the form sent it.
            ApplicationDetails.Date_Add.CurrentValue = ew_UnformatDateTime(ApplicationDetails.Date_Add.CurrentValue, 11)
            ApplicationDetails.UserID_Edit.CurrentValue = ApplicationDetails.UserID_Edit.FormValue
            ApplicationDetails.Date_Edit.CurrentValue = ApplicationDetails.Date_Edit.FormValue
            ' The edit date gets the same conversion, back to the stored form.
            ApplicationDetails.Date_Edit.CurrentValue = ew_UnformatDateTime(ApplicationDetails.Date_Edit.CurrentValue, 11)
            ' The key is restored last, from the posted value.
            ApplicationDetails.DetailsID.CurrentValue = ApplicationDetails.DetailsID.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            ' Holds the temporary reader so the Finally block can close it whatever happens.
            Dim RsRow As Data.SqlClient.SqlDataReader = Nothing
            Dim sSql As String, sFilter As String

            ' Set up filter (Sql Where Clause) and get return SQL
            sFilter = ApplicationDetails.KeyFilter
            ' The key filter is handed to Row_Selecting before it is used, so that event sees the
            ' filter first.
            ApplicationDetails.Row_Selecting(sFilter)

            ' Get SQL
            ApplicationDetails.CurrentFilter = sFilter
            ' CurrentFilter is set before SQL is read, because the statement is built after the
            ' filter is in place.
            sSql = ApplicationDetails.SQL

            Try

                ' Load result set
                RsRow = Conn.GetTempDataReader(sSql)
                ' No matching row gives False; Finally still closes the reader.
                If Not RsRow.Read Then
                    Return False
                End If

                ' Get the row
                LoadRowValues(RsRow)

            Catch
                ' Any exception is swallowed and reported as False, so for Page_Main a database
                ' error looks the same as a missing record.
                Return False
            Finally
                ' Finally runs on every exit, including the Return statements inside Try.
                Conn.CloseTempDataReader() ' Close reader
            End Try
            ' Reached only when a row was read and copied without error.
            Return True
        End Function

        '
        ' Load row values from recordset
        '
        Public Sub LoadRowValues(ByRef dr As Data.SqlClient.SqlDataReader)
            Dim RsRow As OrderedDictionary
            ' A Nothing reader leaves every field as it was.
            If dr Is Nothing Then Exit Sub
            ' Conn.GetRow turns the reader's current row into a column-name dictionary.
            RsRow = Conn.GetRow(dr)
            ' Row_Selected gets the same dictionary object the assignments below read, so any
            ' entry it changes shows up in the fields.
            ApplicationDetails.Row_Selected(RsRow)
            ApplicationDetails.DetailsID.DbValue = RsRow("DetailsID")
            ApplicationDetails.ApplicationID.DbValue = RsRow("ApplicationID")
            ApplicationDetails.Tittle_AR.DbValue = RsRow("Tittle_AR")
            ApplicationDetails.Tittle_EN.DbValue = RsRow("Tittle_EN")
            ApplicationDetails.TabName_AR.DbValue = RsRow("TabName_AR")
            ApplicationDetails.TabName_EN.DbValue = RsRow("TabName_EN")
            ' The photo goes into Upload.DbValue, not the field's DbValue, because RenderRow and
            ' EditRow read the stored file name from there.
            ApplicationDetails.Photo.Upload.DbValue = RsRow("Photo")
            ApplicationDetails.PhotoCaption_AR.DbValue = RsRow("PhotoCaption_AR")
            ApplicationDetails.PhotoCaption_EN.DbValue = RsRow("PhotoCaption_EN")
            ApplicationDetails.Description_AR.DbValue = RsRow("Description_AR")
            ApplicationDetails.Description_EN.DbValue = RsRow("Description_EN")
            ApplicationDetails.Sort.DbValue = RsRow("Sort")
            ' Show is normalised to "1" or "0", the same strings RenderRow compares against and
            ' uses as option values.
            ApplicationDetails.Show.DbValue = IIf(ew_ConvertToBool(RsRow("Show")), "1", "0")
            ApplicationDetails.UserID_Add.DbValue = RsRow("UserID_Add")
            ApplicationDetails.Date_Add.DbValue = RsRow("Date_Add")
            ApplicationDetails.UserID_Edit.DbValue = RsRow("UserID_Edit")
            ApplicationDetails.Date_Edit.DbValue = RsRow("Date_Edit")
        End Sub

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()
            ' Row_Rendering runs before any field values are prepared, and the branch below
            ' depends on RowType.
            ApplicationDetails.Row_Rendering()

            ' Common render codes for all row types
            ' DetailsID

            ' ApplicationID

            ' Tittle_AR

            ' Tittle_EN

            ' TabName_AR

            ' TabName_EN

            ' Photo

            ' PhotoCaption_AR

            ' PhotoCaption_EN

            ' Description_AR

            ' Description_EN

            ' Sort

            ' Show

            ' UserID_Add

            ' Date_Add

            ' UserID_Edit

            ' Date_Edit

            If ApplicationDetails.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' DetailsID
                ' ApplicationID

                If ew_NotEmpty(ApplicationDetails.ApplicationID.CurrentValue) Then
                    ' Example: ApplicationID 7 builds "SELECT [ApplicationName] FROM
                    ' [dbo].[Application] WHERE ([ApplicationID] = '7') ORDER BY [ApplicationName]
                    ' Asc". The value passes through ew_AdjustSql before it is placed between
                    ' quotes.
                    sFilterWrk = "[ApplicationID] = '" & ew_AdjustSql(ApplicationDetails.ApplicationID.CurrentValue) & "'"
                    sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    ' sWhereWrk was just set to empty, so " AND " is not added here and the WHERE
                    ' clause holds only this filter.
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"

                    ' The lookup uses the connection's temporary reader, which must be closed
                    ' before the next lookup opens another.
                    drWrk = Conn.GetTempDataReader(sSqlWrk)

                    ' Only the first row is used; when no application matches, the raw ID is shown
                    ' instead.
                    If drWrk.Read Then
                        ApplicationDetails.ApplicationID.ViewValue = drWrk("ApplicationName")
                    Else
                        ApplicationDetails.ApplicationID.ViewValue = ApplicationDetails.ApplicationID.CurrentValue
                    End If
                    ' Closing here lets the user lookups further down open their own temporary
                    ' readers.
                    Conn.CloseTempDataReader()
                Else
                    ' An empty ID is shown as DBNull rather than triggering a lookup.
                    ApplicationDetails.ApplicationID.ViewValue = DBNull.Value
                End If
                ApplicationDetails.ApplicationID.ViewCustomAttributes = ""

                ' Tittle_AR
                ApplicationDetails.Tittle_AR.ViewValue = ApplicationDetails.Tittle_AR.CurrentValue
                ApplicationDetails.Tittle_AR.ViewCustomAttributes = ""

                ' Tittle_EN
                ApplicationDetails.Tittle_EN.ViewValue = ApplicationDetails.Tittle_EN.CurrentValue
                ApplicationDetails.Tittle_EN.ViewCustomAttributes = ""

                ' TabName_AR
                ApplicationDetails.TabName_AR.ViewValue = ApplicationDetails.TabName_AR.CurrentValue
                ApplicationDetails.TabName_AR.ViewCustomAttributes = ""

                ' TabName_EN
                ApplicationDetails.TabName_EN.ViewValue = ApplicationDetails.TabName_EN.CurrentValue
                ApplicationDetails.TabName_EN.ViewCustomAttributes = ""

                ' Photo
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    ' The view value is the stored file name of the photo.
                    ApplicationDetails.Photo.ViewValue = ApplicationDetails.Photo.Upload.DbValue
                Else
                    ' No stored photo gives an empty view value, which also leaves the link below
                    ' empty.
                    ApplicationDetails.Photo.ViewValue = ""
                End If
                ApplicationDetails.Photo.ViewCustomAttributes = ""

                ' PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.ViewValue = ApplicationDetails.PhotoCaption_AR.CurrentValue
                ApplicationDetails.PhotoCaption_AR.ViewCustomAttributes = ""

                ' PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.ViewValue = ApplicationDetails.PhotoCaption_EN.CurrentValue
                ApplicationDetails.PhotoCaption_EN.ViewCustomAttributes = ""

                ' Description_AR
                ApplicationDetails.Description_AR.ViewValue = ApplicationDetails.Description_AR.CurrentValue
                ApplicationDetails.Description_AR.ViewCustomAttributes = ""

                ' Description_EN
                ApplicationDetails.Description_EN.ViewValue = ApplicationDetails.Description_EN.CurrentValue
                ApplicationDetails.Description_EN.ViewCustomAttributes = ""

                ' Sort
                ApplicationDetails.Sort.ViewValue = ApplicationDetails.Sort.CurrentValue
                ApplicationDetails.Sort.ViewCustomAttributes = ""

                ' Show
                If Convert.ToString(ApplicationDetails.Show.CurrentValue) = "1" Then
                    ' "1" shows the first tag caption, or "Y" when that caption is empty.
                    ApplicationDetails.Show.ViewValue = IIf(ApplicationDetails.Show.FldTagCaption(1) <> "", ApplicationDetails.Show.FldTagCaption(1), "Y")
                Else
                    ' Any other value, including "0" or empty, shows the second tag caption, or
                    ' "N".
                    ApplicationDetails.Show.ViewValue = IIf(ApplicationDetails.Show.FldTagCaption(2) <> "", ApplicationDetails.Show.FldTagCaption(2), "N")
                End If
                ApplicationDetails.Show.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(ApplicationDetails.UserID_Add.CurrentValue) Then
                    ' Converts the adding user's ID to FullName. Unlike the application lookup,
                    ' this query has no ORDER BY.
                    sFilterWrk = "[UserID] = '" & ew_AdjustSql(ApplicationDetails.UserID_Add.CurrentValue) & "'"
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If

                    ' Opens a temporary reader, just as the application lookup does.
                    drWrk = Conn.GetTempDataReader(sSqlWrk)

                    If drWrk.Read Then
                        ' The first matching user's full name is shown; when no user matches, the
                        ' raw ID is shown.
                        ApplicationDetails.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        ApplicationDetails.UserID_Add.ViewValue = ApplicationDetails.UserID_Add.CurrentValue
                    End If
                    ' The reader is closed before the UserID_Edit lookup below opens another.
                    Conn.CloseTempDataReader()
                Else
                    ApplicationDetails.UserID_Add.ViewValue = DBNull.Value
                End If
                ApplicationDetails.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                ApplicationDetails.Date_Add.ViewValue = ApplicationDetails.Date_Add.CurrentValue
                ' The raw value is copied first, then formatted with the same code LoadFormValues
                ' uses to parse dates.
                ApplicationDetails.Date_Add.ViewValue = ew_FormatDateTime(ApplicationDetails.Date_Add.ViewValue, 11)
                ApplicationDetails.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(ApplicationDetails.UserID_Edit.CurrentValue) Then
                    ' Same lookup as for UserID_Add, run against the editing user's ID.
                    sFilterWrk = "[UserID] = '" & ew_AdjustSql(ApplicationDetails.UserID_Edit.CurrentValue) & "'"
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If

                    drWrk = Conn.GetTempDataReader(sSqlWrk)

                    If drWrk.Read Then
                        ApplicationDetails.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        ApplicationDetails.UserID_Edit.ViewValue = ApplicationDetails.UserID_Edit.CurrentValue
                    End If
                    ' This closes the last lookup in the view branch.
                    Conn.CloseTempDataReader()
                Else
                    ApplicationDetails.UserID_Edit.ViewValue = DBNull.Value
                End If
                ApplicationDetails.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                ApplicationDetails.Date_Edit.ViewValue = ApplicationDetails.Date_Edit.CurrentValue
                ' Same date format as Date_Add.
                ApplicationDetails.Date_Edit.ViewValue = ew_FormatDateTime(ApplicationDetails.Date_Edit.ViewValue, 11)
                ApplicationDetails.Date_Edit.ViewCustomAttributes = ""

                ' ApplicationID
                ApplicationDetails.ApplicationID.LinkCustomAttributes = ""
                ApplicationDetails.ApplicationID.HrefValue = ""
                ApplicationDetails.ApplicationID.TooltipValue = ""

                ' Tittle_AR
                ApplicationDetails.Tittle_AR.LinkCustomAttributes = ""
                ApplicationDetails.Tittle_AR.HrefValue = ""
                ApplicationDetails.Tittle_AR.TooltipValue = ""

                ' Tittle_EN
                ApplicationDetails.Tittle_EN.LinkCustomAttributes = ""
                ApplicationDetails.Tittle_EN.HrefValue = ""
                ApplicationDetails.Tittle_EN.TooltipValue = ""

                ' TabName_AR
                ApplicationDetails.TabName_AR.LinkCustomAttributes = ""
                ApplicationDetails.TabName_AR.HrefValue = ""
                ApplicationDetails.TabName_AR.TooltipValue = ""

                ' TabName_EN
                ApplicationDetails.TabName_EN.LinkCustomAttributes = ""
                ApplicationDetails.TabName_EN.HrefValue = ""
                ApplicationDetails.TabName_EN.TooltipValue = ""

                ' Photo
                ApplicationDetails.Photo.LinkCustomAttributes = ""
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    ' The link is the upload path from ew_UploadPathEx (called with False) plus
                    ' the file name, taking the view value first and falling back to the current
                    ' value. Example: a path "uploads/" and stored "a.jpg" give "uploads/a.jpg".
                    ApplicationDetails.Photo.HrefValue = ew_UploadPathEx(False, ApplicationDetails.Photo.UploadPath) & IIf(ew_NotEmpty(ApplicationDetails.Photo.ViewValue), Convert.ToString(ApplicationDetails.Photo.ViewValue), Convert.ToString(ApplicationDetails.Photo.CurrentValue)) ' Add prefix/suffix
                    ' The photo link opens in a new window.
                    ApplicationDetails.Photo.LinkAttrs("target") = "_blank" ' Add target
                    ' During export, the relative link is turned into a full URL.
                    If ApplicationDetails.Export <> "" Then ApplicationDetails.Photo.HrefValue = ew_ConvertFullUrl(Convert.ToString(ApplicationDetails.Photo.HrefValue))
                Else
                    ' No stored photo means no link.
                    ApplicationDetails.Photo.HrefValue = ""
                End If
                ApplicationDetails.Photo.TooltipValue = ""

                ' PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.LinkCustomAttributes = ""
                ApplicationDetails.PhotoCaption_AR.HrefValue = ""
                ApplicationDetails.PhotoCaption_AR.TooltipValue = ""

                ' PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.LinkCustomAttributes = ""
                ApplicationDetails.PhotoCaption_EN.HrefValue = ""
                ApplicationDetails.PhotoCaption_EN.TooltipValue = ""

                ' Description_AR
                ApplicationDetails.Description_AR.LinkCustomAttributes = ""
                ApplicationDetails.Description_AR.HrefValue = ""
                ApplicationDetails.Description_AR.TooltipValue = ""

                ' Description_EN
                ApplicationDetails.Description_EN.LinkCustomAttributes = ""
                ApplicationDetails.Description_EN.HrefValue = ""
                ApplicationDetails.Description_EN.TooltipValue = ""

                ' Sort
                ApplicationDetails.Sort.LinkCustomAttributes = ""
                ApplicationDetails.Sort.HrefValue = ""
                ApplicationDetails.Sort.TooltipValue = ""

                ' Show
                ApplicationDetails.Show.LinkCustomAttributes = ""
                ApplicationDetails.Show.HrefValue = ""
                ApplicationDetails.Show.TooltipValue = ""

                ' UserID_Add
                ApplicationDetails.UserID_Add.LinkCustomAttributes = ""
                ApplicationDetails.UserID_Add.HrefValue = ""
                ApplicationDetails.UserID_Add.TooltipValue = ""

                ' Date_Add
                ApplicationDetails.Date_Add.LinkCustomAttributes = ""
                ApplicationDetails.Date_Add.HrefValue = ""
                ApplicationDetails.Date_Add.TooltipValue = ""

                ' UserID_Edit
                ApplicationDetails.UserID_Edit.LinkCustomAttributes = ""
                ApplicationDetails.UserID_Edit.HrefValue = ""
                ApplicationDetails.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                ApplicationDetails.Date_Edit.LinkCustomAttributes = ""
                ApplicationDetails.Date_Edit.HrefValue = ""
                ApplicationDetails.Date_Edit.TooltipValue = ""

            ElseIf ApplicationDetails.RowType = EW_ROWTYPE_EDIT Then ' Edit row

                ' DetailsID
                ' ApplicationID

                ApplicationDetails.ApplicationID.EditCustomAttributes = ""
                ' A non-empty session value means a master Application record fixed this field, so
                ' it is shown as the looked-up name instead of offered as a choice.
                If ew_NotEmpty(ApplicationDetails.ApplicationID.SessionValue) Then
                    ' Copying the session value into the current value keeps the saved
                    ' ApplicationID equal to the master key.
                    ApplicationDetails.ApplicationID.CurrentValue = ApplicationDetails.ApplicationID.SessionValue
                    If ew_NotEmpty(ApplicationDetails.ApplicationID.CurrentValue) Then
                        ' Same lookup SQL as in the view branch, for the value fixed by the master
                        ' record.
                        sFilterWrk = "[ApplicationID] = '" & ew_AdjustSql(ApplicationDetails.ApplicationID.CurrentValue) & "'"
                        sSqlWrk = "SELECT [ApplicationName] FROM [dbo].[Application]"
                        sWhereWrk = ""
                        If sFilterWrk <> "" Then
                            If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                            sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                        End If
                        If sWhereWrk <> "" Then
                            sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                        End If
                        sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"

                        drWrk = Conn.GetTempDataReader(sSqlWrk)

                        If drWrk.Read Then
                            ApplicationDetails.ApplicationID.ViewValue = drWrk("ApplicationName")
                        Else
                            ' When no application matches, the raw ID is shown.
                            ApplicationDetails.ApplicationID.ViewValue = ApplicationDetails.ApplicationID.CurrentValue
                        End If
                        Conn.CloseTempDataReader()
                    Else
                        ' This branch is taken only if CurrentValue turns out empty after the
                        ' copy.
                        ApplicationDetails.ApplicationID.ViewValue = DBNull.Value
                    End If
                    ApplicationDetails.ApplicationID.ViewCustomAttributes = ""
                Else
                    sFilterWrk = ""
                    ' The option query returns the ID and the name aliased as DispFld, with empty
                    ' placeholder columns for the remaining display and filter slots.
                    sSqlWrk = "SELECT [ApplicationID], [ApplicationName] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Application]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    ' Options are sorted by name.
                    sSqlWrk = sSqlWrk & " ORDER BY [ApplicationName] Asc"
                    ' Each row comes back as an OrderedDictionary keyed by column position, which
                    ' is the same shape as the placeholder entry inserted next.
                    alwrk = Conn.GetRows(sSqlWrk)
                    ' A placeholder goes in at index 0, so with two applications in the table the
                    ' list holds three entries.
                    alwrk.Insert(0, New OrderedDictionary)
                    ' The placeholder's value is empty, so leaving it selected fails the required
                    ' check in ValidateForm.
                    CType(alwrk(0), OrderedDictionary).Add("0", "")
                    ' Its label is the localized PleaseSelect phrase.
                    CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                    ApplicationDetails.ApplicationID.EditValue = alwrk
                End If

                ' Tittle_AR
                ApplicationDetails.Tittle_AR.EditCustomAttributes = ""
                ' Text values are HTML-encoded before they are placed in the edit controls.
                ApplicationDetails.Tittle_AR.EditValue = ew_HtmlEncode(ApplicationDetails.Tittle_AR.CurrentValue)

                ' Tittle_EN
                ApplicationDetails.Tittle_EN.EditCustomAttributes = ""
                ApplicationDetails.Tittle_EN.EditValue = ew_HtmlEncode(ApplicationDetails.Tittle_EN.CurrentValue)

                ' TabName_AR
                ApplicationDetails.TabName_AR.EditCustomAttributes = ""
                ApplicationDetails.TabName_AR.EditValue = ew_HtmlEncode(ApplicationDetails.TabName_AR.CurrentValue)

                ' TabName_EN
                ApplicationDetails.TabName_EN.EditCustomAttributes = ""
                ApplicationDetails.TabName_EN.EditValue = ew_HtmlEncode(ApplicationDetails.TabName_EN.CurrentValue)

                ' Photo
                ApplicationDetails.Photo.EditCustomAttributes = ""
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    ' The edit value for the photo is the stored file name, which the link below
                    ' uses.
                    ApplicationDetails.Photo.EditValue = ApplicationDetails.Photo.Upload.DbValue
                Else
                    ApplicationDetails.Photo.EditValue = ""
                End If

                ' PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.EditCustomAttributes = ""
                ApplicationDetails.PhotoCaption_AR.EditValue = ew_HtmlEncode(ApplicationDetails.PhotoCaption_AR.CurrentValue)

                ' PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.EditCustomAttributes = ""
                ApplicationDetails.PhotoCaption_EN.EditValue = ew_HtmlEncode(ApplicationDetails.PhotoCaption_EN.CurrentValue)

                ' Description_AR
                ApplicationDetails.Description_AR.EditCustomAttributes = ""
                ApplicationDetails.Description_AR.EditValue = ew_HtmlEncode(ApplicationDetails.Description_AR.CurrentValue)

                ' Description_EN
                ApplicationDetails.Description_EN.EditCustomAttributes = ""
                ApplicationDetails.Description_EN.EditValue = ew_HtmlEncode(ApplicationDetails.Description_EN.CurrentValue)

                ' Sort
                ApplicationDetails.Sort.EditCustomAttributes = ""
                ' Sort is encoded like the text fields; ValidateForm checks that it is an integer.
                ApplicationDetails.Sort.EditValue = ew_HtmlEncode(ApplicationDetails.Sort.CurrentValue)

                ' Show
                ApplicationDetails.Show.EditCustomAttributes = ""
                alwrk = New ArrayList
                odwrk = New OrderedDictionary
                ' The first option stores "1", matching the normalised value LoadRowValues puts in
                ' Show.
                odwrk.Add("0", "1")
                ' Its label is the first tag caption, or "Yes" when that caption is empty.
                odwrk.Add("1", IIf(ew_NotEmpty(ApplicationDetails.Show.FldTagCaption(1)), ApplicationDetails.Show.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary
                odwrk.Add("0", "0")
                ' The second option stores "0", labelled with the second tag caption or "No".
                odwrk.Add("1", IIf(ew_NotEmpty(ApplicationDetails.Show.FldTagCaption(2)), ApplicationDetails.Show.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                ' The list holds exactly these two entries, "1" first and then "0".
                ApplicationDetails.Show.EditValue = alwrk

                ' Edit refer script
                ' ApplicationID

                ApplicationDetails.ApplicationID.HrefValue = ""

                ' Tittle_AR
                ApplicationDetails.Tittle_AR.HrefValue = ""

                ' Tittle_EN
                ApplicationDetails.Tittle_EN.HrefValue = ""

                ' TabName_AR
                ApplicationDetails.TabName_AR.HrefValue = ""

                ' TabName_EN
                ApplicationDetails.TabName_EN.HrefValue = ""

                ' Photo
                If Not IsDBNull(ApplicationDetails.Photo.Upload.DbValue) Then
                    ' Same link rule as in the view branch, but it takes the edit value before
                    ' falling back to the current value.
                    ApplicationDetails.Photo.HrefValue = ew_UploadPathEx(False, ApplicationDetails.Photo.UploadPath) & IIf(ew_NotEmpty(ApplicationDetails.Photo.EditValue), Convert.ToString(ApplicationDetails.Photo.EditValue), Convert.ToString(ApplicationDetails.Photo.CurrentValue)) ' Add prefix/suffix
                    ApplicationDetails.Photo.LinkAttrs("target") = "_blank" ' Add target
                    ' During export the link becomes a full URL, as in the view branch.
                    If ApplicationDetails.Export <> "" Then ApplicationDetails.Photo.HrefValue = ew_ConvertFullUrl(Convert.ToString(ApplicationDetails.Photo.HrefValue))
                Else
                    ApplicationDetails.Photo.HrefValue = ""
                End If

                ' PhotoCaption_AR
                ApplicationDetails.PhotoCaption_AR.HrefValue = ""

                ' PhotoCaption_EN
                ApplicationDetails.PhotoCaption_EN.HrefValue = ""

                ' Description_AR
                ApplicationDetails.Description_AR.HrefValue = ""

                ' Description_EN
                ApplicationDetails.Description_EN.HrefValue = ""

                ' Sort
                ApplicationDetails.Sort.HrefValue = ""

                ' Show
                ApplicationDetails.Show.HrefValue = ""

                ' UserID_Add
                ApplicationDetails.UserID_Add.HrefValue = ""

                ' Date_Add
                ApplicationDetails.Date_Add.HrefValue = ""

                ' UserID_Edit
                ApplicationDetails.UserID_Edit.HrefValue = ""

                ' Date_Edit
                ApplicationDetails.Date_Edit.HrefValue = ""
            End If
            ' Field titles are set up only for rows that show input controls.
            If ApplicationDetails.RowType = EW_ROWTYPE_ADD OrElse _
                ApplicationDetails.RowType = EW_ROWTYPE_EDIT OrElse _
                ApplicationDetails.RowType = EW_ROWTYPE_SEARCH Then ' Add / Edit / Search row
                ' Runs after all edit values are in place.
                ApplicationDetails.SetupFieldTitles()
            End If


            ' Call Row Rendered event
            If ApplicationDetails.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Row_Rendered runs last, so it can adjust every value prepared above; only the
                ' aggregate-init row type skips it.
                ApplicationDetails.Row_Rendered()
            End If
        End Sub

        '
        ' Validate form
        '
        Public Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' The type check uses the upload's file name, which GetUploadFiles filled in.
            If Not ew_CheckFileType(ApplicationDetails.Photo.Upload.FileName) Then
                ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))
            End If
            ' Example: a 2,500,000-byte upload is over the 2000000 limit, so MaxFileSize is added
            ' with "%s" replaced by "2000000".
            If ApplicationDetails.Photo.Upload.FileSize > 0 AndAlso ApplicationDetails.Photo.Upload.FileSize > 2000000 Then
                If ApplicationDetails.Photo.Upload.FileSize > 2000000 Then
                    ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", Convert.ToString(2000000)))
                End If
            End If
            ' ApplicationID, Tittle_AR, TabName_AR and Sort are required; the EN texts, captions
            ' and descriptions are not checked.
            If ew_Empty(ApplicationDetails.ApplicationID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ApplicationDetails.ApplicationID.FldCaption)
            End If
            If ew_Empty(ApplicationDetails.Tittle_AR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ApplicationDetails.Tittle_AR.FldCaption)
            End If
            If ew_Empty(ApplicationDetails.TabName_AR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ApplicationDetails.TabName_AR.FldCaption)
            End If
            If ew_Empty(ApplicationDetails.Sort.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & ApplicationDetails.Sort.FldCaption)
            End If
            ' The integer check runs separately from the required check on Sort and adds the
            ' field's own error message.
            If Not ew_CheckInteger(CType(ApplicationDetails.Sort.FormValue, String)) Then
                ew_AddMessage(gsFormError, ApplicationDetails.Sort.FldErrMsg)
            End If

            ' Return validate result
            ValidateForm = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' AndAlso skips Form_CustomValidate when the built-in checks already failed, so
            ' sFormCustomError then stays empty.
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ' Any custom error is appended to gsFormError, which Page_Main shows as the failure
            ' message.
            Call ew_AddMessage(gsFormError, sFormCustomError)
            Return ValidateForm
        End Function


        '
        ' Update record based on key values
        '
        Public Function EditRow() As Boolean
            ' bUpdate stays False unless an update succeeds or there is nothing to change.
            Dim bUpdate As Boolean = False
            Dim RsEdit As Data.SqlClient.SqlDataReader = Nothing
            Dim RsOld As OrderedDictionary = Nothing
            ' RsNew collects the column values to write; the number of entries it ends up with
            ' decides whether an update is sent at all.
            Dim RsNew As OrderedDictionary = New OrderedDictionary()
            Dim sSql As String
            Dim sFilter As String

            ' Get old recordset
            sFilter = ApplicationDetails.KeyFilter
            ApplicationDetails.CurrentFilter = sFilter
            ' The old row is read with the same key filter that LoadRow uses.
            sSql = ApplicationDetails.SQL
            Try
                ' A normal data reader is used here, not the temporary one, and each exit path
                ' below closes it.
                RsEdit = Conn.GetDataReader(sSql)
            Catch ex As Exception
                ' The database error text becomes the failure message.
                FailureMessage = ex.Message
                If RsEdit IsNot Nothing Then RsEdit.Close()
                Return False
            End Try
            ' A missing row gives False without adding a failure message.
            If Not RsEdit.Read Then
                RsEdit.Close()
                Return False ' Update Failed
            Else
                Try

                    ' Get old row values
                    RsOld = Conn.GetRow(RsEdit)

                    ' Field ApplicationID
                    ApplicationDetails.ApplicationID.SetDbValue(RsNew, ApplicationDetails.ApplicationID.CurrentValue, DBNull.Value, ApplicationDetails.ApplicationID.ReadOnly)

                    ' Field Tittle_AR
                    ApplicationDetails.Tittle_AR.SetDbValue(RsNew, ApplicationDetails.Tittle_AR.CurrentValue, DBNull.Value, ApplicationDetails.Tittle_AR.ReadOnly)

                    ' Field Tittle_EN
                    ApplicationDetails.Tittle_EN.SetDbValue(RsNew, ApplicationDetails.Tittle_EN.CurrentValue, DBNull.Value, ApplicationDetails.Tittle_EN.ReadOnly)

                    ' Field TabName_AR
                    ApplicationDetails.TabName_AR.SetDbValue(RsNew, ApplicationDetails.TabName_AR.CurrentValue, DBNull.Value, ApplicationDetails.TabName_AR.ReadOnly)

                    ' Field TabName_EN
                    ApplicationDetails.TabName_EN.SetDbValue(RsNew, ApplicationDetails.TabName_EN.CurrentValue, DBNull.Value, ApplicationDetails.TabName_EN.ReadOnly)
                    ' Upload action "1" keeps the photo column out of RsNew, so the stored file
                    ' name is left unchanged.
                    If ApplicationDetails.Photo.Upload.Action = "1" Then ' Keep
                    ElseIf ApplicationDetails.Photo.Upload.Action = "2" OrElse ApplicationDetails.Photo.Upload.Action = "3" Then ' Update // Delete
                        ' The original file name is reloaded from the old row so the old file can
                        ' be found and deleted after the save.
                        ApplicationDetails.Photo.Upload.DbValue = RsOld("Photo") ' Get original value
                        ' With no uploaded content, the photo column is cleared.
                        If IsDBNull(ApplicationDetails.Photo.Upload.Value) Then
                            RsNew("Photo") = DBNull.Value ' Clear file path
                        Else
                            ' When the uploaded name equals the stored name, the same name is
                            ' stored again.
                            If ew_SameText(ApplicationDetails.Photo.Upload.FileName, ApplicationDetails.Photo.Upload.DbValue) Then ' Check if file in used
                                RsNew("Photo") = ApplicationDetails.Photo.Upload.FileName
                            Else
                                ' Otherwise ew_UploadFileNameEx derives the name to store from the
                                ' physical upload folder (ew_UploadPathEx called with True) and
                                ' the uploaded name.
                                RsNew("Photo") = ew_UploadFileNameEx(ew_UploadPathEx(True, ApplicationDetails.Photo.UploadPath), ApplicationDetails.Photo.Upload.FileName)
                            End If
                        End If
                    End If

                    ' Field PhotoCaption_AR
                    ApplicationDetails.PhotoCaption_AR.SetDbValue(RsNew, ApplicationDetails.PhotoCaption_AR.CurrentValue, DBNull.Value, ApplicationDetails.PhotoCaption_AR.ReadOnly)

                    ' Field PhotoCaption_EN
                    ApplicationDetails.PhotoCaption_EN.SetDbValue(RsNew, ApplicationDetails.PhotoCaption_EN.CurrentValue, DBNull.Value, ApplicationDetails.PhotoCaption_EN.ReadOnly)

                    ' Field Description_AR
                    ApplicationDetails.Description_AR.SetDbValue(RsNew, ApplicationDetails.Description_AR.CurrentValue, DBNull.Value, ApplicationDetails.Description_AR.ReadOnly)

                    ' Field Description_EN
                    ApplicationDetails.Description_EN.SetDbValue(RsNew, ApplicationDetails.Description_EN.CurrentValue, DBNull.Value, ApplicationDetails.Description_EN.ReadOnly)

                    ' Field Sort
                    ApplicationDetails.Sort.SetDbValue(RsNew, ApplicationDetails.Sort.CurrentValue, DBNull.Value, ApplicationDetails.Sort.ReadOnly)

                    ' Field Show
                    ApplicationDetails.Show.SetDbValue(RsNew, ew_SameStr(ApplicationDetails.Show.CurrentValue, "1"), DBNull.Value, ApplicationDetails.Show.ReadOnly)

                    ' Field UserID_Edit
                    ApplicationDetails.UserID_Edit.DbValue = CurrentUserID()
                    ' The editing user is taken from the session's current user, not from the
                    ' form. UserID_Add and Date_Add never get an entry in RsNew, so an edit cannot
                    ' change them.
                    RsNew("UserID_Edit") = ApplicationDetails.UserID_Edit.DbValue

                    ' Field Date_Edit
                    ApplicationDetails.Date_Edit.DbValue = ew_CurrentDateTime()
                    ' The edit timestamp is set on every update attempt that gets this far.
                    RsNew("Date_Edit") = ApplicationDetails.Date_Edit.DbValue
                Catch ex As Exception
                    FailureMessage = ex.Message
                    ' The reader is closed before returning on an error while RsNew is being
                    ' built.
                    RsEdit.Close()
                    Return False
                End Try
                ' The reader is closed before Row_Updating and the update run.
                RsEdit.Close()

                ' Call Row Updating event
                If ApplicationDetails.Row_Updating(RsOld, RsNew) Then
                    If Not IsDBNull(ApplicationDetails.Photo.Upload.Value) Then
                        If ew_SameText(ApplicationDetails.Photo.Upload.FileName, ApplicationDetails.Photo.Upload.DbValue) Then
                            ' Same name as the stored one: the file is saved with True as the last
                            ' argument, and DbValue is then emptied so the delete step below skips
                            ' the file just written.
                            ApplicationDetails.Photo.Upload.SaveToFile(ApplicationDetails.Photo.UploadPath, RsNew("Photo"), True)
                            ApplicationDetails.Photo.Upload.DbValue = ""
                        Else
                            ' A new name is saved with False as the last argument. Example: stored
                            ' "a.jpg" replaced by "b.jpg" saves "b.jpg" here and then deletes
                            ' "a.jpg" below.
                            ApplicationDetails.Photo.Upload.SaveToFile(ApplicationDetails.Photo.UploadPath, RsNew("Photo"), False)
                        End If
                    End If
                    If ApplicationDetails.Photo.Upload.Action = "2" OrElse ApplicationDetails.Photo.Upload.Action = "3" Then ' Update/Delete existing file
                        If ew_NotEmpty(ApplicationDetails.Photo.Upload.DbValue) Then
                            ' The old file is removed from the physical upload folder, using the
                            ' name loaded from RsOld.
                            ew_DeleteFile(ew_UploadPathEx(True, ApplicationDetails.Photo.UploadPath) & ApplicationDetails.Photo.Upload.DbValue) ' Delete old file
                        End If
                    End If

                    ' Update current values
                    Try
                        ' An empty RsNew counts as success without a database call.
                        If RsNew.Count > 0 Then ' Update the record
                            ' Only an affected-row count above zero counts as success; zero gives
                            ' False with no failure message.
                            bUpdate = (ApplicationDetails.Update(RsNew) > 0)
                        Else
                            bUpdate = True ' Record not changed, also consider as successful update
                        End If
                    Catch ex As Exception
                        ' An exception from the update becomes the failure message, and the upload
                        ' session state is left in place.
                        FailureMessage = ex.Message
                        Return False
                    End Try
                Else
                    ' A cancel reason set by Row_Updating is used once and then cleared, so it
                    ' does not leak into a later request.
                    If ApplicationDetails.CancelMessage <> "" Then
                        FailureMessage = ApplicationDetails.CancelMessage
                        ApplicationDetails.CancelMessage = ""
                    Else
                        ' Without a reason, the generic cancel phrase is shown.
                        FailureMessage = Language.Phrase("UpdateCancelled")
                    End If
                    bUpdate = False
                End If

                ' Call Row_Updated event
                If bUpdate Then ApplicationDetails.Row_Updated(RsOld, RsNew)
                ' The saved upload state is removed after any attempt that reaches this point,
                ' whether it succeeded or was cancelled.
                ApplicationDetails.Photo.Upload.RemoveFromSession()  ' Remove from Session
                Return bUpdate
            End If
        End Function


        '
        ' Set up master detail based on QueryString
        '
        Public Sub SetUpMasterParms()
            ' Example: "?showmaster=Application&ApplicationID=5" makes the master valid and stores
            ' 5 as the field's session value, which RenderRow then uses to fix the field.
            Dim bValidMaster As Boolean = False
            Dim sMasterTblVar As String = ""

            ' Get the keys for master table
            If ew_Get("showmaster") <> "" Then
                sMasterTblVar = ew_Get("showmaster")
                If sMasterTblVar = "" Then
                    bValidMaster = True
                    DbMasterFilter = ""
                    DbDetailFilter = ""
                End If
                ' Application is the only master table handled.
                If sMasterTblVar = "Application" Then
                    bValidMaster = True
                    If ew_Get("ApplicationID") <> "" Then
                        Application.ApplicationID.QueryStringValue = ew_Get("ApplicationID")
                        ApplicationDetails.ApplicationID.QueryStringValue = Application.ApplicationID.QueryStringValue
                        ' The session value is set before the numeric check, so a non-numeric ID
                        ' such as "abc" is still stored even though the master then counts as
                        ' invalid.
                        ApplicationDetails.ApplicationID.SessionValue = ApplicationDetails.ApplicationID.QueryStringValue
                        ' A non-numeric ID marks the master invalid, so CurrentMasterTable is left
                        ' unchanged.
                        If Not IsNumeric(Application.ApplicationID.QueryStringValue) Then
                            bValidMaster = False
                        End If
                    Else
                        ' showmaster=Application without an ApplicationID is also invalid.
                        bValidMaster = False
                    End If
                End If
            End If
            If bValidMaster Then

                ' Save current master table
                ApplicationDetails.CurrentMasterTable = sMasterTblVar

                ' Clear previous master key from Session
                If sMasterTblVar <> "Application" Then
                    If ApplicationDetails.ApplicationID.QueryStringValue = "" Then ApplicationDetails.ApplicationID.SessionValue = ""
                End If
            End If
            ' The filters are read after the session value has been updated, whether or not the
            ' master was valid.
            DbMasterFilter = ApplicationDetails.MasterFilter ' Get master filter
            DbDetailFilter = ApplicationDetails.DetailFilter ' Get detail filter
        End Sub

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Fixes the page identity the base class uses: parent page, this object, page ID
            ' "edit" and the object and type names.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "ApplicationDetails_edit"
            m_PageObjTypeName = "cApplicationDetails_edit"

            ' Initialize language object
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Initialize table objects
            If ApplicationDetails Is Nothing Then ApplicationDetails = New cApplicationDetails(Me)
            ' Created only when missing, so every page object attached to the same parent shares
            ' these instances.
            If Application Is Nothing Then Application = New cApplication(Me)
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table name
            m_TableName = "ApplicationDetails"

            ' Current table
            m_Table = ApplicationDetails
            ' Sets ApplicationDetails as the current table on both the page and the global
            ' CurrentTable.
            CurrentTable = ApplicationDetails

            ' Open connection to the database
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

#Region "Init"

        '
        ' Initialize page object
        '
        Public Sub Page_Init()

            ' Init securiy
            Security = New cAdvancedSecurity(Me)

            ' Check security
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            ' Login is checked after the auto-login attempt, and checked again after permissions
            ' load. Each failure saves the current URL and goes to login.aspx, which ends the
            ' request.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' The user level is loaded for this page's table name, set in the constructor.
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Users without edit permission are sent to the list page.
            If Security.CanEdit = False Then
                Security.SaveLastUrl()
                Page_Terminate("ApplicationDetailslist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, between its two hooks.
            If Security.IsLoggedIn Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj()
            ' The form object must exist before Page_Main reads a_edit and the field values. The
            ' parent's Page_Loading hook runs next, then this page's own Page_Load hook.
            Me.ParentPage.Page_Loading()

            ' Page Load
            Page_Load()
        End Sub

#End Region

#Region " Page_Unload "

        '
        ' Page Unload
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing releases the shared objects without redirecting; Page_Unload on the outer
            ' page reaches this at the end of each request.
            Page_Terminate("")
        End Sub

#End Region

#Region "Page_Load"

        '
        ' Page_Load
        '
        Public Sub Page_Load()

        End Sub

#End Region

#Region " Page_Unload "

        '
        ' Page_Unload
        '
        Public Sub Page_Unload()

        End Sub

#End Region

#Region " Page_Redirecting "

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)

        End Sub

#End Region

#Region " Message_Showing event "

        ' Message Showing event
        ' type = ''|'success'|'failure', msg = message
        Public Sub Message_Showing(ByRef msg As String, ByVal [type] As String)

        End Sub

#End Region

#Region "Page Data Rendering event"
        ''' <summary>
        ''' Empty hook called by ShowPageHeader; whatever it assigns to header is what gets written,
        ''' and an empty result writes nothing.
        ''' </summary>
        Public Sub Page_DataRendering(ByRef header As String)

        End Sub
#End Region

#Region "Page Data Rendered event"
        ''' <summary>
        ''' Empty hook called by ShowPageFooter, which writes the footer text this hook leaves in
        ''' place.
        ''' </summary>
        Public Sub Page_DataRendered(ByRef footer As String)

        End Sub
#End Region

#Region "Form_CustomValidate event"

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message if validation failed
            Return True
        End Function

#End Region

    End Class

End Class
