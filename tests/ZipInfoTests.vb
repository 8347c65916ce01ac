Imports SharpZip = ICSharpCode.SharpZipLib.Zip

Public Class ZipInfoTests

    <Fact>
    Public Sub ZipInfoShowsSizeCountAndRowPerEntry()
        Dim name As String = Browser.UniqueName() & ".zip"
        Dim b As Browser = Browser.LoggedIn()
        b.Open("ZipFile.aspx")
        b.Post("txtFile", "Login.aspx", "btnDodajDatoteku", "Dodaj datoteku")
        b.Post("txtFile", "Default.aspx", "btnDodajDatoteku", "Dodaj datoteku")
        b.Post("txtDestFile", name, "btnZip", "Zipaj")
        ' The expected size mirrors the page's summary: bytes over 1024 rounded to two places, so
        ' 1536 bytes gives 1.5.
        Dim size As Double = Math.Round(New FileInfo(Path.Combine(Browser.SiteRoot, "Zip", name)).Length / 1024, 2)

        b.Open("ZipInfo.aspx")
        ' The name already ends in .zip, so the archive sits at Zip/<name> with no extension
        ' added.
        b.Post("txtFile", "Zip/" & name, "btnInfo", "Informacije")
        ' The summary counts the two added files, and each entry's name appears in its own grid
        ' cell.
        Assert.Contains("Arhiva je velika " & size & " Kb, te sadrži 2 datoteka.", b.Html)
        Assert.Contains("<td>Login.aspx</td>", b.Html)
        Assert.Contains("<td>Default.aspx</td>", b.Html)
    End Sub

    <Fact>
    Public Sub ZipInfoShowsItsErrors()
        Dim b As Browser = Browser.LoggedIn()
        b.Open("ZipInfo.aspx")
        b.Post("txtFile", "", "btnInfo", "Informacije")
        Assert.Contains("Potrebno je upisati putanju do zip datoteke!", b.Html)
        b.Post("txtFile", "Zip/nema.zip", "btnInfo", "Informacije")
        Assert.Contains("Potrebno je odabrati valjanu putanju do datoteke!", b.Html)
        ' MapPath refuses an absolute drive path, which ends in the same message as a missing
        ' file.
        b.Post("txtFile", "C:\arhiva.zip", "btnInfo", "Informacije")
        Assert.Contains("Potrebno je odabrati valjanu putanju do datoteke!", b.Html)
        b.Post("txtFile", "Web.config", "btnInfo", "Informacije")
        Assert.Contains("Informacije je moguće dobiti samo za zip datoteke!", b.Html)
    End Sub

    <Fact>
    Public Sub SetInfoListsDirectoryButDoesNotCountIt()
        Dim zipPath As String = Path.GetTempFileName()
        Using s As New SharpZip.ZipOutputStream(File.Create(zipPath))
            ' A directory entry followed by one file lets the counted files and the table rows
            ' differ.
            s.PutNextEntry(New SharpZip.ZipEntry("mapa/"))
            s.PutNextEntry(New SharpZip.ZipEntry("mapa/a.txt"))
            s.Write(New Byte() {1, 2, 3}, 0, 3)
        End Using
        Dim dt As New DataTable
        For Each col As String In New String() {"Naziv", "Csize", "Usize", "Pcomp", "Komentar", "CRC", "Datum", "IsDir"}
            dt.Columns.Add(col)
        Next
        Dim gInfo As String = String.Empty
        ZipUtility.SetInfo(dt, gInfo, zipPath)
        ' The temporary archive is deleted before asserting, so a failed assert leaves no file
        ' behind.
        File.Delete(zipPath)
        ' The summary counts only the file, yet the table gets a row for each entry, with the
        ' directory first.
        Assert.EndsWith(", te sadrži 1 datoteka.", gInfo)
        Assert.Equal(2, dt.Rows.Count)
        ' Untyped DataTable columns hold strings, so the directory flag reads as "True".
        Assert.Equal("True", dt.Rows(0)("IsDir"))
    End Sub

End Class
