Imports System.IO
Imports System.Text
Imports Kontrole

Public Class Unzip
    Inherits SecHandler

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Protected WithEvents HEAD1 As Kontrole.Head
    Protected WithEvents HEADER1 As Kontrole.Header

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
    Protected WithEvents Menu1 As Kontrole.Menu
    Protected WithEvents FOOTER1 As Kontrole.Footer
    Protected WithEvents pnlResult As System.Web.UI.WebControls.Panel
    Protected WithEvents lblUnziped As System.Web.UI.WebControls.Label
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents txtFile As System.Web.UI.WebControls.TextBox
    Protected WithEvents pnlUnos As System.Web.UI.WebControls.Panel
    Protected WithEvents btnUnzip As System.Web.UI.WebControls.Button

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        ' Set the focus to the file path field
        Dim sb As New StringBuilder()
        sb.Append("<script language=""javascript"">" & ControlChars.Lf)
        sb.Append("<!--" & ControlChars.Lf)
        sb.AppendFormat(ControlChars.Tab & ControlChars.Tab & "document.getElementById('{0}').focus();" & ControlChars.Lf, txtFile.ClientID)
        sb.Append("// -->" & ControlChars.Lf)
        sb.Append("</script>" & ControlChars.Lf)

        If Not Page.IsStartupScriptRegistered(txtFile.ClientID & "_Focus") Then
            Page.RegisterStartupScript(txtFile.ClientID & "_Focus", sb.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Prikaz greške
    ''' </summary>
    ''' <param name="msg">Poruka greške</param>
    Private Sub ShowError(ByVal msg As String)
        lblError.Visible = True
        lblError.Text = msg
    End Sub

    ''' <summary>
    ''' Skrivanje poruke greške
    ''' </summary>
    Private Sub HideError()
        lblError.Visible = False
        lblError.Text = String.Empty
    End Sub

    Private Sub btnUnzip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnzip.Click

        ' Provjera podataka
        Dim zipFile As String = txtFile.Text
        If zipFile = String.Empty Then
            ShowError("Potrebno je upisati putanju do zip datoteke!")
            Exit Sub
        End If

        Try
            zipFile = Server.MapPath(zipFile)
        Catch
            zipFile = String.Empty
        End Try
        If Not File.Exists(zipFile) Then
            ShowError("Potrebno je odabrati valjanu putanju do datoteke!")
            Exit Sub
        ElseIf Path.GetExtension(zipFile).ToLower() <> ".zip" Then
            ShowError("Informacije je moguće dobiti samo za zip datoteke!")
            Exit Sub
        End If

        ' Dekompresija datoteke
        Dim result As String = ZipUtility.Unzip(zipFile)
        If result <> String.Empty Then
            HideError()
            pnlResult.Visible = True
            pnlUnos.Visible = False
            lblUnziped.Text = "Dekompresija datoteke je uspjela!<br>Datoteke se nalaze u direktoriju " & result
        Else
            ShowError("Dekompresija nije uspjela!")
        End If
    End Sub
End Class
