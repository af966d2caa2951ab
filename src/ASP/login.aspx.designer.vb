Option Strict Off
Option Explicit On

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class login
    Inherits Global.login

    Private Shared __initialized As Boolean

    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Admin/login.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/Admin/login.aspx"
            dependencies(1) = "~/Admin/masterpage.master"
            dependencies(2) = "~/Admin/masterpage.master.vb"
            dependencies(3) = "~/Admin/login.aspx.vb"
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
        __w.Write("<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("Login"))
        __w.Write("</p>" & vbCrLf)
        login_page.ShowMessage()
        __w.Write("<form name=""flogin"" id=""flogin"" action=""login.aspx"" method=""post"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""4"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td><span class=""aspnetmaker"">")
        __w.Write(Language.Phrase("Username"))
        __w.Write("</span></td>" & vbCrLf & vbTab & vbTab & "<td><span class=""aspnetmaker""><input type=""text"" name=""username"" id=""username"" size=""20"" value=""")
        __w.Write(ew_HtmlEncode(login_page.Username))
        __w.Write(""" /></span></td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td><span class=""aspnetmaker"">")
        __w.Write(Language.Phrase("Password"))
        __w.Write("</span></td>" & vbCrLf & vbTab & vbTab & "<td><span class=""aspnetmaker""><input type=""password"" name=""password"" id=""password"" size=""20"" /></span></td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><span class=""aspnetmaker""><label><input type=""checkbox"" name=""rememberme"" id=""rememberme"" value=""a"" />")
        __w.Write(Language.Phrase("RememberMe"))
        __w.Write("</label></span></td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td colspan=""2""><span class=""aspnetmaker""><input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        __w.Write(ew_BtnCaption(Language.Phrase("Login")))
        __w.Write(""" /></span></td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As login)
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
        Return -1046315264
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
