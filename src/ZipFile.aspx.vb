Imports System.IO
Imports System.Text
Imports System.Collections.Specialized
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ICSharpCode.SharpZipLib.Zip

Imports Kontrole

Public Class ZipFile
    Inherits SecHandler

    ''' <summary>
    ''' The file list for the current user, kept in Session under "dtDatoteke" so it survives
    ''' postbacks; Page_Load restores or builds it, Page_UnLoad writes it back, and the add, delete
    ''' and zip handlers read or change it in between.
    ''' </summary>
    Dim dtDatoteke As DataTable

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Protected WithEvents HEAD1 As Kontrole.Head
    Protected WithEvents HEADER1 As Kontrole.Header
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents btnDodajDatoteku As System.Web.UI.WebControls.Button
    Protected WithEvents dgrdDatoteke As System.Web.UI.WebControls.DataGrid
    Protected WithEvents lstLevel As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtComment As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnZip As System.Web.UI.WebControls.Button
    Protected WithEvents Menu1 As Kontrole.Menu
    Protected WithEvents FOOTER1 As Kontrole.Footer
    Protected WithEvents txtFile As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDestFile As System.Web.UI.WebControls.TextBox
    Protected WithEvents lblArhivirano As System.Web.UI.WebControls.Label
    Protected WithEvents pnlResult As System.Web.UI.WebControls.Panel
    Protected WithEvents pnlUnos As System.Web.UI.WebControls.Panel

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Runs once per grid row during DataBind; header and footer rows are skipped because they
    ''' carry no DataItem and no btnDel.
    ''' </summary>
    Public Sub DataGrid_ItemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles dgrdDatoteke.ItemDataBound
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim strId As String = DataBinder.Eval(e.Item.DataItem, "ID")
            ' Dobivam ID za svaki zapis 
            '========================================================================
            ' Brisanje:
            ' 1. Prvo dobivam tipku btnDel
            Dim delBtn As ImageButton
            ' The row's ID goes both into the browser confirm text and into CommandArgument, which
            ' Item_Click later reads to find the row to remove; cancelling the confirm returns
            ' false from onclick, so no postback and no command follow.
            delBtn = CType(e.Item.FindControl("btnDel"), ImageButton)
            ' 2. Postavljam na nju confirm
            delBtn.Attributes.Add("onclick", String.Format("return confirm('Jeste li sigurni da želite izbrisati datoteku sa ID = ""{0}""?')", strId))
            ' 3. Postavljam CommandArgument (određuje se koji ID se prenosi u slučaju klika)
            delBtn.CommandArgument = strId
        End If
    End Sub
    ''' <summary>
    ''' Handles every command from the grid; CommandArgument is converted to Integer before the
    ''' command name is checked, and only "Del" does anything.
    ''' </summary>
    Public Sub Item_Click(ByVal sender As Object, ByVal e As DataGridCommandEventArgs) Handles dgrdDatoteke.ItemCommand
        Dim id As Integer = CType(e.CommandArgument, Integer)
        Dim cName As String = e.CommandName
        Select Case cName
            Case "Del"
                ' Rows.Find can search by the ID value because Page_Load made ID the primary key;
                ' an ID that is no longer in the table is ignored, and the grid is rebound either
                ' way.
                Dim dr As DataRow = dtDatoteke.Rows.Find(id)
                If Not dr Is Nothing Then dtDatoteke.Rows.Remove(dr)
                BindData()
        End Select
    End Sub

    ''' <summary>
    ''' On the first request, or when the session no longer holds the table, a fresh empty table is
    ''' built, stored and bound; on a postback with a stored table nothing is rebound here, only the
    ''' handlers that change the table call BindData.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stavljanje DataTablea u Session
        If Page.IsPostBack AndAlso Not Session("dtDatoteke") Is Nothing Then
            dtDatoteke = CType(Session("dtDatoteke"), DataTable)
        Else
            dtDatoteke = New DataTable("Datoteke")
            With dtDatoteke
                Dim idcol As New DataColumn("ID", GetType(Int32))
                ' IDs start at 0 and rise by 1 per added row, so the first three files get 0, 1
                ' and 2; removing a row does not free its ID for reuse.
                idcol.AutoIncrement = True
                idcol.AutoIncrementSeed = 0
                idcol.AutoIncrementStep = 1
                idcol.Unique = True

                .Columns.Add(idcol)
                .Columns.Add("Datoteka", GetType(String))
                .Columns.Add("Putanja", GetType(String))
                ' Velicina holds the size in kilobytes as filled in by AddToList.
                .Columns.Add("Velicina", GetType(Double))

                ' ključna kolona
                Dim pk(0) As DataColumn
                pk(0) = idcol

                .PrimaryKey = pk
            End With
            Session("dtDatoteke") = dtDatoteke
            BindData()
        End If
    End Sub

    ''' <summary>
    ''' Stores the table again at the end of every request, including the first, so later postbacks
    ''' find it.
    ''' </summary>
    Private Sub Page_UnLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Session("dtDatoteke") = dtDatoteke
    End Sub

    '===========================================================================
    'Postavljanje fokusa na prvo polje
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        ' The script focuses txtFile once the page loads; registering it under a key built from
        ' the control's ClientID means it is added at most once per page.
        Dim strJS As New StringBuilder
        With strJS
            .Append("<script language=""javascript"">" & ControlChars.Lf)
            .Append("<!--" & ControlChars.Lf)
            .AppendFormat(ControlChars.Tab & ControlChars.Tab & "document.getElementById('{0}').focus();" & ControlChars.Lf, txtFile.ClientID)
            .Append("// -->" & ControlChars.Lf)
            .Append("</script>" & ControlChars.Lf)
        End With
        If Not Page.IsStartupScriptRegistered(txtFile.ClientID & "_Focus") Then
            Page.RegisterStartupScript(txtFile.ClientID & "_Focus", strJS.ToString)
        End If
    End Sub

    ''' <summary>
    ''' txtFile is taken as a virtual or application-relative path and mapped to disk; a path
    ''' MapPath cannot map throws, lands in the catch and is shown in lblError.
    ''' </summary>
    Private Sub btnDodajDatoteku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDodajDatoteku.Click
        Try
            Dim filePath As String = Server.MapPath(txtFile.Text)
            If File.Exists(filePath) Then
                AddToList(filePath)
                BindData()
                HideError()
            Else
                ShowError("Datoteka <b>" & filePath & "</b> ne postoji!")
            End If
        Catch Exc As Exception
            ShowError(Exc.Message)
        End Try
    End Sub

#Region " Private members "
    ''' <summary>
    ''' Adds one row for an existing file while the ID column fills itself. Size is stored in KB
    ''' rounded to three decimals, e.g. 1536 bytes gives 1.5 and 100 bytes gives 0.098. The same
    ''' file can be added twice, giving two rows with different IDs.
    ''' </summary>
    Private Sub AddToList(ByVal path As String)
        Try
            Dim fInfo As FileInfo = New FileInfo(path)
            Dim dr As DataRow = dtDatoteke.NewRow
            dr("Datoteka") = fInfo.Name
            dr("Putanja") = fInfo.FullName
            dr("Velicina") = Math.Round(fInfo.Length / 1024, 3)
            dtDatoteke.Rows.Add(dr)
        Catch Exc As Exception
            ShowError(Exc.Message)
        End Try
    End Sub

    Private Sub BindData()
        dgrdDatoteke.DataSource = dtDatoteke
        dgrdDatoteke.DataBind()
    End Sub

    Private Sub ShowError(ByVal msg As String)
        lblError.Visible = True
        lblError.Text = msg
    End Sub

    Private Sub HideError()
        lblError.Visible = False
        lblError.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Swaps the input panel for the result panel and shows the message there; called only after a
    ''' successful archive.
    ''' </summary>
    Private Sub Success(ByVal msg As String)
        pnlResult.Visible = True
        pnlUnos.Visible = False
        lblArhivirano.Text = msg
    End Sub
