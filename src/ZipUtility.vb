Imports System.IO
Imports System.Collections.Specialized

Imports ICSharpCode.SharpZipLib.Zip
Imports System.Data

''' <summary>
''' Shared routines for writing, extracting and listing zip archives with SharpZipLib; Unzip and
''' CreateDirectory map virtual paths through the current HttpContext, so they only work inside a
''' web request.
''' </summary>
Public Module ZipUtility

    '===========================================================================
    ' Metoda za arhiviranje datoteka
    Public Function Zip(ByVal destFile As String, ByVal srcFiles As StringCollection, ByVal cl As Integer, ByVal com As String) As Boolean
        ' Becomes True only after every source file has been written; when it stays False the
        ' archive is deleted below.
        Dim success As Boolean = False

        ' File.Create overwrites an existing file of the same name; the page checks for that
        ' before calling.
        Dim s As New ZipOutputStream(File.Create(destFile))
        s.SetComment(com)
        ' Only whole levels 0 to 9 are used; any other value, e.g. 12 or -1, gives level 9.
        If CheckIsValidLevel(cl) Then
            s.SetLevel(cl)
        Else
            s.SetLevel(9)
        End If

        Try
            ' Naredba za dodavanje datoteka u arhivu
            For Each src As String In srcFiles
                Dim fs As FileStream = File.OpenRead(src)

                ' Each file is read whole into memory; an empty file gives a zero-length buffer
                ' and an empty entry, and a length beyond the Integer range makes CInt throw,
                ' which fails the whole archive.
                Dim buffer(CInt(fs.Length) - 1) As Byte
                fs.Read(buffer, 0, buffer.Length)
                fs.Close()
                ' Entries carry only the file name with no folder, so files from different folders
                ' land side by side at the archive root.
                Dim entry As New ZipEntry(Path.GetFileName(src))

                s.PutNextEntry(entry)
                s.Write(buffer, 0, buffer.Length)
            Next
            success = True
        Catch
        Finally
            ' Runs on success and failure alike, so the stream and file handle are released before
            ' a failed archive is deleted below.
            s.Finish()
            s.Close()
        End Try
        If Not success Then File.Delete(destFile)
        Return success
    End Function


    ''' <summary>
    ''' Extracts an archive into a new folder under Opcije.UnZipedFilesDirectory named after the
    ''' archive, and returns that folder's virtual path, or an empty string if anything throws.
    ''' </summary>
    Public Function Unzip(ByVal filePath As String) As String
        Dim s As ZipInputStream
        Dim unzippedPath As String = String.Empty
        Try

            Dim dirPath As String = Opcije.UnZipedFilesDirectory & "/" & Path.GetFileNameWithoutExtension(filePath)

            If Directory.Exists(System.Web.HttpContext.Current.Server.MapPath(dirPath)) Then
                ' If the folder already exists, CreateDirectory makes a numbered sibling instead,
                ' e.g. "arhiva1", so earlier extractions are not written over.
                dirPath = CreateDirectory(dirPath)
            Else
                Directory.CreateDirectory(System.Web.HttpContext.Current.Server.MapPath(dirPath))
            End If

            s = New ZipInputStream(File.OpenRead(filePath))

            Dim entry As ZipEntry
            Do
                entry = s.GetNextEntry

                If entry Is Nothing Then Exit Do

                If entry.IsDirectory Then
                    Dim newDir As String = System.Web.HttpContext.Current.Server.MapPath(dirPath & "/" & entry.Name)
                    ' Entries whose name resolves outside the target folder, such as names
                    ' containing "..", are skipped rather than created.
                    If Not IsInsideDirectory(System.Web.HttpContext.Current.Server.MapPath(dirPath), newDir) Then Continue Do
                    If Not Directory.Exists(newDir) Then
                        Directory.CreateDirectory(newDir)
                    End If
                Else
                    Dim newFile As String = System.Web.HttpContext.Current.Server.MapPath(dirPath & "/" & entry.Name)

                    ' Sljedeći IF je ugrađen radi Winrar-a
                    If newFile = String.Empty Then Continue Do

                    If Not IsInsideDirectory(System.Web.HttpContext.Current.Server.MapPath(dirPath), newFile) Then Continue Do

                    ' Parent folders are created here as well, since a file entry can arrive
                    ' without a preceding directory entry.
                    Directory.CreateDirectory(Path.GetDirectoryName(newFile))
                    Using writer As FileStream = File.Create(newFile)

                        Dim size As Integer = 2048
                        ' The array holds 2049 bytes; Read returns 0 at the end of the current
                        ' entry, which ends the copy loop.
                        Dim data(2048) As Byte

                        Do
                            size = s.Read(data, 0, data.Length)
                            If size > 0 Then
                                writer.Write(data, 0, size)
                            Else
                                Exit Do
                            End If
                        Loop

                    End Using
                End If
            Loop
            ' Set only after the last entry, so an exception part way returns an empty string even
            ' though some files may already be on disk.
            unzippedPath = dirPath
        Catch
        Finally
            If Not s Is Nothing Then s.Close()
        End Try
        Return unzippedPath
    End Function

    ''' <summary>
    ''' Appends one row per entry to dt, which must already have the columns Naziv, Csize, Usize,
    ''' Pcomp, Komentar, CRC, Datum and IsDir, and writes a summary sentence into gInfo.
    ''' </summary>
    Public Sub SetInfo(ByRef dt As DataTable, ByRef gInfo As String, ByVal path As String)
        Dim s As ZipInputStream
        Try
            s = New ZipInputStream(File.OpenRead(path))

            gInfo = "Arhiva je velika " & Math.Round(New FileInfo(path).Length / 1024, 2) & " Kb"

            Dim fileCount As Integer
            Dim entry As ZipEntry

            Do
                entry = s.GetNextEntry

                If entry Is Nothing Then Exit Do

                ' Directory entries still get a row but are not counted as files.
                If Not entry.IsDirectory Then fileCount += 1

                Dim CompSize As Double = Math.Round(entry.CompressedSize / 1024, 3)
                Dim FileSize As Double = Math.Round(entry.Size / 1024, 3)
                ' The ratio uses the rounded KB values, e.g. 0.5 of 2 gives 25 and "25%"; for an
                ' empty entry 0/0 gives NaN, so Pcomp stays unset.
                Dim compression As Double = Math.Round((CompSize / FileSize) * 100, 2)

                Dim dr As DataRow = dt.NewRow
                dr("Naziv") = entry.Name
                ' Zero sizes and a zero CRC are left as DBNull instead of being written as 0.
                If CompSize <> 0 Then dr("Csize") = CompSize
                If FileSize <> 0 Then dr("Usize") = FileSize
                If Not Double.IsNaN(compression) Then dr("Pcomp") = compression.ToString & "%"
                dr("Komentar") = entry.Comment
                If entry.Crc <> 0 Then dr("CRC") = entry.Crc
                dr("Datum") = entry.DateTime.ToShortDateString
                dr("IsDir") = entry.IsDirectory
                dt.Rows.Add(dr)
            Loop
            ' Appended only when the loop finishes; after an exception gInfo keeps just the size
            ' sentence, and rows already added stay in dt.
            gInfo = gInfo & ", te sadrži " & fileCount.ToString & " datoteka."
        Catch
        Finally
            If Not s Is Nothing Then s.Close()
        End Try
    End Sub
#Region "Private members"
    ''' <summary>
    ''' The root gets exactly one trailing separator so a sibling such as "dir2" does not match
    ''' "dir"; the comparison ignores case, and the root folder itself counts as outside.
    ''' </summary>
    Private Function IsInsideDirectory(ByVal baseDir As String, ByVal target As String) As Boolean
        Dim root As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim full As String = Path.GetFullPath(target)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function CheckIsValidLevel(ByVal i As Integer) As Boolean
        Dim Values() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}
        If Array.IndexOf(Values, i) = -1 Then Return False Else Return True
    End Function

    ''' <summary>
    ''' Returns the path unchanged, creating nothing, when it does not exist yet; otherwise tries
    ''' "name1", "name2" and so on and creates the first free one, e.g. with "a" and "a1" taken it
    ''' creates and returns "a2".
    ''' </summary>
    Private Function CreateDirectory(ByVal dirPath As String) As String
        If Not Directory.Exists(System.Web.HttpContext.Current.Server.MapPath(dirPath)) Then Return dirPath

        Dim indx As Integer = 1
        Do
            Dim namePath As String = dirPath & indx
            If Directory.Exists(System.Web.HttpContext.Current.Server.MapPath(namePath)) Then
                indx += 1
            Else
                Directory.CreateDirectory(System.Web.HttpContext.Current.Server.MapPath(namePath))
                dirPath = namePath
                Exit Do
            End If
        Loop
        Return dirPath
    End Function
#End Region
End Module
