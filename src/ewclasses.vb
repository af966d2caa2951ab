'
' Base class of the page objects
'
Public Class AspNetMakerPage
    ''' <summary>
    ''' The ASPX page that owns this page object; derived pages reach their table objects through
    ''' it.
    ''' </summary>
    Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
    Protected m_Page As AspNetMakerPage
    Protected m_PageID As String
    Protected m_PageObjName As String
    Protected m_PageObjTypeName As String
    Protected m_TableName As String
    Protected m_Table As cTable

    Public ReadOnly Property ParentPage() As AspNetMaker9_Travel_System_Centralized
        Get
            Return m_ParentPage
        End Get
    End Property

    ''' <summary>
    ''' Whatever the derived constructor stored in m_TableName; the add page's Page_Init passes it
    ''' to LoadCurrentUserLevel.
    ''' </summary>
    Public ReadOnly Property TableName() As String
        Get
            Return m_TableName
        End Get
    End Property
End Class

'
' Phrases of the language file lang/english.xml
'
Public Class cLanguage
    ''' <summary>
    ''' Shared by all requests, so the XML file is parsed by the first cLanguage only, and later
    ''' constructors return at once.
    ''' </summary>
    Private Shared Phrases As Dictionary(Of String, String)

    Public Sub New(ByVal APage As AspNetMakerPage)
        If Phrases IsNot Nothing Then Exit Sub
        Dim dict As New Dictionary(Of String, String)
        For Each phrase As XElement In XDocument.Load(HttpRuntime.AppDomainAppPath & "lang/english.xml").Root.Elements("phrase")
            ' Each phrase element supplies id and value attributes; a repeated id keeps the last
            ' value, since indexer assignment replaces instead of throwing. The dictionary is
            ' filled completely before it is assigned to Phrases, so no request sees it
            ' half-built.
            dict(phrase.@id) = phrase.@value
        Next
        Phrases = dict
    End Sub

    Public Function Phrase(ByVal Id As String) As String
        ' An unknown id gives "" instead of an exception.
        Return If(Phrases.ContainsKey(Id), Phrases(Id), "")
    End Function
End Class

'
' Posted form, multipart too
'
Public Class cFormObj
    Public Index As Integer = 0

    Public Function GetValue(ByVal Name As String) As String
        Return HttpContext.Current.Request.Form(Name)
    End Function

    Public Function HasValue(ByVal Name As String) As Boolean
        ' Tells a missing field apart from one posted empty, which a VB comparison of GetValue
        ' with "" cannot do.
        Return HttpContext.Current.Request.Form(Name) IsNot Nothing
    End Function
End Class

