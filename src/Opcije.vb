Imports System.Configuration
Imports System.Web

''' <summary>
''' Reads four application settings from the configuration file and caches each one in the current
''' HTTP request's Items collection, so repeated reads within one request skip the configuration
''' lookup. Every property follows the same steps: check Items under its own key, otherwise read
''' AppSettings, store the value under that key, and return it. The cache lives only as long as the
''' request, so each new request reads the configuration again, and the properties can only be used
''' while HttpContext.Current refers to a request.
''' </summary>
Public Class Opcije

    ''' <summary>
    ''' The private constructor keeps callers to the shared properties; no instance is ever created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Direktorij gdje se nalaze komprimirane datoteke
    ''' </summary>
    ''' <value>String</value>
    Public Shared ReadOnly Property ZipedFilesDirectory() As String
        Get
            ' The Items key matches the AppSettings key, so the cached value and its source share
            ' one name.
            If Not HttpContext.Current.Items("ZipedFilesDirectory") Is Nothing Then
                Return CType(HttpContext.Current.Items("ZipedFilesDirectory"), String)
            End If
            Dim result As String
            ' Returns Nothing when the setting is absent from the configuration file.
            result = ConfigurationSettings.AppSettings("ZipedFilesDirectory")
            ' Storing the value here makes later reads in the same request take the early return
            ' above.
            HttpContext.Current.Items.Add("ZipedFilesDirectory", result)
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Direktorij gdje se nalaze dekomprimirane datoteke
    ''' </summary>
    ''' <value>String</value>
    Public Shared ReadOnly Property UnZipedFilesDirectory() As String
        Get
            ' Same per-request caching as ZipedFilesDirectory, under its own key.
            If Not HttpContext.Current.Items("UnZipedFilesDirectory") Is Nothing Then
                Return CType(HttpContext.Current.Items("UnZipedFilesDirectory"), String)
            End If
            Dim result As String
            result = ConfigurationSettings.AppSettings("UnZipedFilesDirectory")
            HttpContext.Current.Items.Add("UnZipedFilesDirectory", result)
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Ime korisnika
    ''' </summary>
    ''' <value>String</value>
    Public Shared ReadOnly Property Username() As String
        Get
            ' Same per-request caching, keyed "Username".
            If Not HttpContext.Current.Items("Username") Is Nothing Then
                Return CType(HttpContext.Current.Items("Username"), String)
            End If
            Dim result As String
            result = ConfigurationSettings.AppSettings("Username")
            HttpContext.Current.Items.Add("Username", result)
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Lozinka korisnika
    ''' </summary>
    ''' <value>String</value>
    Public Shared ReadOnly Property Lozinka() As String
        Get
            ' Same per-request caching, keyed "Lozinka".
            If Not HttpContext.Current.Items("Lozinka") Is Nothing Then
                Return CType(HttpContext.Current.Items("Lozinka"), String)
            End If
            Dim result As String
            result = ConfigurationSettings.AppSettings("Lozinka")
            HttpContext.Current.Items.Add("Lozinka", result)
            Return result
        End Get
    End Property

End Class
