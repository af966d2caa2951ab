'
' Table ApplicationDetails
'
Public Class cApplicationDetails
    Inherits cTable

    Public DetailsID, ApplicationID, Tittle_AR, Tittle_EN, TabName_AR, TabName_EN, Photo, PhotoCaption_AR, PhotoCaption_EN, Description_AR, Description_EN, Sort, Show, UserID_Add, Date_Add, UserID_Edit, Date_Edit As cField

    Public Sub New(ByVal APage As AspNetMakerPage)
        MyBase.New("ApplicationDetails", "Application Details", "ApplicationDetailslist.aspx")
        DetailsID = AddField("DetailsID")
        ApplicationID = AddField("ApplicationID")
        Tittle_AR = AddField("Tittle_AR")
        Tittle_EN = AddField("Tittle_EN")
        TabName_AR = AddField("TabName_AR")
        TabName_EN = AddField("TabName_EN")
        Photo = AddField("Photo")
        Photo.Upload = New cUpload(TableVar, "Photo")
        Photo.UploadPath = "uploads/"
        PhotoCaption_AR = AddField("PhotoCaption_AR")
        PhotoCaption_EN = AddField("PhotoCaption_EN")
        Description_AR = AddField("Description_AR")
        Description_EN = AddField("Description_EN")
        Sort = AddField("Sort", "Incorrect integer value - Sort")
        Show = AddField("Show")
        UserID_Add = AddField("UserID_Add")
        Date_Add = AddField("Date_Add")
        UserID_Edit = AddField("UserID_Edit")
        Date_Edit = AddField("Date_Edit")
    End Sub

    ' Master table set by showmaster, kept in the session
    Public Property CurrentMasterTable() As String
        Get
            Return Convert.ToString(ew_Session(TableVar & "_MasterTable"))
        End Get
        Set(ByVal v As String)
            ew_Session(TableVar & "_MasterTable") = v
        End Set
    End Property

    ' Filter of the master record, and of its detail records
    Public ReadOnly Property MasterFilter() As String
        Get
            If CurrentMasterTable <> "Application" OrElse Not IsNumeric(ApplicationID.SessionValue) Then Return ""
            Return "[ApplicationID]=" & ew_AdjustSql(ApplicationID.SessionValue)
        End Get
    End Property

    Public ReadOnly Property DetailFilter() As String
        Get
            Return MasterFilter
        End Get
    End Property

    Public ReadOnly Property KeyFilter() As String
        Get
            If Not IsNumeric(DetailsID.CurrentValue) Then Return "0=1" ' Invalid key
            Return "[DetailsID] = " & ew_AdjustSql(DetailsID.CurrentValue)
        End Get
    End Property

    ' Update the record of KeyFilter with the values of RsNew, return the rows changed
    Public Function Update(ByVal RsNew As OrderedDictionary) As Integer
        Dim sSet As String = ""
        For Each sName As String In RsNew.Keys
            sSet = sSet & If(sSet = "", "", ", ") & "[" & sName & "] = @" & sName
        Next
        Return Conn.Execute("UPDATE [dbo].[" & TableName & "] SET " & sSet & " WHERE " & KeyFilter, RsNew)
    End Function

    ' Row Selecting event
    Public Sub Row_Selecting(ByRef filter As String)

    End Sub

    ' Row Selected event
    Public Sub Row_Selected(ByRef rs As OrderedDictionary)

    End Sub

    ' Row Rendering event
    Public Sub Row_Rendering()

    End Sub

    ' Row Rendered event
    Public Sub Row_Rendered()

    End Sub

    ' Row Updating event
    Public Function Row_Updating(ByVal rsold As OrderedDictionary, ByRef rsnew As OrderedDictionary) As Boolean

        ' Enter your code here
        ' To cancel, set return value to False and error message to CancelMessage
        Return True
    End Function

    ' Row Updated event
    Public Sub Row_Updated(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)

    End Sub
End Class

'
' Table Application
'
Public Class cApplication
    Inherits cTable

    Public ApplicationID As cField

    Public Sub New(ByVal APage As AspNetMakerPage)
        MyBase.New("Application", "Application", "Applicationlist.aspx")
        ApplicationID = AddField("ApplicationID")
    End Sub
End Class

'
' Table Users
'
Public Class cUsers
    Inherits cTable

    Public Sub New(ByVal APage As AspNetMakerPage)
        MyBase.New("Users", "Users", "Userslist.aspx")
    End Sub
End Class

'
' Table UserType
'
Public Class cUserType
    Inherits cTable

    Public UserTypeName, Sort, Show As cField

    Public Sub New(ByVal APage As AspNetMakerPage)
        MyBase.New("UserType", "User Type", "UserTypelist.aspx")
        UserTypeName = AddField("UserTypeName")
        Sort = AddField("Sort", "Incorrect integer value - Sort")
        Show = AddField("Show")
    End Sub

    ' Insert a record with the values of RsNew, return the rows added
    Public Function Insert(ByVal RsNew As OrderedDictionary) As Integer
        Dim sNames As String = "", sValues As String = ""
        For Each sName As String In RsNew.Keys
            sNames = sNames & If(sNames = "", "", ", ") & "[" & sName & "]"
            sValues = sValues & If(sValues = "", "", ", ") & "@" & sName
        Next
        Return Conn.Execute("INSERT INTO [dbo].[" & TableName & "] (" & sNames & ") VALUES (" & sValues & ")", RsNew)
    End Function

    ' Row Inserting event
    Public Function Row_Inserting(ByVal rsold As OrderedDictionary, ByRef rsnew As OrderedDictionary) As Boolean

        ' Enter your code here
        ' To cancel, set return value to False and error message to CancelMessage
        Return True
    End Function

    ' Row Inserted event
    Public Sub Row_Inserted(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)

    End Sub
End Class
