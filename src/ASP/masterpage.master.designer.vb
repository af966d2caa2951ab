Option Strict Off
Option Explicit On

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class masterpage_master
    Inherits System.Web.UI.MasterPage

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Admin/masterpage.master"
        Me.ContentPlaceHolders.Add("content")
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlContent() As System.Web.UI.WebControls.ContentPlaceHolder
        Dim __ctrl As New System.Web.UI.WebControls.ContentPlaceHolder()
        __ctrl.ID = "Content"
        If Me.ContentTemplates IsNot Nothing AndAlso Me.ContentTemplates.Contains("Content") Then
            CType(Me.ContentTemplates("Content"), System.Web.UI.ITemplate).InstantiateIn(__ctrl)
        End If
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As masterpage_master)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf & "<head>" & vbCrLf & vbTab & "<title>Travel System Centralized</title>" & vbCrLf & vbTab & "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbCrLf & "</head>" & vbCrLf & "<body>" & vbCrLf))
        parser.AddParsedSubObject(Me.__BuildControlContent())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
