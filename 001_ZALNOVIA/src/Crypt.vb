' Encrypts and decrypts UTF-8 strings with an RSA key held in a named CSP key container. The
' container is named by the program argument followed by "container", and it is opened or created
' with a new persisted key pair, so decryption needs the same name and key store.
Imports System.Security.Cryptography
Imports System.Text

Public Class Crypt
    Sub New()

    End Sub

    Public Function InCrypt(ByVal text As String, ByVal program As String) As String
        Return GenKey_SaveInContainer(program & "container", text)
    End Function
    Public Function DeCrypt(ByVal text As String, ByVal program As String) As String
        Return GetKeyFromContainer(program & "container", text)
    End Function

    Public Shared Function GenKey_SaveInContainer(ByVal ContainerName As String, ByVal text As String) As String
        Try
            Dim cspParams = New CspParameters()
            cspParams.KeyContainerName = ContainerName
            Dim rsaKey = New RSACryptoServiceProvider(cspParams)
            Dim textConverter = New UTF8Encoding()
            Dim dataToEncrypt = textConverter.GetBytes(text)
            ' False selects PKCS#1 v1.5 padding rather than OAEP, and the Decrypt call must use
            ' the same choice.
            Dim encryptedData = rsaKey.Encrypt(dataToEncrypt, False)
            Return System.Convert.ToBase64String(encryptedData)
        Catch ex As Exception
            ' Any failure, such as text too long for the key size or invalid Base64 on decryption,
            ' gives an empty string instead of an exception.
            Return ""
        End Try
    End Function

    Public Shared Function GetKeyFromContainer(ByVal ContainerName As String, ByVal text As String) As String
        Try
            Dim cspParams = New CspParameters()
            cspParams.KeyContainerName = ContainerName
            Dim rsaKey = New RSACryptoServiceProvider(cspParams)
            Dim textConverter = New UTF8Encoding()
            Dim dataToDecrypt = Convert.FromBase64String(text)
            Dim decryptedData = rsaKey.Decrypt(dataToDecrypt, False)
            Return textConverter.GetString(decryptedData)
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
