Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports System.Drawing
Imports GalmelioMais.Core.Web

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ManageMFA
    Inherits FormBase

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.grpStatus = New Gizmox.WebGUI.Forms.GroupBox()
        Me.lblLastUsed = New Gizmox.WebGUI.Forms.Label()
        Me.lblActivatedAt = New Gizmox.WebGUI.Forms.Label()
        Me.lblStatusText = New Gizmox.WebGUI.Forms.Label()
        Me.lblStatusIcon = New Gizmox.WebGUI.Forms.Label()
        Me.grpActions = New Gizmox.WebGUI.Forms.GroupBox()
        Me.btnDesativar = New Gizmox.WebGUI.Forms.Button()
        Me.btnAtivar = New Gizmox.WebGUI.Forms.Button()
        Me.grpExcecao = New Gizmox.WebGUI.Forms.GroupBox()
        Me.lblExcecaoEstado = New Gizmox.WebGUI.Forms.Label()
        Me.lblExcecaoExpiracao = New Gizmox.WebGUI.Forms.Label()
        Me.dtpExcecaoExpiracao = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.lblExcecaoMotivo = New Gizmox.WebGUI.Forms.Label()
        Me.txtExcecaoMotivo = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnConcederExcecao = New Gizmox.WebGUI.Forms.Button()
        Me.btnRevogarExcecao = New Gizmox.WebGUI.Forms.Button()
        Me.grpLogs = New Gizmox.WebGUI.Forms.GroupBox()
        Me.btnAtualizar = New Gizmox.WebGUI.Forms.Button()
        Me.lblAlertaSeguranca = New Gizmox.WebGUI.Forms.Label()
        Me.lstLogs = New Gizmox.WebGUI.Forms.ListBox()
        Me.grpStatus.SuspendLayout()
        Me.grpActions.SuspendLayout()
        Me.grpExcecao.SuspendLayout()
        Me.grpLogs.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpStatus
        '
        Me.grpStatus.Controls.Add(Me.lblLastUsed)
        Me.grpStatus.Controls.Add(Me.lblActivatedAt)
        Me.grpStatus.Controls.Add(Me.lblStatusText)
        Me.grpStatus.Controls.Add(Me.lblStatusIcon)
        Me.grpStatus.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpStatus.Location = New System.Drawing.Point(12, 12)
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.Size = New System.Drawing.Size(560, 120)
        Me.grpStatus.TabIndex = 0
        Me.grpStatus.TabStop = False
        Me.grpStatus.Text = "Estado do MFA"
        '
        'lblLastUsed
        '
        Me.lblLastUsed.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblLastUsed.Location = New System.Drawing.Point(76, 90)
        Me.lblLastUsed.Name = "lblLastUsed"
        Me.lblLastUsed.Size = New System.Drawing.Size(470, 20)
        Me.lblLastUsed.TabIndex = 3
        '
        'lblActivatedAt
        '
        Me.lblActivatedAt.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblActivatedAt.Location = New System.Drawing.Point(76, 70)
        Me.lblActivatedAt.Name = "lblActivatedAt"
        Me.lblActivatedAt.Size = New System.Drawing.Size(470, 20)
        Me.lblActivatedAt.TabIndex = 2
        '
        'lblStatusText
        '
        Me.lblStatusText.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblStatusText.Location = New System.Drawing.Point(75, 40)
        Me.lblStatusText.Name = "lblStatusText"
        Me.lblStatusText.Size = New System.Drawing.Size(470, 25)
        Me.lblStatusText.TabIndex = 1
        Me.lblStatusText.Text = "MFA Desativado"
        '
        'lblStatusIcon
        '
        Me.lblStatusIcon.Font = New System.Drawing.Font("Segoe UI", 24.0!, System.Drawing.FontStyle.Bold)
        Me.lblStatusIcon.Location = New System.Drawing.Point(15, 30)
        Me.lblStatusIcon.Name = "lblStatusIcon"
        Me.lblStatusIcon.Size = New System.Drawing.Size(50, 40)
        Me.lblStatusIcon.TabIndex = 0
        Me.lblStatusIcon.Text = "❌"
        '
        'grpActions
        '
        Me.grpActions.Controls.Add(Me.btnDesativar)
        Me.grpActions.Controls.Add(Me.btnAtivar)
        Me.grpActions.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpActions.Location = New System.Drawing.Point(12, 138)
        Me.grpActions.Name = "grpActions"
        Me.grpActions.Size = New System.Drawing.Size(560, 70)
        Me.grpActions.TabIndex = 1
        Me.grpActions.TabStop = False
        Me.grpActions.Text = "Ações"
        '
        'btnDesativar
        '
        Me.btnDesativar.Location = New System.Drawing.Point(280, 25)
        Me.btnDesativar.Name = "btnDesativar"
        Me.btnDesativar.Size = New System.Drawing.Size(250, 30)
        Me.btnDesativar.TabIndex = 1
        Me.btnDesativar.Text = "🔓 Desativar MFA"
        '
        'btnAtivar
        '
        Me.btnAtivar.Location = New System.Drawing.Point(15, 25)
        Me.btnAtivar.Name = "btnAtivar"
        Me.btnAtivar.Size = New System.Drawing.Size(250, 30)
        Me.btnAtivar.TabIndex = 0
        Me.btnAtivar.Text = "🔒 Ativar MFA"
        '
        'grpExcecao
        '
        Me.grpExcecao.Controls.Add(Me.lblExcecaoEstado)
        Me.grpExcecao.Controls.Add(Me.lblExcecaoExpiracao)
        Me.grpExcecao.Controls.Add(Me.dtpExcecaoExpiracao)
        Me.grpExcecao.Controls.Add(Me.lblExcecaoMotivo)
        Me.grpExcecao.Controls.Add(Me.txtExcecaoMotivo)
        Me.grpExcecao.Controls.Add(Me.btnConcederExcecao)
        Me.grpExcecao.Controls.Add(Me.btnRevogarExcecao)
        Me.grpExcecao.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpExcecao.Location = New System.Drawing.Point(12, 214)
        Me.grpExcecao.Name = "grpExcecao"
        Me.grpExcecao.Size = New System.Drawing.Size(560, 145)
        Me.grpExcecao.TabIndex = 3
        Me.grpExcecao.TabStop = False
        Me.grpExcecao.Text = "⏱️ Exceção Temporária de MFA"
        Me.grpExcecao.Visible = False
        '
        'lblExcecaoEstado
        '
        Me.lblExcecaoEstado.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblExcecaoEstado.Location = New System.Drawing.Point(15, 22)
        Me.lblExcecaoEstado.Name = "lblExcecaoEstado"
        Me.lblExcecaoEstado.Size = New System.Drawing.Size(530, 20)
        Me.lblExcecaoEstado.TabIndex = 0
        Me.lblExcecaoEstado.Text = "Sem exceção ativa"
        '
        'lblExcecaoExpiracao
        '
        Me.lblExcecaoExpiracao.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblExcecaoExpiracao.Location = New System.Drawing.Point(15, 50)
        Me.lblExcecaoExpiracao.Name = "lblExcecaoExpiracao"
        Me.lblExcecaoExpiracao.Size = New System.Drawing.Size(130, 22)
        Me.lblExcecaoExpiracao.TabIndex = 1
        Me.lblExcecaoExpiracao.Text = "Válida até:"
        '
        'dtpExcecaoExpiracao
        '
        Me.dtpExcecaoExpiracao.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.dtpExcecaoExpiracao.CustomFormat = "dd/MM/yyyy HH:mm"
        Me.dtpExcecaoExpiracao.Location = New System.Drawing.Point(150, 47)
        Me.dtpExcecaoExpiracao.Name = "dtpExcecaoExpiracao"
        Me.dtpExcecaoExpiracao.Size = New System.Drawing.Size(180, 22)
        Me.dtpExcecaoExpiracao.TabIndex = 2
        Me.dtpExcecaoExpiracao.Value = System.DateTime.Now.AddDays(1)
        '
        'lblExcecaoMotivo
        '
        Me.lblExcecaoMotivo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblExcecaoMotivo.Location = New System.Drawing.Point(15, 80)
        Me.lblExcecaoMotivo.Name = "lblExcecaoMotivo"
        Me.lblExcecaoMotivo.Size = New System.Drawing.Size(130, 22)
        Me.lblExcecaoMotivo.TabIndex = 3
        Me.lblExcecaoMotivo.Text = "Motivo:"
        '
        'txtExcecaoMotivo
        '
        Me.txtExcecaoMotivo.Location = New System.Drawing.Point(150, 77)
        Me.txtExcecaoMotivo.Name = "txtExcecaoMotivo"
        Me.txtExcecaoMotivo.Size = New System.Drawing.Size(395, 22)
        Me.txtExcecaoMotivo.TabIndex = 4
        '
        'btnConcederExcecao
        '
        Me.btnConcederExcecao.Location = New System.Drawing.Point(15, 110)
        Me.btnConcederExcecao.Name = "btnConcederExcecao"
        Me.btnConcederExcecao.Size = New System.Drawing.Size(250, 28)
        Me.btnConcederExcecao.TabIndex = 5
        Me.btnConcederExcecao.Text = "✅ Conceder Exceção"
        '
        'btnRevogarExcecao
        '
        Me.btnRevogarExcecao.Location = New System.Drawing.Point(295, 110)
        Me.btnRevogarExcecao.Name = "btnRevogarExcecao"
        Me.btnRevogarExcecao.Size = New System.Drawing.Size(250, 28)
        Me.btnRevogarExcecao.TabIndex = 6
        Me.btnRevogarExcecao.Text = "🚫 Revogar Exceção"
        Me.btnRevogarExcecao.Enabled = False
        '
        'grpLogs
        '
        Me.grpLogs.Controls.Add(Me.btnAtualizar)
        Me.grpLogs.Controls.Add(Me.lblAlertaSeguranca)
        Me.grpLogs.Controls.Add(Me.lstLogs)
        Me.grpLogs.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpLogs.Location = New System.Drawing.Point(12, 365)
        Me.grpLogs.Name = "grpLogs"
        Me.grpLogs.Size = New System.Drawing.Size(560, 250)
        Me.grpLogs.TabIndex = 2
        Me.grpLogs.TabStop = False
        Me.grpLogs.Text = "Histórico de Atividade"
        '
        'btnAtualizar
        '
        Me.btnAtualizar.Location = New System.Drawing.Point(445, 220)
        Me.btnAtualizar.Name = "btnAtualizar"
        Me.btnAtualizar.Size = New System.Drawing.Size(100, 23)
        Me.btnAtualizar.TabIndex = 2
        Me.btnAtualizar.Text = "Atualizar"
        '
        'lblAlertaSeguranca
        '
        Me.lblAlertaSeguranca.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblAlertaSeguranca.ForeColor = System.Drawing.Color.Red
        Me.lblAlertaSeguranca.Location = New System.Drawing.Point(15, 25)
        Me.lblAlertaSeguranca.Name = "lblAlertaSeguranca"
        Me.lblAlertaSeguranca.Size = New System.Drawing.Size(530, 20)
        Me.lblAlertaSeguranca.TabIndex = 1
        '
        'lstLogs
        '
        Me.lstLogs.Location = New System.Drawing.Point(15, 55)
        Me.lstLogs.Name = "lstLogs"
        Me.lstLogs.Size = New System.Drawing.Size(530, 160)
        Me.lstLogs.TabIndex = 0
        '
        'ManageMFA
        '
        Me.Controls.Add(Me.grpExcecao)
        Me.Controls.Add(Me.grpLogs)
        Me.Controls.Add(Me.grpActions)
        Me.Controls.Add(Me.grpStatus)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(584, 630)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterParent
        Me.Text = "Gestão de MFA"
        Me.grpStatus.ResumeLayout(False)
        Me.grpActions.ResumeLayout(False)
        Me.grpExcecao.ResumeLayout(False)
        Me.grpLogs.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpStatus As GroupBox
    Friend WithEvents lblLastUsed As Label
    Friend WithEvents lblActivatedAt As Label
    Friend WithEvents lblStatusText As Label
    Friend WithEvents lblStatusIcon As Label
    Friend WithEvents grpActions As GroupBox
    Friend WithEvents btnDesativar As Button
    Friend WithEvents btnAtivar As Button
    Friend WithEvents grpExcecao As GroupBox
    Friend WithEvents lblExcecaoEstado As Label
    Friend WithEvents lblExcecaoExpiracao As Label
    Friend WithEvents dtpExcecaoExpiracao As DateTimePicker
    Friend WithEvents lblExcecaoMotivo As Label
    Friend WithEvents txtExcecaoMotivo As TextBox
    Friend WithEvents btnConcederExcecao As Button
    Friend WithEvents btnRevogarExcecao As Button
    Friend WithEvents grpLogs As GroupBox
    Friend WithEvents btnAtualizar As Button
    Friend WithEvents lblAlertaSeguranca As Label
    Friend WithEvents lstLogs As ListBox
End Class