'
' Field of a table
'
Public Class cField
    Public TblVar As String
    Public FldName As String
    Public FldCaption As String
    ''' <summary>
    ''' ValidateForm adds this to gsFormError when the field's check fails.
    ''' </summary>
    Public FldErrMsg As String
    Public FldIsDetailKey As Boolean = False
    Public Visible As Boolean = True
    Public [ReadOnly] As Boolean = False
    ''' <summary>
    ''' The working value: setting QueryStringValue, FormValue or DbValue also writes it, so it
    ''' holds whichever source was set last.
    ''' </summary>
    Public CurrentValue As Object
    Public EditValue As Object
    Public ViewValue As Object
    Public HrefValue As Object
    Public TooltipValue As Object
    Public ViewCustomAttributes As String = ""
    Public EditCustomAttributes As String = ""
    Public LinkCustomAttributes As String = ""
    Public CellAttributes As String = ""
    Public CustomMsg As String = ""
    Public LinkAttrs As New Dictionary(Of String, String)
    Public Upload As cUpload
    Public UploadPath As String

    Public Sub New(ByVal TableVar As String, ByVal Name As String, Optional ByVal ErrMsg As String = "")
        TblVar = TableVar
        FldName = Name
        FldCaption = Name
        FldErrMsg = ErrMsg
    End Sub

    ' No field has tag captions; the callers fall back to their own
    Public Function FldTagCaption(ByVal i As Integer) As String
        Return ""
    End Function

    Private m_QueryStringValue As String = ""

    Public Property QueryStringValue() As String
        Get
            Return m_QueryStringValue
        End Get
        Set(ByVal v As String)
            m_QueryStringValue = v
            CurrentValue = v
        End Set
    End Property

    Private m_FormValue As Object

    Public Property FormValue() As Object
        Get
            Return m_FormValue
        End Get
        Set(ByVal v As Object)
            m_FormValue = v
            CurrentValue = v
        End Set
    End Property

    Private m_DbValue As Object

    Public Property DbValue() As Object
        Get
            Return m_DbValue
        End Get
        Set(ByVal v As Object)
            m_DbValue = v
            CurrentValue = v
        End Set
    End Property

    ' Kept in the session, so that a master key still holds on the next request
    Public Property SessionValue() As String
        Get
            ' The key joins table variable and field name, so table UserType and field Sort use
            ' UserType_Sort_SessionValue; an unset key reads as "".
            Return Convert.ToString(ew_Session(TblVar & "_" & FldName & "_SessionValue"))
        End Get
        Set(ByVal v As String)
            ew_Session(TblVar & "_" & FldName & "_SessionValue") = v
        End Set
    End Property

    Public ReadOnly Property EditAttributes() As String
        Get
            ' The leading space is added only when there are attributes, so markup can append this
            ' straight after other attributes.
            Return If(EditCustomAttributes <> "", " " & EditCustomAttributes, "")
        End Get
    End Property

    Public ReadOnly Property LinkAttributes() As String
        Get
            Dim sAtt As String = If(LinkCustomAttributes <> "", " " & LinkCustomAttributes, "")
            For Each attr As KeyValuePair(Of String, String) In LinkAttrs
                ' Values are HTML-encoded inside double quotes while keys are written as given, so
                ' LinkAttrs("target") = "_blank" adds target="_blank"; the table's ResetAttrs
                ' empties LinkAttrs.
                sAtt = sAtt & " " & attr.Key & "=""" & ew_HtmlEncode(attr.Value) & """"
            Next
            Return sAtt
        End Get
    End Property

    ' Set the new value of the field in the row unless the field is skipped; an empty value
    ' becomes the default
    Public Sub SetDbValue(ByVal rs As OrderedDictionary, ByVal Value As Object, ByVal DefaultValue As Object, ByVal Skip As Boolean)
        If Skip Then Exit Sub
        ' Skip leaves the row with no entry for the field; "  " with a DBNull default stores
        ' DBNull, while 0 and False are kept because their text is not blank.
        rs(FldName) = If(ew_Empty(Value), DefaultValue, Value)
    End Sub
End Class

'
' Uploaded file of a field; the posted a_<field> is the action: "1" keep, "2" remove, "3" replace
'
Public Class cUpload
    Public Index As Integer = 0
    Public DbValue As Object
    ''' <summary>
    ''' Stays DBNull until a file with content is posted.
    ''' </summary>
    Public Value As Object = DBNull.Value
    Public FileName As String = ""
    Public FileSize As Long = 0
    Public Action As String = ""
    Public Message As String = ""
    Private FldVar As String
    Private SessionKey As String
    Private Form As cFormObj

    Public Sub New(ByVal TblVar As String, ByVal FldName As String)
        FldVar = "x_" & FldName
        ' For a table UserType and field Photo, the form field is x_Photo and the session key is
        ' UserType_Photo_Upload.
        SessionKey = TblVar & "_" & FldName & "_Upload"
    End Sub

    Public Sub SetForm(ByVal ObjForm As cFormObj)
        Form = ObjForm
    End Sub

    ' Read the action and the posted file of this request
    Public Function UploadFile() As Boolean
        ' Substring(1) drops the x, so x_Photo reads its action from a_Photo.
        Action = Convert.ToString(Form.GetValue("a" & FldVar.Substring(1)))
        Dim postedFile As HttpPostedFile = HttpContext.Current.Request.Files(FldVar)
        ' An empty file input posts a file of length 0, which is treated as no file, so Value,
        ' FileName and FileSize keep their earlier contents.
        If postedFile IsNot Nothing AndAlso postedFile.ContentLength > 0 Then
            Dim bytes(postedFile.ContentLength - 1) As Byte
            postedFile.InputStream.Read(bytes, 0, bytes.Length)
            Value = bytes
            ' GetFileName keeps only the last part, since some browsers send the full client path.
            FileName = Path.GetFileName(postedFile.FileName)
            FileSize = bytes.Length
        End If
        Return True
    End Function

    Public Sub SaveToSession()
        ' Fixed positions: RestoreFromSession reads items 0 to 3 and RestoreDbFromSession reads
        ' item 4, so the order here must match both.
        ew_Session(SessionKey) = New Object() {Action, FileName, FileSize, Value, DbValue}
    End Sub

    Public Sub RestoreFromSession()
        Dim saved() As Object = ew_Session(SessionKey)
        ' With nothing saved, the fields keep their values.
        If saved Is Nothing Then Exit Sub
        Action = saved(0)
        FileName = saved(1)
        FileSize = saved(2)
        Value = saved(3)
    End Sub

    Public Sub RestoreDbFromSession()
        Dim saved() As Object = ew_Session(SessionKey)
        If saved IsNot Nothing Then DbValue = saved(4)
    End Sub

    Public Sub RemoveFromSession()
        HttpContext.Current.Session.Remove(SessionKey)
    End Sub

    ' Write the file into the upload folder
    Public Function SaveToFile(ByVal UploadPath As String, ByVal NewFileName As String, ByVal Overwrite As Boolean) As Boolean
        Dim sFolder As String = ew_UploadPathEx(True, UploadPath)
        ' CreateDirectory also creates missing parent folders and does nothing for a folder that
        ' exists.
        Directory.CreateDirectory(sFolder)
        ' Without Overwrite, an existing file makes this return False and nothing is written;
        ' Value must already hold the bytes read by UploadFile.
        If Not Overwrite AndAlso File.Exists(sFolder & NewFileName) Then Return False
        File.WriteAllBytes(sFolder & NewFileName, Value)
        Return True
    End Function
