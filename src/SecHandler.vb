''' <summary>
''' Osnovna stranica koja propušta samo prijavljenog korisnika
''' </summary>
Public Class SecHandler
    Inherits System.Web.UI.Page

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        Dim cookie As HttpCookie = Request.Cookies("ZipLab")
        ' A missing cookie, or either value differing from the configured one, redirects to login
        ' before the page initialises.
        If cookie Is Nothing OrElse cookie("Ime") <> SecurityUtility.HashText(Opcije.Username) OrElse cookie("Lozinka") <> Opcije.Lozinka Then
            Response.Redirect("Login.aspx")
        End If
        MyBase.OnInit(e)
    End Sub

End Class
