Imports System.Security.Principal
Imports System.Web.Security
Imports Kontrole
Imports System.Text
Imports System.Web

Public Class Login
    Inherits System.Web.UI.Page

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
    Protected WithEvents lblInfo As System.Web.UI.WebControls.Label
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents txtUsername As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtLozinka As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ltlRefresh As System.Web.UI.WebControls.Literal
    Protected WithEvents btnPrijava As System.Web.UI.WebControls.Button
    Protected WithEvents HEAD1 As Kontrole.Head

    Private Sub btnPrijava_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrijava.Click

        If Not Me.Page.IsValid Then Exit Sub

        ' Provjera podataka
        Dim cookie As HttpCookie
        If txtUsername.Text = Opcije.Username And SecurityUtility.HashText(txtLozinka.Text) = Opcije.Lozinka Then
            lblInfo.Visible = True
            lblError.Visible = False
            ' Kreiraj cookie
            cookie = New HttpCookie("ZipLab")
            cookie.Values.Add("Ime", SecurityUtility.HashText(txtUsername.Text))
            cookie.Values.Add("Lozinka", SecurityUtility.HashText(txtLozinka.Text))
            ' Kolačić vrijedi do zatvaranja preglednika
            cookie.Expires = DateTime.MinValue
            Response.AppendCookie(cookie)
            Dim identity As IIdentity
            Dim principal As IPrincipal
            identity = New GenericIdentity(txtUsername.Text)
            principal = New GenericPrincipal(identity, New String() {})
            Context.User = principal

            Response.Redirect("Default.aspx")
        Else
            lblInfo.Visible = False
            lblError.Visible = True
        End If
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        ' Set the focus to the username field
        Dim sb As New StringBuilder()
        sb.Append("<script language=""javascript"">" & ControlChars.Lf)
        sb.Append("<!--" & ControlChars.Lf)
        sb.AppendFormat(ControlChars.Tab & ControlChars.Tab & "document.getElementById('{0}').focus();" & ControlChars.Lf, txtUsername.ClientID)
        sb.Append("// -->" & ControlChars.Lf)
        sb.Append("</script>" & ControlChars.Lf)

        If Not Page.IsStartupScriptRegistered(txtUsername.ClientID & "_Focus") Then
            Page.RegisterStartupScript(txtUsername.ClientID & "_Focus", sb.ToString())
        End If
    End Sub

End Class
