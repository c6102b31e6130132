Imports System.Reflection
Imports System.Windows.Forms
Imports GalmelioServices.GLOBAL_.MFA
Imports Gizmox.WebGUI.Common.Interfaces
Imports Xunit

Public Class SetupMfaTests
    Inherits DialogTest

    ''' <summary>
    ''' Set by the callbacks passed in NewSetup. xUnit makes a new instance for each test, so each
    ''' test starts with Nothing and False.
    ''' </summary>
    Private _validado As MfaSetupResult
    Private _cancelado As Boolean

    ''' <summary>
    ''' gerar False skips GerarMfaSetup, leaving the form with no key to validate against.
    ''' </summary>
    Private Function NewSetup(user As (Id As Integer, Login As String), Optional gerar As Boolean = True) As SetupMFA
        Dim form As New SetupMFA(user.Id, user.Login, "admin", Ip, "Galmelio", Sub(r) _validado = r, Sub() _cancelado = True)
        If gerar Then form.GerarMfaSetup()
        Return Open(form)
    End Function

    <Fact>
    Public Sub App_ValidCodeSavesKeyCallsBackAndCloses()
        Dim user = NewUser()
        Dim form = NewSetup(user)
        Assert.NotNull(CType(form.pictureBoxQR, PictureBox).Image)
        Assert.Equal(form.SecretKey, form.txtSecretKey.Text)
        Assert.StartsWith("otpauth://totp/", form.ProvisioningUri)
        Assert.Contains("secret=" & form.SecretKey, form.ProvisioningUri)

        ' Typed key by key so the box's KeyPress filter runs, as it would for a user.
        Type(form.txtCodigoValidacao, Totp(form.SecretKey))
        Click(form.btnValidarCodigo)

        Assert.Equal(form.SecretKey, _validado.SecretKey)
        Assert.False(_cancelado)
        Assert.False(form.Visible)
        Dim info = MfaDataService.GetMfaInfo(user.Id)
        Assert.Equal("App", info.Metodo)
        Assert.Equal(form.SecretKey, info.SecretKey)
    End Sub

    <Fact>
    Public Sub App_RefusesLettersShortCodeNoSetupAndWrongCode()
        Dim user = NewUser()
        Dim form = NewSetup(user)
        ' The letter is refused by the KeyPress filter, leaving two digits, which then fail the
        ' six-digit check.
        Type(form.txtCodigoValidacao, "12a")
        Assert.Equal("12", form.txtCodigoValidacao.Text)
        Click(form.btnValidarCodigo)
        Assert.Contains("6 dígitos", Answer())

        ' Four 30-second steps ahead is outside the allowed drift, so a well-formed code is
        ' refused and the box is cleared.
        form.txtCodigoValidacao.Text = Totp(form.SecretKey, 4)
        Click(form.btnValidarCodigo)
        Assert.Contains("Código MFA inválido", Answer())
        Assert.Equal("", form.txtCodigoValidacao.Text)

        ' Same user, but without GerarMfaSetup, so there is no key yet. Across all three refusals
        ' nothing is saved and no callback runs.
        Dim semSetup = NewSetup(user, gerar:=False)
        semSetup.txtCodigoValidacao.Text = "123456"
        Click(semSetup.btnValidarCodigo)
        Assert.Contains("Gere o MFA primeiro", Answer())
        Assert.False(MfaDataService.HasMfaEnabled(user.Id))
        Assert.Null(_validado)
    End Sub

    <Fact>
    Public Sub Email_SendsCodeToMembershipAddressAndSavesEmailMethod()
        Dim user = NewUser()
        Dim form = NewSetup(user)
        form.rbEmail.Checked = True
        Application.DoEvents()
        ' Choosing e-mail shrinks the form to 260 and hides the QR. DoEvents lets the change
        ' handlers run first.
        Assert.Equal(260, form.Height)
        Assert.False(form.pictureBoxQR.Visible)

        Click(form.btnEnviarCodigoEmail)
        Assert.Equal(user.Login & "@escola.example", Mails.Single()(0))
        Assert.Contains("enviado para", form.lblEmailStatus.Text)
        ' MailedCode takes the six digits from the last body captured by the sender DialogTest
        ' installs.
        Type(form.txtCodigoValidacao, MailedCode())
        Click(form.btnValidarCodigo)

        ' The e-mail method hands an empty key to the callback but stores none.
        Assert.Equal("", _validado.SecretKey)
        Dim info = MfaDataService.GetMfaInfo(user.Id)
        Assert.Equal("Email", info.Metodo)
        Assert.Null(info.SecretKey)
    End Sub

    <Fact>
    Public Sub Email_RefusesNoSenderNoAddressFailedSendExpiredAndWrongCode()
        Dim form = NewSetup(NewUser())
        form.rbEmail.Checked = True
        ' A code typed before any send is refused because no code exists yet.
        form.txtCodigoValidacao.Text = "123456"
        Click(form.btnValidarCodigo)
        Assert.Contains("Envie primeiro o código", Answer())

        Click(form.btnEnviarCodigoEmail)
        ' Picks a code that surely differs from the mailed one.
        form.txtCodigoValidacao.Text = If(MailedCode() = "000000", "111111", "000000")
        Click(form.btnValidarCodigo)
        Assert.Contains("Código inválido", Answer())

        Click(form.btnEnviarCodigoEmail)
        ' Sets the private expiry one second in the past, as if the code had aged, without
        ' waiting.
        GetType(SetupMFA).GetField("_emailCodeExpiry", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(form, DateTime.Now.AddSeconds(-1))
        form.txtCodigoValidacao.Text = MailedCode()
        Click(form.btnValidarCodigo)
        Assert.Contains("O código expirou", Answer())

        ' A callback that returns text is taken as a send error and shown in the status label.
        ' After that, validation asks for a send again.
        MfaCallBacks.OnSendEmail = Function(para, assunto, corpo) "servidor indisponível"
        Click(form.btnEnviarCodigoEmail)
        Assert.Contains("Erro ao enviar", form.lblEmailStatus.Text)
        form.txtCodigoValidacao.Text = "123456"
        Click(form.btnValidarCodigo)
        Assert.Contains("Envie primeiro o código", Answer())

        MfaCallBacks.OnSendEmail = Nothing
        Click(form.btnEnviarCodigoEmail)
        Assert.Contains("não está configurado", Answer())

        ' Restores a working sender so the send reaches the missing-address check for a user
        ' stored with no e-mail.
        MfaCallBacks.OnSendEmail = Function(para, assunto, corpo) Nothing
        Dim semEmail = NewSetup(NewUser(email:=Nothing))
        semEmail.rbEmail.Checked = True
        Click(semEmail.btnEnviarCodigoEmail)
        Assert.Contains("endereço de e-mail", Answer())
        Assert.Null(_validado)
    End Sub

    ''' <summary>
    ''' Minimal browser event that carries only its type, handed to a control's FireEvent.
    ''' </summary>
    Private Class BrowserEvent
        Implements IEvent
        Public Property Type As String Implements IEvent.Type
    End Class

    <Fact>
    Public Sub CopySecretKey_PutsItOnClipboardOrShowsItForManualCopy()
        Dim form = NewSetup(NewUser())
        Click(form.btnCopiarSecretKey)
        Assert.Equal(form.SecretKey, Clipboard.GetText())
        Assert.Contains("copiada com sucesso", Answer())

        Dim helper = form.Controls.OfType(Of CopyToClipboardControl)().Single()
        ' A failure reported by the browser falls back to a box that shows the key for manual
        ' copy.
        Raise(helper, "FireEvent", New BrowserEvent With {.Type = "copyToClipboardResultFailed"})
        Assert.Contains("Copiar Manualmente: ❌ Não foi possível copiar automaticamente." & vbCrLf & vbCrLf & "Secret Key: " & form.SecretKey, Answer())

        ' With several controls, the manual copy shows the text of the one clicked.
        Dim copia As New CopyToClipboardControl
        Dim primeiro As New Gizmox.WebGUI.Forms.Button, segundo As New Gizmox.WebGUI.Forms.Button
        copia.SetMenuItemClientAction(primeiro, "primeiro")
        copia.SetMenuItemClientAction(segundo, "segundo")
        Click(primeiro)
        ' The failure is raised on copia itself, not on the form's helper used above.
        Raise(copia, "FireEvent", New BrowserEvent With {.Type = "copyToClipboardResultFailed"})
        Assert.EndsWith("Texto: primeiro", Answer())
    End Sub

    <Fact>
    Public Sub ClosingWithoutValidatedCode_CallsOnCancelado()
        Dim form = NewSetup(NewUser())
        ' Closing before any valid code counts as cancel: the cancel callback runs and the
        ' validate one does not.
        form.Close()
        Assert.True(_cancelado)
        Assert.Null(_validado)
    End Sub

End Class
