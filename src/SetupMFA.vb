' Enrols a user in multi-factor authentication by one of two methods chosen with radio buttons.
' The app method generates a secret and provisioning URI, then shows them as a QR code and a
' copyable key. The email method sends a six-digit code through a shared callback and keeps it in
' memory with a ten-minute expiry. Callers construct the form with the user's details and a
' success callback, then call GerarMfaSetup before the app path can validate. Successful
' validation persists the method, invokes the success callback and closes the form. The
' _codigoValidado flag tells FormClosing whether to invoke the optional cancel callback instead.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports GalmelioMais.Core.Web
Imports GalmelioServices
Imports GalmelioServices.GLOBAL_.MFA
Imports QRCoder
Imports System.Web.Security

Public Class SetupMFA
    Inherits FormBase

    ''' <summary>
    ''' Generates the secret, URI and email codes, and verifies app codes against the stored secret.
    ''' </summary>
    Private ReadOnly _mfaService As New MfaService()
    ''' <summary>
    ''' Receives the setup result on success; on the email path it gets a result with empty
    ''' SecretKey and ProvisioningUri.
    ''' </summary>
    Private ReadOnly _onCodigoValidado As Action(Of MfaSetupResult)
    ''' <summary>
    ''' Optional; invoked from FormClosing only when the form closes without a successful
    ''' validation.
    ''' </summary>
    Private ReadOnly _onCancelado As Action
    Private ReadOnly _userIdentifier As String
    Private ReadOnly _idUtilizador As Integer
    Private ReadOnly _userNameLog As String
    Private ReadOnly _userIp As String
    Private ReadOnly _issuer As String
    ''' <summary>
    ''' Falls back to userIdentifier when no email is given, so it may not be an address; the send
    ''' handler checks for "@" before using it.
    ''' </summary>
    Private ReadOnly _userEmail As String

    ''' <summary>
    ''' Stays Nothing until GerarMfaSetup succeeds; the public properties and the app validation
    ''' path read it.
    ''' </summary>
    Private _setupResult As MfaSetupResult
    ''' <summary>
    ''' Set just before Close on success so FormClosing does not treat the close as a cancellation.
    ''' </summary>
    Private _codigoValidado As Boolean = False
    Private _clipboardHelper As CopyToClipboardControl
    ''' <summary>
    ''' Nothing means no usable email code is pending; validation then asks the user to send one
    ''' first.
    ''' </summary>
    Private _emailCode As String = Nothing
    Private _emailCodeExpiry As DateTime = DateTime.MinValue

    Public ReadOnly Property SecretKey As String
        Get
            ' Returns an empty string rather than Nothing before setup has run.
            Return If(_setupResult?.SecretKey, String.Empty)
        End Get
    End Property

    Public ReadOnly Property ProvisioningUri As String
        Get
            Return If(_setupResult?.ProvisioningUri, String.Empty)
        End Get
    End Property

    Public Sub New(idUtilizador As Integer,
                   userIdentifier As String,
                   userNameLog As String,
                   userIp As String,
                   issuer As String,
                   onCodigoValidado As Action(Of MfaSetupResult),
                   Optional onCancelado As Action = Nothing,
                   Optional userEmail As String = Nothing)
        MyBase.New()

        ' Only the id, identifier and success callback are checked; issuer, log name and IP may be
        ' empty.
        If idUtilizador <= 0 Then Throw New ArgumentException("ID do utilizador inválido", NameOf(idUtilizador))
        If String.IsNullOrWhiteSpace(userIdentifier) Then Throw New ArgumentNullException(NameOf(userIdentifier), "UserIdentifier é obrigatório")
        If onCodigoValidado Is Nothing Then Throw New ArgumentNullException(NameOf(onCodigoValidado), "onCodigoValidado callback é obrigatório")

        InitializeComponent()

        _idUtilizador = idUtilizador
        _userIdentifier = userIdentifier
        _userNameLog = userNameLog
        _userIp = userIp
        _onCodigoValidado = onCodigoValidado
        _onCancelado = onCancelado
        _issuer = issuer
        ' Example: userEmail Nothing and userIdentifier "jsilva" gives "jsilva", which has no "@",
        ' so sending will try the membership lookup.
        _userEmail = If(Not String.IsNullOrWhiteSpace(userEmail), userEmail, userIdentifier)

        ' Added to Controls so it belongs to the form; CopyEnded reports each copy attempt.
        _clipboardHelper = New CopyToClipboardControl
        With _clipboardHelper
            .OnCopyEnded = AddressOf CopyEnded
            ' Disabled because CopyEnded already shows the key in a message when the copy fails.
            .ShowManualCopyOnFail = False
        End With
        Me.Controls.Add(_clipboardHelper)
    End Sub

    Private Sub CopyEnded(success As Boolean)
        If success Then
            MyMsg.W("✅ Secret Key copiada com sucesso!" & vbCrLf & vbCrLf &
                    "⚠️ IMPORTANTE: Guarde esta chave num local seguro!", "Copiado")
        Else
            MyMsg.W("❌ Não foi possível copiar automaticamente." & vbCrLf & vbCrLf &
                    "Secret Key: " & txtSecretKey.Text, "Copiar Manualmente")
        End If
    End Sub

    ''' <summary>
    ''' qrCodeSize is the pixels per QR module passed to GerarQRCode; each call replaces any
    ''' previous secret.
    ''' </summary>
    Public Sub GerarMfaSetup(Optional qrCodeSize As Integer = 8)
        Try
            If String.IsNullOrEmpty(_userIdentifier) Then
                MyMsg.W("Account identifier é obrigatório!", "Erro")
                Exit Sub
            End If

            _setupResult = _mfaService.GenerateMfaSetup(_userIdentifier, _issuer)

            ' A nested Try means a QR rendering failure still leaves the secret key shown, so the
            ' user can enter it by hand.
            Try
                Dim qrCodeBitmap As Bitmap = GerarQRCode(_setupResult.ProvisioningUri, qrCodeSize)
                Dim bitmapByteArray As Byte() = BitmapToByteArray(qrCodeBitmap)
                ' The PNG bytes are wrapped in a resource handle so the WebGUI picture box can
                ' serve them with the matching MIME type.
                pictureBoxQR.Image = New ImageResourceHandle(bitmapByteArray, "image/png")
                ' The bitmap can be disposed here because the byte array already holds the encoded
                ' image.
                qrCodeBitmap.Dispose()
            Catch ex As Exception
                MyMsg.W("Erro ao exibir QR Code. Use a Secret Key manualmente.", "Aviso")
            End Try

            txtSecretKey.Text = _setupResult.SecretKey
            btnCopiarSecretKey.Enabled = True

        Catch ex As Exception
            MyMsg.W("Erro ao gerar MFA: " & ex.Message, "Erro")
        End Try
    End Sub

    ''' <summary>
    ''' Clears both methods' state but leaves _codigoValidado and the selected radio button
    ''' unchanged.
    ''' </summary>
    Public Sub LimparSetup()
        _setupResult = Nothing
        pictureBoxQR.Image = Nothing
        txtSecretKey.Clear()
        txtCodigoValidacao.Clear()
        btnCopiarSecretKey.Enabled = False
        _emailCode = Nothing
        _emailCodeExpiry = DateTime.MinValue
        lblEmailStatus.Text = ""
    End Sub

    Private Sub SetupMFA_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AtualizarUI_PorMetodo()
    End Sub

    ''' <summary>
    ''' Fixed positions and sizes: the email layout shrinks the form to 471x260, while the app
    ''' layout grows it to 471x558 to fit the QR code and instructions.
    ''' </summary>
    Private Sub AtualizarUI_PorMetodo()
        Dim usarEmail As Boolean = rbEmail.Checked

        pictureBoxQR.Visible = Not usarEmail
        lblSecretKey.Visible = Not usarEmail
        txtSecretKey.Visible = Not usarEmail
        btnCopiarSecretKey.Visible = Not usarEmail
        lblInstrucaoValidacao.Visible = Not usarEmail
        panelInstrucoes.Visible = Not usarEmail
        btnEnviarCodigoEmail.Visible = usarEmail
        lblEmailStatus.Visible = usarEmail

        If usarEmail Then
            panelValidacao.Location = New Point(10, 95)
            btnEnviarCodigoEmail.Location = New Point(126, 6)
            lblEmailStatus.Location = New Point(10, 44)
            lblCodigoValidacao.Location = New Point(10, 74)
            txtCodigoValidacao.Location = New Point(167, 72)
            btnValidarCodigo.Location = New Point(145, 100)
            panelValidacao.Size = New System.Drawing.Size(452, 138)
            Me.Size = New System.Drawing.Size(471, 260)
        Else
            panelValidacao.Location = New Point(10, 343)
            panelValidacao.Size = New System.Drawing.Size(452, 125)
            btnEnviarCodigoEmail.Location = New Point(126, 6)
            lblEmailStatus.Location = New Point(10, 40)
            lblCodigoValidacao.Location = New Point(10, 45)
            txtCodigoValidacao.Location = New Point(167, 43)
            btnValidarCodigo.Location = New Point(145, 74)
            Me.Size = New System.Drawing.Size(471, 558)
        End If
    End Sub

    Private Sub rbApp_CheckedChanged(sender As Object, e As EventArgs) Handles rbApp.CheckedChanged
        ' Only the button that becomes checked relayouts; the one being unchecked also raises
        ' CheckedChanged and is ignored.
        If rbApp.Checked Then
            AtualizarUI_PorMetodo()
        End If
    End Sub

    Private Sub rbEmail_CheckedChanged(sender As Object, e As EventArgs) Handles rbEmail.CheckedChanged
        If rbEmail.Checked Then
            AtualizarUI_PorMetodo()
            ' Switching to email discards any earlier code, so the user must send a fresh one
            ' before validating.
            _emailCode = Nothing
            lblEmailStatus.Text = ""
        End If
    End Sub

    Private Sub btnEnviarCodigoEmail_Click(sender As Object, e As EventArgs) Handles btnEnviarCodigoEmail.Click
        Try
            ' OnSendEmail is a shared hook; Nothing means the host application has no mail sender.
            If MfaCallBacks.OnSendEmail Is Nothing Then
                MyMsg.W("O envio de e-mail não está configurado nesta aplicação.", "Não Disponível")
                Exit Sub
            End If

            Dim emailDestino As String = _userEmail
            ' Falls back to the membership record when the stored value is not an address; lookup
            ' exceptions are swallowed and handled by the next check.
            If String.IsNullOrWhiteSpace(emailDestino) OrElse Not emailDestino.Contains("@") Then
                Try
                    Dim membershipUser As System.Web.Security.MembershipUser = GalmelioMembership.GetUser(_userIdentifier)
                    If membershipUser IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(membershipUser.Email) Then
                        emailDestino = membershipUser.Email
                    End If
                Catch
                End Try
            End If

            If String.IsNullOrWhiteSpace(emailDestino) OrElse Not emailDestino.Contains("@") Then
                MyMsg.W("Não foi possível determinar o endereço de e-mail. Contacte o administrador.", "Aviso")
                Exit Sub
            End If

            ' Each send or resend replaces the pending code and restarts the ten-minute window, so
            ' older codes stop matching.
            _emailCode = _mfaService.GenerateEmailCode()
            _emailCodeExpiry = DateTime.Now.AddMinutes(10)

            Dim assunto As String = "Código de verificação MFA"
            Dim corpo As String = "<p>O seu código de verificação MFA é:</p>" &
                                  $"<h2 style='letter-spacing:6px;'>{_emailCode}</h2>" &
                                  "<p>Este código é válido por <strong>10 minutos</strong>.</p>" &
                                  "<p>Se não solicitou este código, ignore este e-mail.</p>"

            ' The callback returns an error text; Nothing or whitespace means the mail was sent.
            Dim erro As String = MfaCallBacks.OnSendEmail.Invoke(emailDestino, assunto, corpo)

            If String.IsNullOrWhiteSpace(erro) Then
                Dim emailMasked As String = MascararEmail(emailDestino)
                lblEmailStatus.Text = $"✉️ Código enviado para {emailMasked}. Válido por 10 min."
                lblEmailStatus.ForeColor = Color.FromArgb(40, 167, 69)
                btnEnviarCodigoEmail.Text = "🔄 Reenviar código"
                txtCodigoValidacao.Focus()
            Else
                lblEmailStatus.Text = "❌ Erro ao enviar e-mail. Tente novamente."
                lblEmailStatus.ForeColor = Color.Red
                ' Clearing the code on a failed send forces a new send before validation can
                ' succeed.
                _emailCode = Nothing
            End If

        Catch ex As Exception
            MyMsg.W($"Erro ao enviar código por e-mail: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Shared Function MascararEmail(email As String) As String
        If String.IsNullOrWhiteSpace(email) Then Return ""
        Dim partes = email.Split("@"c)
        If partes.Length <> 2 Then Return email
        Dim local = partes(0)
        Dim mascarado = If(local.Length > 2,
                           $"{local(0)}***{local(local.Length - 1)}",
                           New String("*"c, local.Length))
        Return $"{mascarado}@{partes(1)}"
    End Function

    Private Sub btnCopiarSecretKey_Click(sender As Object, e As EventArgs) Handles btnCopiarSecretKey.Click
        Try
            If Not String.IsNullOrEmpty(txtSecretKey.Text) Then
                If _clipboardHelper IsNot Nothing Then
                    ' Attaches a client-side copy of the key text to the button; the outcome comes
                    ' back through CopyEnded.
                    _clipboardHelper.SetMenuItemClientAction(btnCopiarSecretKey, txtSecretKey.Text)
                Else
                    MyMsg.W("Secret Key: " & txtSecretKey.Text & vbCrLf & vbCrLf &
                            "⚠️ IMPORTANTE: Copie e guarde esta chave num local seguro!",
                            "Secret Key")
                End If
            End If
        Catch ex As Exception
            MyMsg.W($"Erro ao copiar: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub btnValidarCodigo_Click(sender As Object, e As EventArgs) Handles btnValidarCodigo.Click
        Try
            Dim codigoDigitado As String = txtCodigoValidacao.Text.Trim()

            ' Compares the trimmed length with six; KeyPress filtering already limits typed
            ' characters to digits.
            If codigoDigitado.Length <> 6 Then
                MyMsg.W("O código deve ter 6 dígitos!", "Aviso")
                txtCodigoValidacao.Focus()
                Exit Sub
            End If

            If rbEmail.Checked Then
                If String.IsNullOrEmpty(_emailCode) Then
                    MyMsg.W("Envie primeiro o código para o seu e-mail.", "Aviso")
                    Exit Sub
                End If

                ' An expired code is cleared, so the next attempt asks for a new send instead of
                ' re-checking the old one.
                If DateTime.Now > _emailCodeExpiry Then
                    MyMsg.W("O código expirou. Por favor envie um novo código.", "Aviso")
                    _emailCode = Nothing
                    lblEmailStatus.Text = "⚠️ Código expirado. Envie um novo."
                    Exit Sub
                End If

                ' Plain string comparison against the code held in memory.
                If codigoDigitado = _emailCode Then
                    _codigoValidado = True
                    ' Persists email as the user's method before notifying the caller.
                    MfaDataService.SaveEmailMethod(_idUtilizador, _userNameLog, _userIp)
                    If _onCodigoValidado IsNot Nothing Then
                        _onCodigoValidado(New MfaSetupResult() With {.SecretKey = "", .ProvisioningUri = ""})
                    End If
                    ' _codigoValidado is already True, so FormClosing skips the cancel callback.
                    Me.Close()
                Else
                    MyMsg.W("❌ Código inválido! Verifique o código enviado para o seu e-mail.", "Erro")
                    txtCodigoValidacao.Clear()
                    txtCodigoValidacao.Focus()
                End If

            Else
                ' The app path needs a generated secret, so GerarMfaSetup must have run
                ' successfully first.
                If _setupResult Is Nothing OrElse String.IsNullOrEmpty(_setupResult.SecretKey) Then
                    MyMsg.W("Gere o MFA primeiro!", "Aviso")
                    Exit Sub
                End If

                Dim codigoValido As Boolean = _mfaService.VerifyMfaCode(_setupResult.SecretKey, codigoDigitado, 30)

                If codigoValido Then
                    _codigoValidado = True
                    ' Stores the generated secret with the method label "App" before notifying the
                    ' caller with the full setup result.
                    MfaDataService.SaveSecretKey(_idUtilizador, _setupResult.SecretKey, _userNameLog, _userIp, "App")
                    If _onCodigoValidado IsNot Nothing Then
                        _onCodigoValidado(_setupResult)
                    End If
                    Me.Close()
                Else
                    MyMsg.W("❌ Código MFA inválido!" & vbCrLf & vbCrLf &
                            "Verifique se:" & vbCrLf &
                            "• O código está correto" & vbCrLf &
                            "• A hora do dispositivo está sincronizada" & vbCrLf &
                            "• O código não expirou",
                            "Erro")
                    ' A wrong code clears the box but keeps the secret, so the user can retry with
                    ' the next code.
                    txtCodigoValidacao.Clear()
                    txtCodigoValidacao.Focus()
                End If
            End If

        Catch ex As Exception
            MyMsg.W($"Erro ao validar código: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub txtCodigoValidacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigoValidacao.KeyPress
        ' Backspace is let through so typed digits can still be deleted.
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub SetupMFA_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not _codigoValidado AndAlso _onCancelado IsNot Nothing Then
            _onCancelado()
        End If
    End Sub

    ''' <summary>
    ''' QRCoder encodes the URI with error-correction level M and neither forced UTF-8 nor a BOM.
    ''' GetGraphic returns a new bitmap that the caller must dispose.
    ''' </summary>
    Private Shared Function GerarQRCode(uri As String, pixelsPerModule As Integer) As Bitmap
        Using qrGenerator As New QRCodeGenerator(),
              qrCodeData As QRCodeData = qrGenerator.CreateQrCode(uri, QRCodeGenerator.ECCLevel.M, False, False),
              qrCode As New QRCode(qrCodeData)
            Return qrCode.GetGraphic(pixelsPerModule)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing bitmap; PNG encoding matches the "image/png" type used when
    ''' displaying it.
    ''' </summary>
    Private Shared Function BitmapToByteArray(bitmap As Bitmap) As Byte()
        If bitmap Is Nothing Then Return Nothing
        Using ms As New MemoryStream()
            bitmap.Save(ms, ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

End Class