#End Region

    ''' <summary>
    ''' Stops with an error if the list is empty, the target name is blank, the target already
    ''' exists or the output folder cannot be created; otherwise hands every stored full path to
    ''' ZipUtility.Zip.
    ''' </summary>
    Private Sub btnZip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZip.Click
        If dtDatoteke.Rows.Count = 0 Then
            ShowError("Morate specificirati minimalno jednu datoteku za zipanje!")
            Exit Sub
        End If
        ' Backslashes become forward slashes so GetFileName strips any folder part the user typed,
        ' e.g. "a\b\arhiva" becomes "arhiva", which the next line turns into "arhiva.zip".
        Dim destFile As String = Path.GetFileName(txtDestFile.Text.Replace("\", "/"))
        ' The extension check ignores case, so "X.ZIP" is kept as it is; an empty name is left
        ' empty so the check below can report it.
        If destFile <> String.Empty AndAlso Path.GetExtension(destFile).ToLower() <> ".zip" Then destFile &= ".zip"
        ' Built before the empty-name check; for an empty name it maps only to the folder itself
        ' and is never used.
        Dim destFileOnDisk As String = Server.MapPath(Opcije.ZipedFilesDirectory & "/" & destFile)
        If destFile = String.Empty Then
            ShowError("Potrebno je upisati naziv odredišne datoteke!")
            Exit Sub
        ElseIf File.Exists(destFileOnDisk) Then
            ShowError("Datoteka <br>" & destFileOnDisk & "<br>već postoji! Odaberite drugi naziv!")
            Exit Sub
        ElseIf Not Directory.Exists(Server.MapPath(Opcije.ZipedFilesDirectory)) Then
            Try
                Directory.CreateDirectory(Server.MapPath(Opcije.ZipedFilesDirectory))
            Catch
                ShowError("Direktorij <br>" & Opcije.ZipedFilesDirectory & "<br>ne postoji!")
                Exit Sub
            End Try
        End If
        Try
            Dim lstFilesToZip As StringCollection = New StringCollection
            ' Rows are read in table order, so archive entries follow the order in which files
            ' were added.
            For Each dr As DataRow In dtDatoteke.Rows
                lstFilesToZip.Add(CType(dr("Putanja"), String))
            Next
            ' The selected level is passed unchecked; Zip falls back to level 9 for anything
            ' outside 0 to 9. A False result means Zip has already deleted the partial archive.
            Dim isZipped As Boolean = ZipUtility.Zip(destFileOnDisk, lstFilesToZip, CType(lstLevel.SelectedItem.Value, Integer), txtComment.Text)
            If isZipped Then
                Success("Arhviranje datoteka je uspješno završilo!<br>Kreirana datoteka je " + Opcije.ZipedFilesDirectory + "/" + destFile)
            Else
                ShowError("Arhiviranje nije uspjelo!")
            End If
        Catch Exc As Exception
            ShowError("Greška: " & Exc.Message)
        End Try

    End Sub
End Class
