Imports System.Text
Imports Kontrole

Public Class PassMaker
    Inherits SecHandler

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents Header1 As Header
    Protected WithEvents Footer1 As Footer

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtLozinka As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtHash As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnHash As System.Web.UI.WebControls.Button
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents HEAD1 As Kontrole.Head
    Protected WithEvents Menu1 As Kontrole.Menu

    Private Sub btnHash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHash.Click
        If Not Page.IsValid Then Exit Sub
        txtHash.Text = SecurityUtility.HashText(txtLozinka.Text)
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        ' Set the focus to the password field
        Dim sb As New StringBuilder()
        sb.Append("<script language=""javascript"">" & ControlChars.Lf)
        sb.Append("<!--" & ControlChars.Lf)
        sb.AppendFormat(ControlChars.Tab & ControlChars.Tab & "document.getElementById('{0}').focus();" & ControlChars.Lf, txtLozinka.ClientID)
        sb.Append("// -->" & ControlChars.Lf)
        sb.Append("</script>" & ControlChars.Lf)

        If Not Page.IsStartupScriptRegistered(txtLozinka.ClientID & "_Focus") Then
            Page.RegisterStartupScript(txtLozinka.ClientID & "_Focus", sb.ToString())
        End If
    End Sub

End Class
