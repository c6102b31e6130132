' Shows and changes one user's MFA state: whether MFA is on, when it was activated and last used,
' recent MFA log entries with a failed-attempt alert, and, for administrators, a temporary
' exemption from MFA. The constructor fixes the target user and the caller's rights (own account,
' admin). The Load handler and the refresh button then call AtualizarStatus, AtualizarExcecao and
' CarregarLogs to fill the controls from the MFA data, log and exemption services. Each action
' button rechecks the same rights, asks for confirmation where needed, calls a service, and
' re-runs the matching refresh methods so the screen follows the stored state. Service errors are
' caught in each method and shown as a warning instead of propagating.
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

Public Class ManageMFA

    ''' <summary>
    ''' Target user id; the constructor rejects zero or negative values, so every service call below
    ''' receives a positive id.
    ''' </summary>
    Private ReadOnly _idUtilizador As Integer
    Private ReadOnly _userIdentifier As String
    ''' <summary>
    ''' Name and IP of the acting session. Both go to RemoveMfa, and they are combined as "name |
    ''' ip" for the exemption grant and revoke calls.
    ''' </summary>
    Private ReadOnly _userNameParalog As String
    Private ReadOnly _userIp As String
    Private ReadOnly _issuer As String
    ''' <summary>
    ''' True when the form is open on the caller's own account. MFA can be activated only then,
    ''' because setup runs through SetupMFA for this user.
    ''' </summary>
    Private ReadOnly _isProprioUtilizador As Boolean
    ''' <summary>
    ''' Admin flag: shows the exemption group, and allows disabling MFA and granting or revoking
    ''' exemptions for another user.
    ''' </summary>
    Private ReadOnly _isAdmin As Boolean

    ''' <summary>
    ''' Validation runs before InitializeComponent, so an invalid id or a blank identifier throws
    ''' before any control is built; the other strings are stored as given, unchecked.
    ''' </summary>
    Public Sub New(idUtilizador As Integer,
               userIdentifier As String,
               userNameParalog As String,
               userIp As String,
               isProprioUtilizador As Boolean,
               isAdmin As Boolean,
               Optional issuer As String = "Galmelio")


        If idUtilizador <= 0 Then Throw New ArgumentException("ID do utilizador inválido", NameOf(idUtilizador))
        If String.IsNullOrWhiteSpace(userIdentifier) Then Throw New ArgumentNullException(NameOf(userIdentifier), "UserIdentifier é obrigatório")

        InitializeComponent()

        _idUtilizador = idUtilizador
        _userIdentifier = userIdentifier
        _userNameParalog = userNameParalog
        _userIp = userIp
        _isProprioUtilizador = isProprioUtilizador
        _isAdmin = isAdmin
        _issuer = issuer
    End Sub

    Private Sub ManageMFA_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Exceção temporária: surge apenas para administradores
        grpExcecao.Visible = _isAdmin
        ' The default expiry of one day ahead lies inside the window checked when granting: after
        ' now and at most 30 days ahead.
        dtpExcecaoExpiracao.Value = DateTime.Now.AddDays(1)

        ' Each refresh catches its own errors, so one failing service does not stop the other two
        ' from loading.
        AtualizarStatus()
        AtualizarExcecao()
        CarregarLogs()
    End Sub

    ''' <summary>
    ''' Atualiza o status visual do MFA
    ''' </summary>
    Public Sub AtualizarStatus()
        Try
            ' The result also drives both buttons. Ativar is enabled only when MFA is off and the
            ' account is the caller's own. Desativar is enabled only when MFA is on and the caller
            ' is an admin or the owner.
            Dim hasMfa As Boolean = GalmelioServices.GLOBAL_.MFA.MfaDataService.HasMfaEnabled(_idUtilizador)

            If hasMfa Then
                ' MFA Ativado
                lblStatusIcon.Text = "✅"
                lblStatusIcon.ForeColor = Color.Green
                lblStatusText.Text = "MFA Ativado"
                lblStatusText.ForeColor = Color.Green

                btnAtivar.Enabled = False
                btnDesativar.Enabled = _isAdmin OrElse _isProprioUtilizador

                ' Buscar informações adicionais
                Dim mfaInfo = GalmelioServices.GLOBAL_.MFA.MfaDataService.GetMfaInfo(_idUtilizador)
                ' If no details come back, the labels show a not-available text rather than
                ' keeping values from an earlier refresh.
                If mfaInfo IsNot Nothing Then
                    lblActivatedAt.Text = $"Ativado em: {mfaInfo.ActivatedAt:dd/MM/yyyy HH:mm}"

                    If mfaInfo.LastUsedAt.HasValue Then
                        lblLastUsed.Text = $"Último uso: {mfaInfo.LastUsedAt.Value:dd/MM/yyyy HH:mm}"
                    Else
                        lblLastUsed.Text = "Último uso: (nunca utilizado)"
                    End If
                Else
                    lblActivatedAt.Text = "Ativado em: (informação não disponível)"
                    lblLastUsed.Text = "Último uso: (informação não disponível)"
                End If

            Else
                lblStatusIcon.Text = "❌"
                lblStatusIcon.ForeColor = Color.Red
                lblStatusText.Text = "MFA Desativado"
                lblStatusText.ForeColor = Color.Red

                btnAtivar.Enabled = _isProprioUtilizador
                btnDesativar.Enabled = False

                ' Clearing both labels stops dates from a previous enabled state lingering after
                ' MFA is removed.
                lblActivatedAt.Text = ""
                lblLastUsed.Text = ""
            End If

        Catch ex As Exception
            MyMsg.W($"Erro ao verificar status: {ex.Message}", "Erro")
        End Try
    End Sub

    ''' <summary>
    ''' Carrega os logs de atividade
    ''' </summary>
    Public Sub CarregarLogs()
        Try
            ' Cleared first so that repeated calls after setup, removal, exemption changes or a
            ' refresh replace the list instead of appending to it.
            lstLogs.Items.Clear()
            Dim logs = GalmelioServices.GLOBAL_.MFA.MfaLogService.GetRecentLogs(_idUtilizador, 10, False)

            ' Nothing and an empty list are treated alike: a placeholder item is shown, the alert
            ' is cleared, and the failure count is not queried.
            If logs Is Nothing OrElse logs.Count = 0 Then
                lstLogs.Items.Add("Nenhuma atividade registada")
                lblAlertaSeguranca.Text = ""
                Return
            End If

            For Each log In logs
                Dim icon = If(log.Success, "✅", "❌")
                ' Each item reads icon, date, event type and outcome, followed by the notes in
                ' parentheses when there are any.
                Dim item = $"{icon} {log.LogDate:dd/MM/yyyy HH:mm} - {log.EventType} - {(If(log.Success, "Sucesso", "Falha"))}"
                If Not String.IsNullOrEmpty(log.Notes) Then
                    item &= $" ({log.Notes})"
                End If
                lstLogs.Items.Add(item)
            Next

            ' Alerta de tentativas falhadas
            Dim failCount = GalmelioServices.GLOBAL_.MFA.MfaLogService.CountRecentFailures(_idUtilizador, 1)
            ' The failure count is queried with a window argument of 1, which the label text calls
            ' the last hour. A count of 4 or more gives the red alert, 1 to 3 the orange notice,
            ' and 0 clears the label. For example, 3 shows orange and 4 shows red.
            If failCount > 3 Then
                lblAlertaSeguranca.Text = $"⚠️ ALERTA: {failCount} tentativas falhadas na última hora!"
                lblAlertaSeguranca.ForeColor = Color.Red
            ElseIf failCount > 0 Then
                lblAlertaSeguranca.Text = $"⚠️ {failCount} tentativa(s) falhada(s) na última hora"
                lblAlertaSeguranca.ForeColor = Color.Orange
            Else
                lblAlertaSeguranca.Text = ""
            End If

        Catch ex As Exception
            MyMsg.W($"Erro ao carregar logs: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub btnAtivar_Click(sender As Object, e As EventArgs) Handles btnAtivar.Click
        Try
            ' Refused for anyone but the account owner, admins included; this repeats the Enabled
            ' rule from AtualizarStatus at click time.
            If Not _isProprioUtilizador Then
                MyMsg.W("❌ Apenas o próprio utilizador pode ativar ou reativar o MFA!" & vbNewLine & vbNewLine &
                        "O MFA requer validação com o dispositivo pessoal do utilizador.",
                        "Acesso Negado")
                Exit Sub
            End If

            ' Handed to SetupMFA so that, when setup reports a result, this form reloads its
            ' status and logs; the result value itself is not inspected.
            Dim setupCompletedCallback As Action(Of GalmelioServices.GLOBAL_.MFA.MfaSetupResult) = Sub(result)
                                                                                                    AtualizarStatus()
                                                                                                    CarregarLogs()
                                                                                                End Sub


            Dim setupForm As New SetupMFA(
            _idUtilizador,
            _userIdentifier,
            _userNameParalog,
            _userIp,
            _issuer,
            setupCompletedCallback,
            Nothing,
            Nothing)

            ' The setup is generated before the dialog is shown modally.
            setupForm.GerarMfaSetup(8)
            setupForm.ShowDialog()

        Catch ex As Exception
            MyMsg.W($"Erro ao ativar MFA: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub btnDesativar_Click(sender As Object, e As EventArgs) Handles btnDesativar.Click
        ' The permission rule mirrors the Enabled rule of btnDesativar: admin or account owner.
        Try
            ' Verifica permissão
            If Not _isAdmin AndAlso Not _isProprioUtilizador Then
                MyMsg.W("❌ Apenas administradores ou o próprio utilizador podem desativar o MFA!" & vbNewLine & vbNewLine &
                        "Se deseja desativar o MFA, contacte um administrador.",
                        "Acesso Negado")
                Exit Sub
            End If

            ' Confirmar com mensagem diferente para admin vs próprio utilizador
            Dim perguntaExtr As String
            ' The owner check takes precedence, so an admin viewing their own account gets the
            ' personal wording.
            If _isProprioUtilizador Then
                perguntaExtr = "⚠️ Tem certeza que deseja desativar o seu MFA?" & vbNewLine & vbNewLine &
                             "Isto tornará a conta MENOS SEGURA!" & vbNewLine &
                             "Qualquer pessoa com acesso à sua senha poderá fazer login."
            Else
                perguntaExtr = $"⚠️ Tem certeza que deseja desativar o MFA de '{_userIdentifier}'?" & vbNewLine & vbNewLine &
                             "Isto tornará a conta deste utilizador MENOS SEGURA!" & vbNewLine &
                             "Esta ação ficará registada nos logs."
            End If

            MyMsg.YN(perguntaExtr, "Confirmar Desativação",
                     Sub()
                         Try
                             ' Removal runs inside the confirmation callback with its own Try, so
                             ' if RemoveMfa fails the error gets this message and the refresh is
                             ' skipped.
                             GalmelioServices.GLOBAL_.MFA.MfaDataService.RemoveMfa(_idUtilizador, _userNameParalog, _userIp)
                             MyMsg.W("MFA desativado com sucesso!" & vbNewLine & vbNewLine & "⚠️ A conta está agora menos protegida.", "MFA Desativado")
                             AtualizarStatus()
                             CarregarLogs()
                         Catch ex As Exception
                             MyMsg.W($"Erro ao desativar MFA: {ex.Message}", "Erro")
                         End Try
                     End Sub)

        Catch ex As Exception
            MyMsg.W($"Erro ao desativar MFA: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub btnAtualizar_Click(sender As Object, e As EventArgs) Handles btnAtualizar.Click
        AtualizarStatus()
        AtualizarExcecao()
        CarregarLogs()
    End Sub

    ''' <summary>
    ''' Carrega o estado actual da exceção temporária do utilizador.
    ''' </summary>
    Public Sub AtualizarExcecao()
        ' Non-admins never query the exemption service; the Load handler also hides the group for
        ' them.
        If Not _isAdmin Then Return
        Try
            Dim excecao = GalmelioServices.GLOBAL_.MFA.MfaExcecaoService.ObterExcecao(_idUtilizador)
            Dim agora = DateTime.Now

            ' There are three states. A missing or soft-deleted record (DeletedOn set) allows a
            ' new grant. An expiry after now means the exemption is active and the inputs are
            ' locked. Anything else is expired and allows a new grant. An expiry exactly equal to
            ' now counts as expired.
            If excecao Is Nothing OrElse excecao.DeletedOn.HasValue Then
                lblExcecaoEstado.Text = "Sem exceção ativa"
                lblExcecaoEstado.ForeColor = Color.Gray
                btnConcederExcecao.Enabled = True
                btnRevogarExcecao.Enabled = False
                dtpExcecaoExpiracao.Enabled = True
                txtExcecaoMotivo.Enabled = True
            ElseIf excecao.DataExpiracao > agora Then
                lblExcecaoEstado.Text = $"✅ Exceção ativa até {excecao.DataExpiracao:dd/MM/yyyy HH:mm}  |  Concedida por: {excecao.ConcedidoPor}"
                lblExcecaoEstado.ForeColor = Color.DarkOrange
                btnConcederExcecao.Enabled = False
                btnRevogarExcecao.Enabled = True
                dtpExcecaoExpiracao.Enabled = False
                txtExcecaoMotivo.Enabled = False
                ' The stored reason is shown while the exemption is active; the other states leave
                ' the text box content as it was.
                txtExcecaoMotivo.Text = excecao.Motivo
            Else
                lblExcecaoEstado.Text = $"⚠️ Exceção expirada em {excecao.DataExpiracao:dd/MM/yyyy HH:mm}"
                lblExcecaoEstado.ForeColor = Color.Gray
                btnConcederExcecao.Enabled = True
                btnRevogarExcecao.Enabled = False
                dtpExcecaoExpiracao.Enabled = True
                txtExcecaoMotivo.Enabled = True
            End If
        Catch ex As Exception
            MyMsg.W($"Erro ao verificar exceção: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub btnConcederExcecao_Click(sender As Object, e As EventArgs) Handles btnConcederExcecao.Click
        Try
            ' The UI rules are rechecked at click time: admin only, expiry strictly in the future
            ' and no more than 30 days from now, and a non-blank reason. For example, now plus 31
            ' days is rejected, while now plus 29 days passes.
            If Not _isAdmin Then
                MyMsg.W("Apenas administradores podem conceder exceções.", "Acesso Negado")
                Return
            End If
            Dim dataExpiracao = dtpExcecaoExpiracao.Value
            If dataExpiracao <= DateTime.Now Then
                MyMsg.W("A data de expiração tem de ser no futuro.", "Data Inválida")
                Return
            End If
            If dataExpiracao > DateTime.Now.AddDays(30) Then
                MyMsg.W("A exceção não pode ter duração superior a 30 dias.", "Data Inválida")
                Return
            End If
            ' The trimmed reason is both stored and shown in the confirmation, so surrounding
            ' spaces never reach the service.
            Dim motivo = txtExcecaoMotivo.Text.Trim()
            If String.IsNullOrWhiteSpace(motivo) Then
                MyMsg.W("Por favor indique o motivo da exceção.", "Motivo Obrigatório")
                txtExcecaoMotivo.Focus()
                Return
            End If
            MyMsg.YN(
                $"Confirma a concessão de uma exceção temporária de MFA para '{_userIdentifier}'?" & vbNewLine & vbNewLine &
                $"Válida até: {dataExpiracao:dd/MM/yyyy HH:mm}" & vbNewLine &
                $"Motivo: {motivo}" & vbNewLine & vbNewLine &
                "⚠️ Durante este período o utilizador não precisará de MFA para entrar.",
                "Confirmar Exceção",
                Sub()
                    Try
                        ' The audit text combines the acting user's name and IP as "name | ip";
                        ' the name is also passed on its own.
                        Dim admin = $"{_userNameParalog} | {_userIp}"
                        GalmelioServices.GLOBAL_.MFA.MfaExcecaoService.ConcederExcecao(
                            _idUtilizador, dataExpiracao, motivo, _userNameParalog, admin)
                        MyMsg.W("Exceção concedida com sucesso.", "Exceção Temporária")
                        ' Only the exemption state and the logs are reloaded after success; the
                        ' MFA status display is left as it is.
                        AtualizarExcecao()
                        CarregarLogs()
                    Catch ex As Exception
                        MyMsg.W($"Erro ao conceder exceção: {ex.Message}", "Erro")
                    End Try
                End Sub)
        Catch ex As Exception
            ' The outer handler covers failures in the checks or while showing the confirmation,
            ' not those inside the callback.
            MyMsg.W($"Erro: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub btnRevogarExcecao_Click(sender As Object, e As EventArgs) Handles btnRevogarExcecao.Click
        Try
            If Not _isAdmin Then
                MyMsg.W("Apenas administradores podem revogar exceções.", "Acesso Negado")
                Return
            End If
            MyMsg.YN(
                $"Confirma a revogação da exceção temporária de MFA de '{_userIdentifier}'?" & vbNewLine & vbNewLine &
                "O utilizador voltará a ser obrigado a usar MFA no próximo login.",
                "Confirmar Revogação",
                Sub()
                    Try
                        Dim admin = $"{_userNameParalog} | {_userIp}"
                        ' The acting admin is identified to the service only through the combined
                        ' name and IP text.
                        GalmelioServices.GLOBAL_.MFA.MfaExcecaoService.RevogarExcecao(_idUtilizador, admin)
                        MyMsg.W("Exceção revogada com sucesso.", "Exceção Temporária")
                        AtualizarExcecao()
                        CarregarLogs()
                    Catch ex As Exception
                        MyMsg.W($"Erro ao revogar exceção: {ex.Message}", "Erro")
                    End Try
                End Sub)
        Catch ex As Exception
            MyMsg.W($"Erro: {ex.Message}", "Erro")
        End Try
    End Sub

End Class
