Imports System.Security.Cryptography
Imports OtpNet

Namespace GalmelioServices.GLOBAL_.MFA

    Public Class MfaSetupResult
        Public Property SecretKey As String
        Public Property ProvisioningUri As String
    End Class

    Public Class PerfilInfo
        Public Property Id As Integer
        Public Property Nome As String
    End Class

    ''' <summary>
    ''' Authenticator-app keys and codes (TOTP), and the codes sent by e-mail.
    ''' </summary>
    Public Class MfaService

        ''' <summary>
        ''' A new random Base32 key and the otpauth://totp/ URI that an authenticator app scans.
        ''' </summary>
        Public Function GenerateMfaSetup(userIdentifier As String, issuer As String) As MfaSetupResult
            Dim key = Base32Encoding.ToString(KeyGeneration.GenerateRandomKey(20))
            Return New MfaSetupResult With {
                .SecretKey = key,
                .ProvisioningUri = New OtpUri(OtpType.Totp, key, userIdentifier, issuer).ToString()
            }
        End Function

        ''' <summary>
        ''' True when the code is the key's TOTP code of now, or one step before or after it.
        ''' </summary>
        Public Function VerifyMfaCode(secretKey As String, code As String, stepSeconds As Integer) As Boolean
            Dim totp As New Totp(Base32Encoding.ToBytes(secretKey), stepSeconds)
            Return totp.VerifyTotp(code, Nothing, VerificationWindow.RfcSpecifiedNetworkDelay)
        End Function

        Public Function GenerateEmailCode() As String
            Dim bytes(3) As Byte
            Using rng = RandomNumberGenerator.Create()
                rng.GetBytes(bytes)
            End Using
            Return (BitConverter.ToUInt32(bytes, 0) Mod 1000000UI).ToString("D6")
        End Function

    End Class

End Namespace
