Option Strict Off
Option Explicit On

' The page class is public, as the compiled view that inherits it
Partial Public Class ApplicationDetailsedit
End Class

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class ApplicationDetailsedit
    Inherits Global.ApplicationDetailsedit

    Private Shared __initialized As Boolean

    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Admin/ApplicationDetailsedit.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/Admin/ApplicationDetailsedit.aspx"
            dependencies(1) = "~/Admin/masterpage.master"
            dependencies(2) = "~/Admin/masterpage.master.vb"
            dependencies(3) = "~/Admin/ApplicationDetailsedit.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        __w.Write("<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
        __w.Write(Language.Phrase("Edit"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(ApplicationDetails.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(ApplicationDetails.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ApplicationDetails_edit.ShowPageHeader()
        ApplicationDetails_edit.ShowMessage()
        __w.Write(vbCrLf & "<form name=""fApplicationDetailsedit"" id=""fApplicationDetailsedit"" action=""ApplicationDetailsedit.aspx"" method=""post"" enctype=""multipart/form-data"">" & vbCrLf & "<p />" & vbCrLf & "<input type=""hidden"" name=""a_edit"" id=""a_edit"" value=""U"" />" & vbCrLf & "<input type=""hidden"" name=""x_DetailsID"" id=""x_DetailsID"" value=""")
        __w.Write(ew_HtmlEncode(ApplicationDetails.DetailsID.CurrentValue))
        __w.Write(""" />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable"">" & vbCrLf)
        If ApplicationDetails.ApplicationID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_ApplicationID""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.ApplicationID.FldCaption)
            __w.Write("<span class=""ewRequired"">&nbsp;*</span></td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.ApplicationID.CellAttributes)
            __w.Write("><span id=""el_ApplicationID"">" & vbCrLf)
            If ew_NotEmpty(ApplicationDetails.ApplicationID.SessionValue) Then
                __w.Write("<div")
                __w.Write(ApplicationDetails.ApplicationID.ViewCustomAttributes)
                __w.Write(">")
                __w.Write(ApplicationDetails.ApplicationID.ViewValue)
                __w.Write("</div>" & vbCrLf & "<input type=""hidden"" id=""x_ApplicationID"" name=""x_ApplicationID"" value=""")
                __w.Write(ew_HtmlEncode(ApplicationDetails.ApplicationID.CurrentValue))
                __w.Write(""" />" & vbCrLf)
            Else
                __w.Write("<select id=""x_ApplicationID"" name=""x_ApplicationID""")
                __w.Write(ApplicationDetails.ApplicationID.EditAttributes)
                __w.Write(">" & vbCrLf)
                For Each __opt As OrderedDictionary In ApplicationDetails.ApplicationID.EditValue
                    __w.Write("<option value=""")
                    __w.Write(ew_HtmlEncode(__opt("0")))
                    __w.Write("""")
                    If ew_SameStr(__opt("0"), ApplicationDetails.ApplicationID.CurrentValue) Then __w.Write(" selected=""selected""")
                    __w.Write(">")
                    __w.Write(ew_HtmlEncode(__opt("1")))
                    __w.Write("</option>" & vbCrLf)
                Next
                __w.Write("</select>" & vbCrLf)
            End If
            __w.Write("</span>")
            __w.Write(ApplicationDetails.ApplicationID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.Tittle_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Tittle_AR""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.Tittle_AR.FldCaption)
            __w.Write("<span class=""ewRequired"">&nbsp;*</span></td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.Tittle_AR.CellAttributes)
            __w.Write("><span id=""el_Tittle_AR"">" & vbCrLf & "<input type=""text"" name=""x_Tittle_AR"" id=""x_Tittle_AR"" size=""30"" maxlength=""255"" value=""")
            __w.Write(ApplicationDetails.Tittle_AR.EditValue)
            __w.Write("""")
            __w.Write(ApplicationDetails.Tittle_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.Tittle_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.Tittle_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Tittle_EN""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.Tittle_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.Tittle_EN.CellAttributes)
            __w.Write("><span id=""el_Tittle_EN"">" & vbCrLf & "<input type=""text"" name=""x_Tittle_EN"" id=""x_Tittle_EN"" size=""30"" maxlength=""255"" value=""")
            __w.Write(ApplicationDetails.Tittle_EN.EditValue)
            __w.Write("""")
            __w.Write(ApplicationDetails.Tittle_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.Tittle_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.TabName_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_TabName_AR""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.TabName_AR.FldCaption)
            __w.Write("<span class=""ewRequired"">&nbsp;*</span></td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.TabName_AR.CellAttributes)
            __w.Write("><span id=""el_TabName_AR"">" & vbCrLf & "<input type=""text"" name=""x_TabName_AR"" id=""x_TabName_AR"" size=""30"" maxlength=""255"" value=""")
            __w.Write(ApplicationDetails.TabName_AR.EditValue)
            __w.Write("""")
            __w.Write(ApplicationDetails.TabName_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.TabName_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.TabName_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_TabName_EN""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.TabName_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.TabName_EN.CellAttributes)
            __w.Write("><span id=""el_TabName_EN"">" & vbCrLf & "<input type=""text"" name=""x_TabName_EN"" id=""x_TabName_EN"" size=""30"" maxlength=""255"" value=""")
            __w.Write(ApplicationDetails.TabName_EN.EditValue)
            __w.Write("""")
            __w.Write(ApplicationDetails.TabName_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.TabName_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.Photo.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Photo""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.Photo.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.Photo.CellAttributes)
            __w.Write("><span id=""el_Photo"">" & vbCrLf & "<div id=""old_x_Photo"">")
            If ew_NotEmpty(ApplicationDetails.Photo.HrefValue) Then
                __w.Write("<a href=""")
                __w.Write(ApplicationDetails.Photo.HrefValue)
                __w.Write("""")
                __w.Write(ApplicationDetails.Photo.LinkAttributes)
                __w.Write(">")
                __w.Write(ew_HtmlEncode(ApplicationDetails.Photo.EditValue))
                __w.Write("</a>")
            End If
            __w.Write("</div>" & vbCrLf & "<div id=""new_x_Photo"">" & vbCrLf)
            If ew_NotEmpty(ApplicationDetails.Photo.Upload.DbValue) Then
                __w.Write("<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""1"" checked=""checked"" />")
                __w.Write(Language.Phrase("Keep"))
                __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""2"" />")
                __w.Write(Language.Phrase("Remove"))
                __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""3"" />")
                __w.Write(Language.Phrase("Replace"))
                __w.Write("</label><br />" & vbCrLf & "<input type=""file"" name=""x_Photo"" id=""x_Photo"" size=""30"" onchange=""this.form.a_Photo[2].checked = true;""")
            Else
                __w.Write("<input type=""hidden"" name=""a_Photo"" id=""a_Photo"" value=""3"" />" & vbCrLf & "<input type=""file"" name=""x_Photo"" id=""x_Photo"" size=""30""")
            End If
            __w.Write(ApplicationDetails.Photo.EditAttributes)
            __w.Write(" />" & vbCrLf & "</div>" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.Photo.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.PhotoCaption_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_PhotoCaption_AR""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.PhotoCaption_AR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.PhotoCaption_AR.CellAttributes)
            __w.Write("><span id=""el_PhotoCaption_AR"">" & vbCrLf & "<input type=""text"" name=""x_PhotoCaption_AR"" id=""x_PhotoCaption_AR"" size=""30"" maxlength=""255"" value=""")
            __w.Write(ApplicationDetails.PhotoCaption_AR.EditValue)
            __w.Write("""")
            __w.Write(ApplicationDetails.PhotoCaption_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.PhotoCaption_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.PhotoCaption_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_PhotoCaption_EN""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.PhotoCaption_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.PhotoCaption_EN.CellAttributes)
            __w.Write("><span id=""el_PhotoCaption_EN"">" & vbCrLf & "<input type=""text"" name=""x_PhotoCaption_EN"" id=""x_PhotoCaption_EN"" size=""30"" maxlength=""255"" value=""")
            __w.Write(ApplicationDetails.PhotoCaption_EN.EditValue)
            __w.Write("""")
            __w.Write(ApplicationDetails.PhotoCaption_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.PhotoCaption_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.Description_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Description_AR""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.Description_AR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.Description_AR.CellAttributes)
            __w.Write("><span id=""el_Description_AR"">" & vbCrLf & "<textarea name=""x_Description_AR"" id=""x_Description_AR"" cols=""35"" rows=""4""")
            __w.Write(ApplicationDetails.Description_AR.EditAttributes)
            __w.Write(">")
            __w.Write(ApplicationDetails.Description_AR.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.Description_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.Description_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Description_EN""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.Description_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.Description_EN.CellAttributes)
            __w.Write("><span id=""el_Description_EN"">" & vbCrLf & "<textarea name=""x_Description_EN"" id=""x_Description_EN"" cols=""35"" rows=""4""")
            __w.Write(ApplicationDetails.Description_EN.EditAttributes)
            __w.Write(">")
            __w.Write(ApplicationDetails.Description_EN.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.Description_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.Sort.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.Sort.FldCaption)
            __w.Write("<span class=""ewRequired"">&nbsp;*</span></td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.Sort.CellAttributes)
            __w.Write("><span id=""el_Sort"">" & vbCrLf & "<input type=""text"" name=""x_Sort"" id=""x_Sort"" size=""30"" value=""")
            __w.Write(ApplicationDetails.Sort.EditValue)
            __w.Write("""")
            __w.Write(ApplicationDetails.Sort.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.Sort.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If ApplicationDetails.Show.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Show""")
            __w.Write(ApplicationDetails.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(ApplicationDetails.Show.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(ApplicationDetails.Show.CellAttributes)
            __w.Write("><span id=""el_Show"">" & vbCrLf & "<input type=""checkbox"" name=""x_Show"" id=""x_Show"" value=""1""")
            If ew_SameStr(ApplicationDetails.Show.CurrentValue, "1") Then __w.Write(" checked=""checked""")
            __w.Write(ApplicationDetails.Show.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(ApplicationDetails.Show.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        __w.Write(ew_BtnCaption(Language.Phrase("EditBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        ApplicationDetails_edit.ShowPageFooter()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As ApplicationDetailsedit)
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1317424582
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
