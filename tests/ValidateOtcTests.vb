Imports System.Windows.Forms
Imports GalmelioServices.GLOBAL_.MFA
Imports Xunit

Public Class ValidateOtcTests
    Inherits DialogTest

    ''' <summary>
    ''' Set by the success and bypass callbacks. Each test's new instance starts them at False.
    ''' </summary>
    Private _validado As Boolean
    Private _bypass As Boolean

    ''' <summary>A user with the authenticator-app method, or none with key Nothing.</summary>
    Private Function UserWithKey(Optional comApp As Boolean = True) As (Id As Integer, Login As String, Key As String)
        Dim user = NewUser()
        Dim key As String = Nothing
        If comApp Then
            ' The key comes from a real setup and is saved with method App, so the form and Totp
            ' below share it.
            key = New MfaService().GenerateMfaSetup(user.Login, "Galmelio").SecretKey
            MfaDataService.SaveSecretKey(user.Id, key, user.Login, Ip, "App")
        End If
        Return (user.Id, user.Login, key)
    End Function

    Private Function NewValidate(user As (Id As Integer, Login As String, Key As String), Optional onBypass As Action = Nothing) As ValidateOTC
        ' The key, which may be Nothing, is given to the form directly. onBypass stays Nothing
        ' unless a test passes one.
        Return Open(New ValidateOTC(user.Id, user.Login, user.Key, Ip, Sub() _validado = True, "xunit", onBypass))
    End Function

    <Fact>
    Public Sub Totp_ValidCodeOnEnterLogsSuccessAndLastUseClosesAndCallsBack()
        Dim user = UserWithKey()
        Dim form = NewValidate(user)
        Type(form.txtCodigo, Totp(user.Key))
        ' Raising KeyDown with Enter submits, so no button click is needed.
        Raise(form.txtCodigo, "OnKeyDown", New KeyEventArgs(Keys.Enter))

        Assert.True(_validado)
        Assert.False(form.Visible)
        Dim log = MfaLogService.GetRecentLogs(user.Id, 1, False).Single()
        Assert.Equal("Login", log.EventType)
        Assert.True(log.Success)
        Assert.True(MfaDataService.GetMfaInfo(user.Id).LastUsedAt.HasValue)
    End Sub

    <Fact>
    Public Sub Totp_RefusesLettersEmptyShortAndWrongCodes_LoggingTheWrongOne()
        Dim user = UserWithKey()
        Dim form = NewValidate(user)
        ' The letter is refused key by key, so the box stays empty and the required-code message
        ' shows.
        Type(form.txtCodigo, "x")
        Click(form.btnValidar)
        Assert.Contains("Código Obrigatório", Answer())
        Type(form.txtCodigo, "1234")
        Click(form.btnValidar)
        Assert.Contains("introduziu 4 dígito(s)", Answer())
        ' Neither format refusal counts as a failed attempt.
        Assert.Equal(0, MfaLogService.CountRecentFailures(user.Id, 1))

        ' A code four steps old is well formed but wrong, and only this one is logged as a
        ' failure.
        form.txtCodigo.Text = Totp(user.Key, -4)
        Click(form.btnValidar)
        Assert.Contains("Código inválido", Answer())
        Assert.Equal(1, MfaLogService.CountRecentFailures(user.Id, 1))
        Assert.False(_validado)
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub VerifyMfaCode_AcceptsOneStepOfClockDriftEitherSide()
        Dim key = New MfaService().GenerateMfaSetup("ana", "Galmelio").SecretKey
        Dim service As New MfaService()
        ' One step either side is accepted and three is refused. Two steps is not checked here.
        Assert.True(service.VerifyMfaCode(key, Totp(key, -1), 30))
        Assert.True(service.VerifyMfaCode(key, Totp(key, 1), 30))
        Assert.False(service.VerifyMfaCode(key, Totp(key, -3), 30))
        Assert.False(service.VerifyMfaCode(key, Totp(key, 3), 30))
    End Sub

    <Fact>
    Public Sub EmailRecovery_SendsCodeToMembershipEmailAndAcceptsIt()
        Dim user = UserWithKey()
        Dim form = NewValidate(user)
        ' The e-mail fallback works even though the user has an app key, and the code goes to the
        ' user's own address.
        Click(form.btnEnviarEmail)
        Assert.Equal(user.Login & "@escola.example", Mails.Single()(0))
        Assert.True(form.lblEmailStatus.Visible)

        ' The mailed code is accepted in place of a TOTP and logged as a successful login.
        Type(form.txtCodigo, MailedCode())
        Click(form.btnValidar)
        Assert.True(_validado)
        Assert.True(MfaLogService.GetRecentLogs(user.Id, 1, False).Single().Success)
    End Sub

    <Fact>
    Public Sub EmailOnly_AsksForASendAndDropsTheCodeAfterThreeWrongTries()
        ' Without an app key, validating before any send finds no active code.
        Dim form = NewValidate(UserWithKey(comApp:=False))
        form.txtCodigo.Text = "123456"
        Click(form.btnValidar)
        Assert.Contains("Não existe código de email ativo", Answer())

        Click(form.btnEnviarEmail)
        Dim codigo = MailedCode()
        For tentativa = 1 To 3
            ' A value that surely differs from the mailed code, tried three times.
            form.txtCodigo.Text = If(codigo = "999999", "888888", "999999")
            Click(form.btnValidar)
            Assert.Contains("Código inválido", Answer())
        Next
        Assert.Contains("Demasiadas tentativas", form.lblEmailStatus.Text)
        ' After the third miss the code was dropped, so even the right one now finds no active
        ' code.
        form.txtCodigo.Text = codigo
        Click(form.btnValidar)
        Assert.Contains("Não existe código de email ativo", Answer())
        Assert.False(_validado)
    End Sub

    <Fact>
    Public Sub EmailRecovery_RefusesWithoutSender()
        Dim form = NewValidate(UserWithKey())
        ' The sender is removed after the form opened, which shows it is looked up at send time.
        MfaCallBacks.OnSendEmail = Nothing
        Click(form.btnEnviarEmail)
        Assert.Contains("não está configurado", Answer())
    End Sub

    <Fact>
    Public Sub TeacherBypass_ShowsOnlyWithOnBypassAndRunsIt()
        Dim user = UserWithKey()
        Assert.False(NewValidate(user).btnDocenteBypass.Visible)

        Dim form = NewValidate(user, Sub() _bypass = True)
        Assert.True(form.btnDocenteBypass.Visible)
        ' The bypass runs its action and closes the form without the success callback.
        Click(form.btnDocenteBypass)
        Assert.True(_bypass)
        Assert.False(_validado)
        Assert.False(form.Visible)
    End Sub

End Class