End Class

'
' Connection to SQL Server, its connection string "Conn" in web.config
'
Public Class cConnection
    Implements IDisposable

    Private Conn As SqlConnection
    Private TempDataReader As SqlDataReader

    Public Sub New()
        ' Opened at once, so a bad connection string or an unreachable server throws in the page
        ' constructor.
        Conn = New SqlConnection(Configuration.ConfigurationManager.ConnectionStrings("Conn").ConnectionString)
        Conn.Open()
    End Sub

    ' Command with the values of Params as its parameters, @ and the key for a name
    Private Function GetCommand(ByVal Sql As String, ByVal Params As OrderedDictionary) As SqlCommand
        Dim Cmd As New SqlCommand(Sql, Conn)
        If Params IsNot Nothing Then
            For Each entry As DictionaryEntry In Params
                ' Each key becomes @key, so keys must match the names in the SQL; Nothing is sent
                ' as DBNull, since SqlClient treats a parameter holding Nothing as not supplied.
                Cmd.Parameters.AddWithValue("@" & entry.Key, If(entry.Value, DBNull.Value))
            Next
        End If
        Return Cmd
    End Function

    Public Function GetDataReader(ByVal Sql As String, Optional ByVal Params As OrderedDictionary = Nothing) As SqlDataReader
        ' The caller owns the reader and closes it, as the Using blocks in cAdvancedSecurity do.
        Return GetCommand(Sql, Params).ExecuteReader()
    End Function

    Public Function GetTempDataReader(ByVal Sql As String) As SqlDataReader
        ' Only one temp reader is tracked: asking for another first closes the previous one.
        CloseTempDataReader()
        TempDataReader = GetDataReader(Sql)
        Return TempDataReader
    End Function

    Public Sub CloseTempDataReader()
        If TempDataReader IsNot Nothing Then TempDataReader.Close()
        TempDataReader = Nothing
    End Sub

    ' Current row by column name
    Public Function GetRow(ByVal dr As SqlDataReader) As OrderedDictionary
        Dim Row As New OrderedDictionary
        For i As Integer = 0 To dr.FieldCount - 1
            ' Keyed by column name, so if two columns share a name, the later one's value remains.
            Row(dr.GetName(i)) = dr(i)
        Next
        Return Row
    End Function

    ' All rows, each by column index "0", "1", ...
    Public Function GetRows(ByVal Sql As String) As ArrayList
        Dim Rows As New ArrayList
        Using dr As SqlDataReader = GetDataReader(Sql)
            While dr.Read()
                Dim Row As New OrderedDictionary
                For i As Integer = 0 To dr.FieldCount - 1
                    ' Keys are column positions as text, "0", "1", ..., so callers read Row("0")
                    ' rather than by name.
                    Row.Add(CStr(i), dr(i))
                Next
                Rows.Add(Row)
            End While
        End Using
        Return Rows
    End Function

    ' Run SQL with parameters, return the rows affected
    Public Function Execute(ByVal Sql As String, ByVal Params As OrderedDictionary) As Integer
        Return GetCommand(Sql, Params).ExecuteNonQuery()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The temp reader is closed before the connection it reads from.
        CloseTempDataReader()
        Conn.Dispose()
    End Sub
