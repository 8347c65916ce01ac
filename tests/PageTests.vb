Imports SharpZip = ICSharpCode.SharpZipLib.Zip

Public Class PageTests

    <Fact>
    Public Sub LoginWithRightPairSetsCookieAndLandsOnDefault()
        Dim b As Browser = Browser.LoggedIn()
        Assert.EndsWith("/Default.aspx", b.Url.AbsolutePath)
        Assert.Contains("ZipFile.aspx", b.Html)
        ' A MinValue expiry means the cookie carries no expiry date and lasts only for the browser
        ' session.
        Assert.Equal(DateTime.MinValue, b.Cookies.GetCookies(b.Url)("ZipLab").Expires)
    End Sub

    <Fact>
    Public Sub LoginRefusesEmptyFieldsAndWrongPassword()
        Dim b As New Browser
        b.Open("Login.aspx")
        b.Post("txtUsername", "", "txtLozinka", "", "btnPrijava", "Prijava")
        Assert.EndsWith("/Login.aspx", b.Url.AbsolutePath)
        Assert.Contains("Upišite korisničko ime!", b.Html)
        ' A known name with a wrong value gets one combined message that does not say which field
        ' was wrong.
        b.Post("txtUsername", "admin", "txtLozinka", "kriva", "btnPrijava", "Prijava")
        Assert.EndsWith("/Login.aspx", b.Url.AbsolutePath)
        Assert.Contains("Pogrešno korisničko ime ili lozinka!", b.Html)
    End Sub

    <Fact>
    Public Sub PagesSendVisitorWithoutCookieToLogin()
        For Each page As String In New String() {"Default.aspx", "PassMaker.aspx", "ZipFile.aspx", "Unzip.aspx", "ZipInfo.aspx"}
            ' A fresh Browser per page carries no cookie, so every visit must end redirected to
            ' Login.aspx.
            Dim b As New Browser
            b.Open(page)
            Assert.EndsWith("/Login.aspx", b.Url.AbsolutePath)
        Next
    End Sub

    <Fact>
    Public Sub PassMakerGivesHashThatWebConfigKeeps()
        Dim b As Browser = Browser.LoggedIn()
        b.Open("PassMaker.aspx")
        b.Post("txtLozinka", "lozinka", "btnHash", "Izračunaj")
        Assert.Contains("value=""iqhwUAUe/iYJGhPb/fkBxg==""", b.Html)
        ' The hash the page shows must appear quoted in Web.config, tying the tool's output to the
        ' configured value.
        Assert.Contains("""iqhwUAUe/iYJGhPb/fkBxg==""", File.ReadAllText(Path.Combine(Browser.SiteRoot, "Web.config")))
    End Sub

    <Fact>
    Public Sub ZipFileWritesArchiveOfListedFiles()
        Dim name As String = Browser.UniqueName() & ".aspx"
        Dim b As Browser = Browser.LoggedIn()
        b.Open("ZipFile.aspx")
        b.Post("txtFile", "Login.aspx", "btnDodajDatoteku", "Dodaj datoteku")
        b.Post("txtFile", "Default.aspx", "btnDodajDatoteku", "Dodaj datoteku")
        ' A second logged-in browser adds its own file; b's archive later holds one entry, showing
        ' the file list is kept per visitor.
        Dim other As Browser = Browser.LoggedIn()
        other.Open("ZipFile.aspx")
        other.Post("txtFile", "Web.config", "btnDodajDatoteku", "Dodaj datoteku")
        ' Finds the first row's delete button, which belongs to Login.aspx; it is an image button,
        ' so a click is posted as its .x and .y coordinates.
        Dim delButton As String = Text.RegularExpressions.Regex.Match(b.Html, "name=""([^""]*btnDel)""").Groups(1).Value
        b.Post(delButton & ".x", "1", delButton & ".y", "1")
        Assert.DoesNotContain(">Login.aspx<", b.Html)
        Assert.Contains(">Default.aspx<", b.Html)
        ' The destination lacks .zip, so the page appends it: "tabc.aspx" becomes
        ' "Zip/tabc.aspx.zip", and no file under the bare name is written.
        b.Post("lstLevel", "5", "txtComment", "Komentar", "txtDestFile", name, "btnZip", "Zipaj")
        Assert.Contains("~/Zip/" & name & ".zip", b.Html)
        Assert.False(File.Exists(Path.Combine(Browser.SiteRoot, "Zip", name)))
        Using zip As New SharpZip.ZipFile(Path.Combine(Browser.SiteRoot, "Zip", name & ".zip"))
            Assert.Equal("Komentar", zip.ZipFileComment)
            ' Only Default.aspx is left: Login.aspx was deleted and Web.config belongs to the
            ' other browser's list.
            Assert.Equal(1, CInt(zip.Count))
            Assert.Equal("Default.aspx", zip(0).Name)
        End Using
    End Sub

    <Fact>
    Public Sub ZipFileShowsItsErrors()
        Dim b As Browser = Browser.LoggedIn()
        b.Open("ZipFile.aspx")
        b.Post("txtFile", "nema.txt", "btnDodajDatoteku", "Dodaj datoteku")
        Assert.Contains("nema.txt</b> ne postoji!", b.Html)
        ' An absolute drive path is refused; only the presence of the error label is checked.
        b.Post("txtFile", "C:\nema.txt", "btnDodajDatoteku", "Dodaj datoteku")
        Assert.Contains("<span id=""lblError""", b.Html)
        ' Both adds failed, so the list is still empty when zipping is tried.
        b.Post("txtDestFile", "a.zip", "btnZip", "Zipaj")
        Assert.Contains("Morate specificirati minimalno jednu datoteku za zipanje!", b.Html)
        b.Post("txtFile", "Login.aspx", "btnDodajDatoteku", "Dodaj datoteku")
        b.Post("txtDestFile", "", "btnZip", "Zipaj")
        Assert.Contains("Potrebno je upisati naziv odredišne datoteke!", b.Html)
        Dim name As String = Browser.UniqueName() & ".zip"
        ' A pre-created empty file under the chosen name must make the page refuse that
        ' destination.
        Directory.CreateDirectory(Path.Combine(Browser.SiteRoot, "Zip"))
        File.WriteAllText(Path.Combine(Browser.SiteRoot, "Zip", name), "")
        b.Post("txtDestFile", name, "btnZip", "Zipaj")
        Assert.Contains("već postoji! Odaberite drugi naziv!", b.Html)
    End Sub

    <Fact>
    Public Sub UnzipExtractsIntoNewFolderEachTime()
        Dim name As String = Browser.UniqueName()
        ' The entry mapa/a.txt checks that folders inside the archive are recreated under the
        ' extraction folder.
        MakeArchive(name, "mapa/a.txt")
        Dim b As Browser = Browser.LoggedIn()
        b.Open("Unzip.aspx")
        b.Post("txtFile", "Zip/" & name & ".zip", "btnUnzip", "Dekomprimiraj")
        Assert.Contains("~/UnZip/" & name & "<", b.Html)
        Assert.Equal("sadržaj", File.ReadAllText(Path.Combine(Browser.SiteRoot, "UnZip", name, "mapa", "a.txt")))
        b.Open("Unzip.aspx")
        ' The first folder already exists, so the second extraction goes to the name with 1
        ' appended.
        b.Post("txtFile", "Zip/" & name & ".zip", "btnUnzip", "Dekomprimiraj")
        Assert.True(File.Exists(Path.Combine(Browser.SiteRoot, "UnZip", name & "1", "mapa", "a.txt")))
    End Sub

    <Fact>
    Public Sub UnzipShowsItsErrorsAndKeepsEntriesInsideFolder()
        Dim b As Browser = Browser.LoggedIn()
        b.Open("Unzip.aspx")
        b.Post("txtFile", "", "btnUnzip", "Dekomprimiraj")
        Assert.Contains("Potrebno je upisati putanju do zip datoteke!", b.Html)
        b.Post("txtFile", "Zip/nema.zip", "btnUnzip", "Dekomprimiraj")
        Assert.Contains("Potrebno je odabrati valjanu putanju do datoteke!", b.Html)
        ' An absolute drive path fails with the same message as a missing file.
        b.Post("txtFile", "C:\arhiva.zip", "btnUnzip", "Dekomprimiraj")
        Assert.Contains("Potrebno je odabrati valjanu putanju do datoteke!", b.Html)
        b.Post("txtFile", "Web.config", "btnUnzip", "Dekomprimiraj")
        Assert.Contains("Informacije je moguće dobiti samo za zip datoteke!", b.Html)

        Dim name As String = Browser.UniqueName()
        ' An entry named "../tabc.txt" would land beside the extraction folder if joined
        ' unchecked; extraction still reports success, but that file must not appear in UnZip.
        MakeArchive(name, "../" & name & ".txt")
        b.Post("txtFile", "Zip/" & name & ".zip", "btnUnzip", "Dekomprimiraj")
        Assert.Contains("Dekompresija datoteke je uspjela!", b.Html)
        Assert.False(File.Exists(Path.Combine(Browser.SiteRoot, "UnZip", name & ".txt")))
    End Sub

    ''' <summary>
    ''' Writes Zip/&lt;name&gt;.zip holding one entry with a short UTF-8 text; the Using block
    ''' finishes the archive before the page reads it.
    ''' </summary>
    Private Shared Sub MakeArchive(ByVal name As String, ByVal entryName As String)
        Directory.CreateDirectory(Path.Combine(Browser.SiteRoot, "Zip"))
        Using s As New SharpZip.ZipOutputStream(File.Create(Path.Combine(Browser.SiteRoot, "Zip", name & ".zip")))
            s.PutNextEntry(New SharpZip.ZipEntry(entryName))
            Dim data() As Byte = Text.Encoding.UTF8.GetBytes("sadržaj")
            s.Write(data, 0, data.Length)
        End Using
    End Sub

End Class
