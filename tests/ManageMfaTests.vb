Imports System.Windows.Forms
Imports GalmelioServices.GLOBAL_.MFA
Imports Xunit

Public Class ManageMfaTests
    Inherits DialogTest

    ''' <summary>
    ''' proprio decides the acting login: the user's own when True, otherwise admin. The admin flag
    ''' is passed separately, so every pairing can be tried.
    ''' </summary>
    Private Shared Function NewManage(user As (Id As Integer, Login As String), proprio As Boolean, admin As Boolean) As ManageMFA
        Return Open(New ManageMFA(user.Id, user.Login, If(proprio, user.Login, "admin"), Ip, proprio, admin))
    End Function

    Private Shared Function UserWithMfa() As (Id As Integer, Login As String)
        Dim user = NewUser()
        ' Saving the e-mail method is enough for MFA to count as enabled, with no secret key.
        MfaDataService.SaveEmailMethod(user.Id, user.Login, Ip)
        Return user
    End Function

    <Fact>
    Public Sub Status_ShowsActivationAndLastUseAndEachRolesButtons()
        Dim user = UserWithMfa()
        ' A successful login logged now gives a last-use date of today.
        MfaLogService.LogLoginAttempt(user.Id, True, Ip, "xunit")
        Dim form = NewManage(user, proprio:=True, admin:=False)
        Dim hoje = DateTime.Now.ToString("dd/MM/yyyy")
        Assert.Equal("MFA Ativado", form.lblStatusText.Text)
        Assert.StartsWith("Ativado em: " & hoje, form.lblActivatedAt.Text)
        Assert.StartsWith("Último uso: " & hoje, form.lblLastUsed.Text)
        ' For an owner who is not admin, Activate is off because MFA is already on, and the
        ' exception group stays hidden.
        Assert.False(form.btnAtivar.Enabled)
        Assert.True(form.btnDesativar.Enabled)
        Assert.False(form.grpExcecao.Visible)

        Dim admin = NewManage(user, proprio:=False, admin:=True)
        Assert.False(admin.btnAtivar.Enabled)
        Assert.True(admin.btnDesativar.Enabled)
        Assert.True(admin.grpExcecao.Visible)
        Assert.False(NewManage(user, proprio:=False, admin:=False).btnDesativar.Enabled)

        Dim semMfa = NewUser()
        Dim proprio = NewManage(semMfa, proprio:=True, admin:=False)
        Assert.Equal("MFA Desativado", proprio.lblStatusText.Text)
        Assert.True(proprio.btnAtivar.Enabled)
        ' Only the owner may activate. An admin looking at a user without MFA gets the button
        ' disabled.
        Assert.False(NewManage(semMfa, proprio:=False, admin:=True).btnAtivar.Enabled)
    End Sub

    <Fact>
    Public Sub Enable_OpensSetupAndRefreshesStatusAndLogsOnSuccess()
        Dim user = NewUser()
        Dim form = NewManage(user, proprio:=True, admin:=False)
        Click(form.btnAtivar)
        ' Activation opens exactly one SetupMFA form. The code is set straight into its box and
        ' must match that form's key at this moment.
        Dim setup = Application.OpenForms.OfType(Of SetupMFA)().Single()
        setup.txtCodigoValidacao.Text = Totp(setup.SecretKey)
        Click(setup.btnValidarCodigo)

        ' The manage form refreshes its status once setup reports success, and the newest log
        ' entry sits at index 0.
        Assert.Equal("MFA Ativado", form.lblStatusText.Text)
        Assert.Contains("Ativação", form.lstLogs.Items(0).ToString())
    End Sub

    <Fact>
    Public Sub Disable_RemovesMfaOnlyAfterYesAndLogsIt()
        Dim user = UserWithMfa()
        Dim form = NewManage(user, proprio:=False, admin:=True)
        Click(form.btnDesativar)
        ' Answering No to the confirmation leaves MFA enabled.
        Answer("No")
        Assert.True(MfaDataService.HasMfaEnabled(user.Id))

        Click(form.btnDesativar)
        ' Answer returns the box's text before clicking, so this checks that the question names
        ' the login. The success message comes in a second box.
        Assert.Contains($"desativar o MFA de '{user.Login}'", Answer("Yes"))
        Assert.Contains("MFA desativado com sucesso", Answer())
        Assert.False(MfaDataService.HasMfaEnabled(user.Id))
        Assert.Equal("MFA Desativado", form.lblStatusText.Text)
        Assert.Contains("Desativação", form.lstLogs.Items(0).ToString())
    End Sub

    <Fact>
    Public Sub Exception_GrantedAfterYesShownActiveThenRevoked()
        Dim user = UserWithMfa()
        Dim form = NewManage(user, proprio:=False, admin:=True)
        form.dtpExcecaoExpiracao.Value = DateTime.Now.AddDays(2)
        ' The reason is given with spaces around it and is read back trimmed.
        form.txtExcecaoMotivo.Text = " Perdeu o telemóvel "
        Click(form.btnConcederExcecao)
        Answer("Yes")
        Assert.Contains("Exceção concedida", Answer())

        Assert.StartsWith("✅ Exceção ativa até", form.lblExcecaoEstado.Text)
        ' The state label ends with the granting login and the IP. The login is admin because
        ' proprio is False.
        Assert.EndsWith("Concedida por: admin | " & Ip, form.lblExcecaoEstado.Text)
        Assert.Equal("Perdeu o telemóvel", MfaExcecaoService.ObterExcecao(user.Id).Motivo)
        Assert.True(form.btnRevogarExcecao.Enabled)

        Click(form.btnRevogarExcecao)
        Answer("Yes")
        Assert.Contains("Exceção revogada", Answer())
        Assert.Equal("Sem exceção ativa", form.lblExcecaoEstado.Text)
        ' Revoking keeps the row and sets DeletedOn, since ObterExcecao still returns the
        ' exception.
        Assert.True(MfaExcecaoService.ObterExcecao(user.Id).DeletedOn.HasValue)

        ' Undoing the revoke and moving the expiry to yesterday shows the expired state on a newly
        ' opened form.
        Sql("UPDATE utilizador_mfa_excecao SET deleted_on = NULL, data_expiracao = @p1 WHERE fk_utilizador = @p0", user.Id, DateTime.Now.AddDays(-1))
        Assert.StartsWith("⚠️ Exceção expirada em", NewManage(user, proprio:=False, admin:=True).lblExcecaoEstado.Text)
    End Sub

    <Fact>
    Public Sub Exception_RefusesPastDateOverThirtyDaysAndBlankReason()
        Dim user = UserWithMfa()
        Dim form = NewManage(user, proprio:=False, admin:=True)
        form.txtExcecaoMotivo.Text = "Motivo"
        form.dtpExcecaoExpiracao.Value = DateTime.Now.AddMinutes(-1)
        Click(form.btnConcederExcecao)
        Assert.Contains("tem de ser no futuro", Answer())

        ' Two minutes past the 30-day mark, so the time until the click cannot bring the date back
        ' within the limit.
        form.dtpExcecaoExpiracao.Value = DateTime.Now.AddDays(30).AddMinutes(2)
        Click(form.btnConcederExcecao)
        Assert.Contains("superior a 30 dias", Answer())

        ' Twenty-nine days passes both date checks, so the blank reason is what gets refused.
        form.dtpExcecaoExpiracao.Value = DateTime.Now.AddDays(29)
        form.txtExcecaoMotivo.Text = "   "
        Click(form.btnConcederExcecao)
        Assert.Contains("indique o motivo", Answer())
        ' Each refusal opened one box and Answer closed it. Nothing was stored.
        Assert.Equal(0, OpenMessages())
        Assert.Null(MfaExcecaoService.ObterExcecao(user.Id))
    End Sub

    <Fact>
    Public Sub Logs_ListTheTenNewestAndAlertByRecentFailures()
        Dim user = UserWithMfa()
        Dim form = NewManage(user, proprio:=True, admin:=False)
        Assert.Equal("", form.lblAlertaSeguranca.Text)

        MfaLogService.LogLoginAttempt(user.Id, False, Ip, "xunit")
        ' Refreshing picks up the new failure, and a single failure gives the orange warning.
        Click(form.btnAtualizar)
        Assert.Equal("⚠️ 1 tentativa(s) falhada(s) na última hora", form.lblAlertaSeguranca.Text)
        Assert.Equal(Drawing.Color.Orange, form.lblAlertaSeguranca.ForeColor)

        For i = 1 To 2
            MfaLogService.LogLoginAttempt(user.Id, False, Ip, "xunit")
        Next
        Click(form.btnAtualizar)
        Assert.StartsWith("⚠️ 3 tentativa(s)", form.lblAlertaSeguranca.Text)

        For i = 1 To 9
            MfaLogService.LogLoginAttempt(user.Id, False, Ip, "xunit")
        Next
        Click(form.btnAtualizar)
        ' Three failures kept the plain wording while twelve give the red alert, so the switch
        ' lies somewhere from 4 to 12 failures.
        Assert.Equal("⚠️ ALERTA: 12 tentativas falhadas na última hora!", form.lblAlertaSeguranca.Text)
        Assert.Equal(Drawing.Color.Red, form.lblAlertaSeguranca.ForeColor)
        ' The list holds the ten newest entries, so twelve newer failures push out everything
        ' logged before, activation included.
        Assert.Equal(10, form.lstLogs.Items.Count)
        Assert.DoesNotContain(form.lstLogs.Items.Cast(Of String)(), Function(l) l.Contains("Ativação"))
    End Sub

End Class