End Class

'
' Base class of the table objects
'
Public Class cTable
    Implements IDisposable

    Public TableVar As String
    Public TableName As String
    Public TableCaption As String
    Public UseTokenInUrl As Boolean = False
    Public CurrentAction As String = ""
    Public EventCancelled As Boolean = False
    Public SendEmail As Boolean = False
    Public CancelMessage As String = ""
    Public Export As String = ""
    Public CurrentFilter As String = ""
    Public RowType As Integer
    Public RowAttributes As String = ""
    Public Fields As New List(Of cField)
    Protected DefaultReturnUrl As String

    Public Sub New(ByVal TblVar As String, ByVal Caption As String, ByVal ListPage As String)
        TableVar = TblVar
        ' TableName starts out equal to the variable name; SQL wraps it in brackets under dbo.
        TableName = TblVar
        TableCaption = Caption
        DefaultReturnUrl = ListPage
    End Sub

    Protected Function AddField(ByVal Name As String, Optional ByVal ErrMsg As String = "") As cField
        ' Each field is also listed in Fields, which ResetAttrs walks.
        AddField = New cField(TableVar, Name, ErrMsg)
        Fields.Add(AddField)
    End Function

    ' Where to go back to after an add or edit
    Public Property ReturnUrl() As String
        Get
            ' A return URL stored in the session for this table wins over the list page passed to
            ' the constructor; a blank one falls back to that list page.
            If ew_NotEmpty(ew_Session(TableVar & "_ReturnUrl")) Then Return ew_Session(TableVar & "_ReturnUrl")
            Return DefaultReturnUrl
        End Get
        Set(ByVal v As String)
            ew_Session(TableVar & "_ReturnUrl") = v
        End Set
    End Property

    Public ReadOnly Property SQL() As String
        Get
            ' With TableName UserType and CurrentFilter [Show] = 1, this gives SELECT * FROM
            ' [dbo].[UserType] WHERE [Show] = 1; an empty filter adds no WHERE.
            Return "SELECT * FROM [dbo].[" & TableName & "]" & If(CurrentFilter <> "", " WHERE " & CurrentFilter, "")
        End Get
    End Property

    Public Sub ResetAttrs()
        RowAttributes = ""
        For Each fld As cField In Fields
            fld.LinkAttrs.Clear()
        Next
    End Sub

    ' No field has a title to set up
    Public Sub SetupFieldTitles()

    End Sub

    ' Nothing is held open by a table object
    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub
End Class
