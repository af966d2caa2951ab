Option Strict Off
Option Explicit On

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class UserTypeadd
    Inherits Global.UserTypeadd

    Private Shared __initialized As Boolean

    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Admin/UserTypeadd.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/UserTypeadd.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/UserTypeadd.aspx.vb"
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
        Me.WriteUTF8ResourceString(__w, 0, 804, True)
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(UserType.Sort.FldErrMsg))
        Me.WriteUTF8ResourceString(__w, 804, 1108, True)
        __w.Write(vbCrLf & "UserType_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 1912, 449, True)
        __w.Write(Language.Phrase("Add"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(UserType.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(UserType.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        UserType_add.ShowPageHeader()
        UserType_add.ShowMessage()
        Me.WriteUTF8ResourceString(__w, 2361, 411, True)
        If UserType.UserTypeName.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UserTypeName""")
            __w.Write(UserType.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(UserType.UserTypeName.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(UserType.UserTypeName.CellAttributes)
            __w.Write("><span id=""el_UserTypeName"">" & vbCrLf & "<input type=""text"" name=""x_UserTypeName"" id=""x_UserTypeName"" size=""30"" maxlength=""50"" value=""")
            __w.Write(UserType.UserTypeName.EditValue)
            __w.Write("""")
            __w.Write(UserType.UserTypeName.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(UserType.UserTypeName.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If UserType.Sort.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort""")
            __w.Write(UserType.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(UserType.Sort.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(UserType.Sort.CellAttributes)
            __w.Write("><span id=""el_Sort"">" & vbCrLf & "<input type=""text"" name=""x_Sort"" id=""x_Sort"" size=""30"" value=""")
            __w.Write(UserType.Sort.EditValue)
            __w.Write("""")
            __w.Write(UserType.Sort.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(UserType.Sort.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If UserType.Show.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Show""")
            __w.Write(UserType.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(UserType.Show.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(UserType.Show.CellAttributes)
            __w.Write("><span id=""el_Show"">" & vbCrLf)
            If AspNetMaker9_Travel_System_Centralized.ew_SameStr(UserType.Show.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show"" id=""x_Show"" value=""1""")
            __w.Write(selwrk)
            __w.Write(UserType.Show.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(UserType.Show.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("AddBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        UserType_add.ShowPageFooter()
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As UserTypeadd)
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
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return -665225346
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
