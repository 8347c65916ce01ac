Namespace Kontrole

    ''' <summary>
    ''' Zaglavlje HTML dokumenta s naslovom stranice
    ''' </summary>
    Public Class Head
        Inherits Control

        ''' <summary>
        ''' Page-specific text that follows the fixed "ZipLab - " prefix in the browser title bar.
        ''' </summary>
        Public Property Title() As String

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            ' The title is HTML-encoded, so characters such as < or & show as text instead of
            ' breaking the head markup written around it.
            writer.Write("<head><meta charset=""utf-8""><title>ZipLab - " & HttpUtility.HtmlEncode(Title) & "</title></head>")
        End Sub
    End Class

    ''' <summary>
    ''' Naziv stranice
    ''' </summary>
    Public Class Header
        Inherits Control

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<h1>ZipLab</h1>")
        End Sub
    End Class

    ''' <summary>
    ''' Podnožje stranice
    ''' </summary>
    Public Class Footer
        Inherits Control

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            ' The year is read on every render, so the notice follows the server clock without any
            ' setting.
            writer.Write("<hr><p>ZipLab &copy; " & DateTime.Now.Year & "</p>")
        End Sub
    End Class

    ''' <summary>
    ''' Izbornik s poveznicama na stranice
    ''' </summary>
    Public Class Menu
        Inherits Control

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            ' Each link is relative, so it resolves against the folder of whichever page shows the
            ' menu.
            writer.Write("<p><a href=""Default.aspx"">Početna</a> | <a href=""ZipFile.aspx"">Zipanje</a> | " & _
                "<a href=""Unzip.aspx"">Dekompresija</a> | <a href=""ZipInfo.aspx"">Informacije</a> | " & _
                "<a href=""PassMaker.aspx"">Lozinka</a></p>")
        End Sub
    End Class

End Namespace
