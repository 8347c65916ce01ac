Imports System.Web.Security
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

''' <summary>
''' Klasa za kriptografske operacije nad stringovima
''' </summary>
Public NotInheritable Class SecurityUtility

    Private Sub New()
    End Sub

    ' Ključ i IV su slučajni i stvaraju se pri pokretanju aplikacije, pa šifrirani tekst vrijedi dok ona radi
    Protected Shared Key() As Byte = New TripleDESCryptoServiceProvider().Key
    Protected Shared IV() As Byte = New TripleDESCryptoServiceProvider().IV
    Protected Shared mCSP As SymmetricAlgorithm = New TripleDESCryptoServiceProvider()

    ''' <summary>
    ''' Enkripcija stringa
    ''' </summary>
    ''' <param name="TextToEncrypt">Tekst za enkripciju</param>
    ''' <returns>Stiring B64 zapisan</returns>
    Public Shared Function Encrypt(ByVal TextToEncrypt As String) As String
        ' Kreiraj key i IV pakete koristeći iste ključeve kao što ih koristi i CSP
        mCSP.Key = Key
        mCSP.IV = IV

        Try

            ' Enkripcija texta
            Using ict As ICryptoTransform = mCSP.CreateEncryptor(mCSP.Key, mCSP.IV)
                Dim byt() As Byte
                Dim cst As CryptoStream
                byt = Encoding.UTF8.GetBytes(TextToEncrypt)
                Using ms As New MemoryStream()
                    cst = New CryptoStream(ms, ict, CryptoStreamMode.Write)
                    cst.Write(byt, 0, byt.Length)
                    cst.FlushFinalBlock()
                    cst.Close()
                    Dim s As String
                    s = Convert.ToBase64String(ms.ToArray())
                    ms.Close()
                    Return s
                End Using
            End Using
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Dekripcija stringa
    ''' </summary>
    ''' <param name="TextToDecrypt">Tekst koji se dekriptira. Mora biti u base64 formatu</param>
    ''' <returns>String</returns>
    Public Shared Function Decrypt(ByVal TextToDecrypt As String) As String
        ' Kreiraj IV i key pakete koristeći iste ključeve kao i CSP
        mCSP.Key = Key
        mCSP.IV = IV

        Try

            ' Dekripcija texta
            Using ict As ICryptoTransform = mCSP.CreateDecryptor(mCSP.Key, mCSP.IV)
                Dim byt() As Byte
                Dim cst As CryptoStream
                byt = Convert.FromBase64String(TextToDecrypt)
                Using ms As New MemoryStream()
                    cst = New CryptoStream(ms, ict, CryptoStreamMode.Write)
                    cst.Write(byt, 0, byt.Length)
                    cst.FlushFinalBlock()
                    cst.Close()
                    Dim s As String
                    s = Encoding.UTF8.GetString(ms.ToArray())
                    ms.Close()
                    Return s
                End Using
            End Using
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Prevredba stringa u hash
    ''' </summary>
    ''' <param name="TextToHash">Tekst koji se hasira</param>
    ''' <returns>String</returns>
    Public Shared Function HashText(ByVal TextToHash As String) As String
        Dim md5Csp As New MD5CryptoServiceProvider()
        Dim buff() As Byte = Encoding.UTF8.GetBytes(TextToHash)
        Dim result() As Byte = md5Csp.ComputeHash(buff)
        md5Csp.Clear()
        Return Convert.ToBase64String(result)
    End Function

    <Obsolete("Not used. Use HashText instead.")> _
    Private Function HashPasswordForStoringInConfigFile(ByVal TextToHash As String) As String
        Return FormsAuthentication.HashPasswordForStoringInConfigFile(TextToHash, "MD5")
    End Function

End Class
