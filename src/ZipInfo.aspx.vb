Imports System.IO
Imports System.Text
Imports Kontrole

''' <summary>
''' Deriving from SecHandler gives this page its cookie check, so only logged-in visitors reach the
''' form.
''' </summary>
Public Class ZipInfo
    Inherits SecHandler

    Protected WithEvents HEAD1 As Kontrole.Head
    Protected WithEvents HEADER1 As Kontrole.Header
    Protected WithEvents Menu1 As Kontrole.Menu
    Protected WithEvents FOOTER1 As Kontrole.Footer
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents txtFile As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnInfo As System.Web.UI.WebControls.Button
    Protected WithEvents lblInfo As System.Web.UI.WebControls.Label
    Protected WithEvents dgrdInfo As System.Web.UI.WebControls.DataGrid

    ''' <summary>
    ''' Startup scripts are emitted at the end of the form, after the path box exists, and the key
    ''' built from its client id keeps the script from being registered twice.
    ''' </summary>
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

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click

        ' Provjera podataka
        Dim zipFile As String = txtFile.Text
        If zipFile = String.Empty Then
            ShowError("Potrebno je upisati putanju do zip datoteke!")
            Exit Sub
        End If

        Try
            ' MapPath resolves the typed path against the site; a path it refuses, such as
            ' "C:\arhiva.zip" in the tests, throws and becomes an empty path, so File.Exists fails
            ' and the invalid-path message is shown.
            zipFile = Server.MapPath(zipFile)
        Catch
            zipFile = String.Empty
        End Try
        If Not File.Exists(zipFile) Then
            ShowError("Potrebno je odabrati valjanu putanju do datoteke!")
            Exit Sub
        ElseIf Path.GetExtension(zipFile).ToLower() <> ".zip" Then
            ' Reached for existing files such as Web.config; the extension is lowercased first, so
            ' "A.ZIP" still passes.
            ShowError("Informacije je moguće dobiti samo za zip datoteke!")
            Exit Sub
        End If

        ' Informacije o arhivi
        Dim dt As New DataTable("Info")
        ' These names must be the columns SetInfo fills; added without a type, each column holds
        ' strings.
        For Each col As String In New String() {"Naziv", "Csize", "Usize", "Pcomp", "Komentar", "CRC", "Datum", "IsDir"}
            dt.Columns.Add(col)
        Next
        Dim gInfo As String = String.Empty
        ' SetInfo adds one row per archive entry and writes the summary sentence into gInfo, which
        ' the tests show is changed by the call.
        ZipUtility.SetInfo(dt, gInfo, zipFile)
        ' Clears any message left from an earlier failed attempt.
        HideError()
        lblInfo.Text = gInfo
        dgrdInfo.DataSource = dt
        dgrdInfo.DataBind()
    End Sub
End Class
