' Stand-in for the portal host's configuration libraries (FENDADEX.EV.Config, FENDADEX.EV.Config.Preferences,
' FENDADEX.EV.Portal.Config): AES with a random salt, and preferences and theme read from the host
' program's appSettings.
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Text

Namespace FENDADEX.EV.Config
    Public Class AesCrypt
        Private Const PASS_PHRASE As String = "FENDADEX.EV.Config.AesCrypt"

        Private Shared Function mCreateAes(ByVal vabytSalt As Byte()) As Aes
            Dim objKey As New Rfc2898DeriveBytes(PASS_PHRASE, vabytSalt, 1000)
            Dim objAes As Aes = Aes.Create()
            objAes.Key = objKey.GetBytes(32)
            objAes.IV = objKey.GetBytes(16)
            Return objAes
        End Function

        ''' <returns>0: cipher text, 1: salt (both Base64)</returns>
        Public Shared Function Encrypt(ByVal vstrPlain As String) As String()
            Dim abytSalt(15) As Byte
            Using objRng As RandomNumberGenerator = RandomNumberGenerator.Create()
                objRng.GetBytes(abytSalt)
            End Using
            Dim abytPlain As Byte() = Encoding.UTF8.GetBytes(If(vstrPlain, ""))
            Using objAes As Aes = mCreateAes(abytSalt), objEnc As ICryptoTransform = objAes.CreateEncryptor()
                Return New String() {Convert.ToBase64String(objEnc.TransformFinalBlock(abytPlain, 0, abytPlain.Length)), Convert.ToBase64String(abytSalt)}
            End Using
        End Function

        Public Shared Function Decrypt(ByVal vstrCipher As String, ByVal vstrSalt As String) As String
            Dim abytCipher As Byte() = Convert.FromBase64String(vstrCipher)
            Using objAes As Aes = mCreateAes(Convert.FromBase64String(vstrSalt)), objDec As ICryptoTransform = objAes.CreateDecryptor()
                Return Encoding.UTF8.GetString(objDec.TransformFinalBlock(abytCipher, 0, abytCipher.Length))
            End Using
        End Function
    End Class
End Namespace

Namespace FENDADEX.EV.Config.Preferences
    Public Class EVPreference
        Public Shared ReadOnly Property Current As New EVPreference

        Public Function GetPreference(ByVal vstrName As String) As String
            Return If(ConfigurationManager.AppSettings(vstrName), "")
        End Function
    End Class
End Namespace

Namespace FENDADEX.EV.Portal.Config
    Public Class Theme
        Public ReadOnly Property MyLanguageCode As String = If(ConfigurationManager.AppSettings("language_code"), "")
        Public ReadOnly Property MyColorName As String = If(ConfigurationManager.AppSettings("color_name"), "")
    End Class
End Namespace
