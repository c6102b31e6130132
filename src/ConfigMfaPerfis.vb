' Lets a user mark which profiles of one application require MFA, save those choices through
' MfaConfigService, view a history of global MFA decisions and download an Excel report. Populate
' must run first, because it stores the application id that the reload after saving and the Excel
' export both reuse. Each grid row shows a profile name and a checkbox in column 1, and its Tag
' holds a PerfilMfaConfig with the profile id. Profiles whose names appear in PerfisObrigatorios
' are shown checked, locked and tinted, and are saved as required whatever the cell shows. The
' counter label and select-all state are recalculated after loading, after each checkbox edit and
' after select-all toggles.
Imports System.Collections.Generic
Imports System.Linq
Imports Gizmox.WebGUI.Forms
Imports GalmelioDal.UtilizadoresOrmModel
Imports GalmelioMais.Core.Shared
Imports GalmelioMais.Core.Web
Imports GalmelioServices.GLOBAL_.MFA
Imports System.Drawing

''' <summary>
''' FormBase para configuração de perfis que requerem MFA obrigatório
''' Arquitetura: Lowcode-Logic → Populate(idAplicacao) → Services
''' </summary>
Public Class ConfigMfaPerfis
    Inherits FormBase

    ''' <summary>
    ''' Audit user name and IP, passed to every save call; the constructor rejects null or
    ''' whitespace for both.
    ''' </summary>
    Private ReadOnly _userNameLog As String
    Private ReadOnly _userIp As String
    ''' <summary>
    ''' Cleared and refilled on each load with the same objects that are attached to the row Tags.
    ''' </summary>
    Private _perfisData As New List(Of PerfilMfaConfig)
    ''' <summary>
    ''' Set only by Populate, so saving and exporting act on the application last populated, or on 0
    ''' if Populate was never called.
    ''' </summary>
    Private _idAplicacao As Integer
    ' ── PERFIS SEMPRE OBRIGATÓRIOS (não editáveis) ─────────────────────────
    ' Estes perfis aparecem sempre checked e não podem ser desmarcados.
    Private Shared ReadOnly PerfisObrigatorios As String() = {}

    ''' <summary>
    ''' Exact, case-sensitive match of the profile name against the fixed array.
    ''' </summary>
    Private Shared Function IsPerfilSempreObrigatorio(nomePerfil As String) As Boolean
        Return PerfisObrigatorios.Contains(nomePerfil)
    End Function

    ''' <summary>
    ''' One per grid row. Saving uses IdPerfil and NomePerfil, but reads the required flag from the
    ''' cell rather than from MfaObrigatorio, which only records the state at load time.
    ''' </summary>
    Private Class PerfilMfaConfig
        Public Property IdPerfil As Integer
        Public Property NomePerfil As String
        Public Property MfaObrigatorio As Boolean
    End Class

    ''' <summary>
    ''' The arguments are checked before InitializeComponent, so no controls are built for an
    ''' invalid caller.
    ''' </summary>
    Public Sub New(userNameLog As String, userIp As String)
        ' UserNameLog e UserIp são obrigatórios
        If String.IsNullOrWhiteSpace(userNameLog) Then
            Throw New ArgumentNullException(NameOf(userNameLog), "UserNameLog é obrigatório")
        End If
        If String.IsNullOrWhiteSpace(userIp) Then
            Throw New ArgumentNullException(NameOf(userIp), "UserIp é obrigatório")
        End If

        InitializeComponent()
        _userNameLog = userNameLog
        _userIp = userIp
    End Sub

    ''' <summary>
    ''' The grid is loaded before the select-all state is computed, because that computation walks
    ''' the grid rows.
    ''' </summary>
    Public Sub Populate(idAplicacao As Integer)
        _idAplicacao = idAplicacao
        CarregarPerfis(_idAplicacao)
        AtualizarCheckboxSelecionarTudo() ' Atualiza estado da checkbox no início
        CarregarLogsDecisaoGlobal()        ' Carrega histórico de decisões globais
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch. Every available profile gets a row, and it is checked if it
    ''' is forced or if a configured entry with the same id has IsObrigatorio set; a profile with no
    ''' configured entry appears unchecked. If an exception occurs, only a warning is shown and the
    ''' grid keeps the rows added before the failure.
    ''' </summary>
    Private Sub CarregarPerfis(idAplicacao As Integer)
        Try
            _perfisData.Clear()
            dgvPerfis.Rows.Clear()

            ' Service Layer - Obter todos os perfis da aplicação
            Dim perfisDaAplicacao As List(Of GalmelioServices.GLOBAL_.MFA.PerfilInfo) = MfaConfigService.GetAllPerfisDisponiveis(idAplicacao)

            ' Service Layer - Obter perfis já configurados
            Dim perfisConfigurados As List(Of MfaPerfilObrigatorio) =
                MfaConfigService.GetAllPerfisConfigurados()

            ' Combinar informações
            For Each perfil As GalmelioServices.GLOBAL_.MFA.PerfilInfo In perfisDaAplicacao
                ' Verificar se existe na DB como obrigatório
                Dim configExistente As MfaPerfilObrigatorio =
                    perfisConfigurados.FirstOrDefault(Function(x) x.IdPerfil = perfil.Id)

                ' Perfis "sempre obrigatórios" aparecem com checkbox CHECKED e bloqueada
                Dim isSempreObrigatorio As Boolean = IsPerfilSempreObrigatorio(perfil.Nome)
                ' FirstOrDefault means only the first configured entry for a given id is
                ' considered.
                Dim isObrigatorio As Boolean = isSempreObrigatorio OrElse (configExistente IsNot Nothing AndAlso configExistente.IsObrigatorio)

                ' Adicionar linha ao DataGridView
                dgvPerfis.Rows.Add(perfil.Nome, isObrigatorio)
                ' Index of the row just appended.
                Dim rowIndex As Integer = dgvPerfis.Rows.Count - 1

                ' Travar edição na checkbox para perfis "sempre obrigatórios"
                Dim row As DataGridViewRow = dgvPerfis.Rows(rowIndex)
                If isSempreObrigatorio Then
                    ' Locking the cell also makes select-all and the select-all counts skip this
                    ' row.
                    row.Cells(1).ReadOnly = True
                    ' Visual: fundo amarelo suave para indicar que é imposto pelo sistema
                    row.DefaultCellStyle.BackColor = Color.FromArgb(255, 243, 205)
                    row.DefaultCellStyle.ForeColor = Color.FromArgb(133, 100, 4)
                End If

                ' Guardar referência ao PerfilMfaConfig para gravação posterior
                Dim config As New PerfilMfaConfig With {
                    .IdPerfil = perfil.Id,
                    .NomePerfil = perfil.Nome,
                    .MfaObrigatorio = isObrigatorio
                }
                ' The grid shows only the name and the checkbox, so the Tag is where saving finds
                ' the profile id.
                row.Tag = config
                _perfisData.Add(config)
            Next

            AtualizarContador()
            AtualizarCheckboxSelecionarTudo()
        Catch ex As Exception
            MyMsg.W($"Erro ao carregar perfis: {ex.Message}", "Erro")
        End Try
    End Sub

    ''' <summary>
    ''' Counts the rows whose checkbox value is True, and takes the total from Rows.Count. Example:
    ''' 5 profiles with 2 checked gives "Total: 5 perfis | 2 com MFA obrigatório".
    ''' </summary>
    Private Sub AtualizarContador()
        Dim totalComMfa As Integer = 0
        For Each row As DataGridViewRow In dgvPerfis.Rows
            If row.IsNewRow Then Continue For
            ' The Nothing check comes before CBool because an unset cell value is Nothing.
            If row.Cells(1).Value IsNot Nothing AndAlso CBool(row.Cells(1).Value) Then
                totalComMfa += 1
            End If
        Next
        lblTotal.Text = $"Total: {dgvPerfis.Rows.Count} perfis | {totalComMfa} com MFA obrigatório"
    End Sub

    ''' <summary>
    ''' Sends every row, not only the ones that changed, with one service call per profile. The
    ''' first exception stops the loop, so rows before the failing one have already been written.
    ''' </summary>
    Private Sub btnGravar_Click(sender As Object, e As EventArgs) Handles btnGravar.Click
        Try
            For Each row As DataGridViewRow In dgvPerfis.Rows
                If row.IsNewRow Then Continue For

                ' Obter dados do Tag (sempre consistentes, não dependem da UI)
                Dim config As PerfilMfaConfig = TryCast(row.Tag, PerfilMfaConfig)
                If config Is Nothing Then Continue For

                Dim idPerfil As Integer = config.IdPerfil
                Dim nomePerfil As String = config.NomePerfil
                ' An unset cell counts as not required.
                Dim isObrigatorio As Boolean = CBool(If(row.Cells(1).Value IsNot Nothing, row.Cells(1).Value, False))

                ' Perfis "sempre obrigatórios": forçar true independentemente da UI
                If IsPerfilSempreObrigatorio(nomePerfil) Then
                    isObrigatorio = True
                End If

                ' Service Layer - Gravar configuração via Lowcode-Logic
                If idPerfil > 0 Then
                    MfaConfigService.SetPerfilMfaObrigatorio(idPerfil, isObrigatorio, _userNameLog, _userIp)
                End If
            Next

            MyMsg.W("Configurações gravadas com sucesso!", "Sucesso")
            ' Reloads from the services, so the grid shows what was stored rather than the edited
            ' values.
            CarregarPerfis(_idAplicacao)
        Catch ex As Exception
            MyMsg.W($"Erro ao gravar configurações: {ex.Message}", "Erro")
        End Try
    End Sub

    ' ── SELECIONAR TUDO ─────────────────────────────────────────────────
    Private Sub chkSelecionarTudo_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelecionarTudo.CheckedChanged
        Try
            Dim selecionarTudo As Boolean = chkSelecionarTudo.Checked
            For Each row As DataGridViewRow In dgvPerfis.Rows
                If row.IsNewRow Then Continue For
                ' Só mexe nas células editáveis (não bloqueadas)
                If Not row.Cells(1).ReadOnly Then
                    row.Cells(1).Value = selecionarTudo
                End If
            Next
            AtualizarContador()
        Catch ex As Exception
            MyMsg.W($"Erro ao selecionar todos: {ex.Message}", "Erro")
        End Try
    End Sub

    ' ── QUANDO A CHECKBOX MUDA ────────────────────────────────────────────
    Private Sub dgvPerfis_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPerfis.CellValueChanged
        ' Column 1 is the checkbox column. Events with RowIndex -1 come from the header and are
        ' ignored.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = 1 Then ' coluna MfaObrigatorio
            AtualizarContador()
            AtualizarCheckboxSelecionarTudo()
        End If
    End Sub

    Private Sub dgvPerfis_SelectionChanged(sender As Object, e As EventArgs) Handles dgvPerfis.SelectionChanged
        ' Gizmox DataGridView tem suporte a DefaultCellStyle; fundo já definido no CarregarPerfis
    End Sub

    ' ── CARREGAR LOGS DE DECISÕES GLOBAIS ────────────────────────────────
    Private Sub CarregarLogsDecisaoGlobal()
        Try
            ' Cleared first so a reload never shows duplicate lines.
            lstDecisaoGlobal.Items.Clear()

            Dim logs As List(Of UtilizadorMfaLog) =
                MfaLogService.GetLogsDecisaoGlobal()

            If logs Is Nothing OrElse logs.Count = 0 Then
                lstDecisaoGlobal.Items.Add("(Nenhuma decisão global registada)")
                Return
            End If

            ' Pré-carregar logins de todos os utilizadores afetados numa única query
            Dim userIds = logs.Select(Function(l) l.FK_Utilizador).ToList()
            Dim loginsMap = MfaLogService.GetLoginsUtilizadores(userIds)

            For Each lg As UtilizadorMfaLog In logs
                Dim icone As String = If(lg.Success, "✅", "❌")
                ' A user id with no matching login is shown as "?".
                Dim login As String = If(loginsMap.ContainsKey(lg.FK_Utilizador), loginsMap(lg.FK_Utilizador), "?")
                ' Produces, for example, "✅ 05/03/2024 14:30  [login]", with the notes and IP
                ' appended only when they are non-empty.
                Dim linha As String = $"{icone} {lg.LogDate:dd/MM/yyyy HH:mm}  [{login}]"
                If Not String.IsNullOrEmpty(lg.Notes) Then
                    linha &= $"  –  {lg.Notes}"
                End If
                If Not String.IsNullOrEmpty(lg.IpAddress) Then
                    linha &= $"  [IP: {lg.IpAddress}]"
                End If
                lstDecisaoGlobal.Items.Add(linha)
            Next
        Catch ex As Exception
            ' On failure the list shows the error text in place of any partial history.
            lstDecisaoGlobal.Items.Clear()
            lstDecisaoGlobal.Items.Add($"Erro ao carregar histórico: {ex.Message}")
        End Try
    End Sub

    ' ── ATUALIZA BOTÃO SELECIONAR TUDO ────────────────────────────────────
    Private Sub AtualizarCheckboxSelecionarTudo()
        ' Counts only the editable rows, and how many of those are checked.
        Try
            Dim totalLinhas As Integer = 0
            Dim totalMarcadas As Integer = 0

            For Each row As DataGridViewRow In dgvPerfis.Rows
                If row.IsNewRow Then Continue For
                If Not row.Cells(1).ReadOnly Then
                    totalLinhas += 1
                    If row.Cells(1).Value IsNot Nothing AndAlso CBool(row.Cells(1).Value) Then
                        totalMarcadas += 1
                    End If
                End If
            Next

        Catch ex As Exception
            ' Erro não crítico
        End Try
    End Sub

    ' ── EXPORTAR RELATÓRIO MFA PARA EXCEL ────────────────────────────────────
    Private Sub btnExportarExcel_Click(sender As Object, e As EventArgs) Handles btnExportarExcel.Click
        Try
            Dim bytes As Byte() = MfaExportService.ExportarUtilizadoresMfaExcel(_idAplicacao)
            ' A null or empty result shows an information message instead of starting a download.
            If bytes Is Nothing OrElse bytes.Length = 0 Then
                MyMsg.W("Não existem utilizadores com perfis nesta aplicação para exportar.", "Informação")
                Return
            End If
            ' The file name is fixed and does not depend on the application id.
            SendFile(bytes, "MFA_Utilizadores_GalmelioAlunos.xlsx", DownloadContentType.Excel)
        Catch ex As Exception
            MyMsg.W($"Erro ao exportar Excel: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub lblInstrucoes_Click(sender As Object, e As EventArgs) Handles lblInstrucoes.Click
    End Sub

End Class
