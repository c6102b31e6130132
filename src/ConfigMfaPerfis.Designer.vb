<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigMfaPerfis
    Inherits GalmelioMais.Core.Web.FormBase

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'You can modify it using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim dgvPerfis_colNomePerfil_defaultCellStyle As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Dim dgvPerfis_colMfaObrigatorio_defaultCellStyle As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Me.lblTitulo = New Gizmox.WebGUI.Forms.Label()
        Me.panelInstrucoes = New Gizmox.WebGUI.Forms.Panel()
        Me.lblInstrucoes = New Gizmox.WebGUI.Forms.Label()
        Me.chkSelecionarTudo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.dgvPerfis = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colNomePerfil = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colMfaObrigatorio = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.panelBotoes = New Gizmox.WebGUI.Forms.Panel()
        Me.lblTotal = New Gizmox.WebGUI.Forms.Label()
        Me.btnExportarExcel = New Gizmox.WebGUI.Forms.Button()
        Me.btnGravar = New Gizmox.WebGUI.Forms.Button()
        Me.grpDecisaoGlobal = New Gizmox.WebGUI.Forms.GroupBox()
        Me.lstDecisaoGlobal = New Gizmox.WebGUI.Forms.ListBox()
        Me.panelInstrucoes.SuspendLayout()
        CType(Me.dgvPerfis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelBotoes.SuspendLayout()
        Me.grpDecisaoGlobal.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitulo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.lblTitulo.Location = New System.Drawing.Point(10, 10)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(639, 30)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "⚙️ Configuração de MFA Obrigatório por Perfil"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panelInstrucoes
        '
        Me.panelInstrucoes.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.panelInstrucoes.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.panelInstrucoes.Controls.Add(Me.lblInstrucoes)
        Me.panelInstrucoes.Location = New System.Drawing.Point(10, 50)
        Me.panelInstrucoes.Name = "panelInstrucoes"
        Me.panelInstrucoes.Size = New System.Drawing.Size(643, 65)
        Me.panelInstrucoes.TabIndex = 1
        '
        'lblInstrucoes
        '
        Me.lblInstrucoes.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblInstrucoes.Location = New System.Drawing.Point(5, 5)
        Me.lblInstrucoes.Name = "lblInstrucoes"
        Me.lblInstrucoes.Size = New System.Drawing.Size(633, 54)
        Me.lblInstrucoes.TabIndex = 0
        Me.lblInstrucoes.Text = "💡 Assinale os perfis que requerem o uso de MFA no acesso à aplicação." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "✅ Perfis assinalados = MFA obrigatório  |  ⬜ Perfis desmarcados = MFA opc" &
    "ional"
        '
        'chkSelecionarTudo
        '
        Me.chkSelecionarTudo.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkSelecionarTudo.Location = New System.Drawing.Point(10, 118)
        Me.chkSelecionarTudo.Name = "chkSelecionarTudo"
        Me.chkSelecionarTudo.Size = New System.Drawing.Size(200, 20)
        Me.chkSelecionarTudo.TabIndex = 2
        Me.chkSelecionarTudo.Text = "Selecionar Tudo"
        '
        'dgvPerfis
        '
        Me.dgvPerfis.AllowUserToAddRows = False
        Me.dgvPerfis.AllowUserToDeleteRows = False
        Me.dgvPerfis.AllowUserToResizeRows = False
        Me.dgvPerfis.BackgroundColor = System.Drawing.Color.White
        Me.dgvPerfis.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colNomePerfil, Me.colMfaObrigatorio})
        Me.dgvPerfis.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.dgvPerfis.Location = New System.Drawing.Point(10, 142)
        Me.dgvPerfis.Name = "dgvPerfis"
        Me.dgvPerfis.RowHeadersVisible = False
        Me.dgvPerfis.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.dgvPerfis.Size = New System.Drawing.Size(643, 242)
        Me.dgvPerfis.TabIndex = 2
        Me.dgvPerfis.UseInternalPaging = False
        '
        'colNomePerfil
        '
        Me.colNomePerfil.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colNomePerfil.DefaultCellStyle = dgvPerfis_colNomePerfil_defaultCellStyle
        Me.colNomePerfil.HeaderText = "Nome do Perfil"
        Me.colNomePerfil.Name = "colNomePerfil"
        Me.colNomePerfil.ReadOnly = True
        '
        'colMfaObrigatorio
        '
        dgvPerfis_colMfaObrigatorio_defaultCellStyle.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        dgvPerfis_colMfaObrigatorio_defaultCellStyle.NullValue = False
        Me.colMfaObrigatorio.DefaultCellStyle = dgvPerfis_colMfaObrigatorio_defaultCellStyle
        Me.colMfaObrigatorio.HeaderText = "MFA Obrigatório"
        Me.colMfaObrigatorio.Name = "colMfaObrigatorio"
        Me.colMfaObrigatorio.Width = 150
        '
        'panelBotoes
        '
        Me.panelBotoes.Controls.Add(Me.lblTotal)
        Me.panelBotoes.Controls.Add(Me.btnExportarExcel)
        Me.panelBotoes.Controls.Add(Me.btnGravar)
        Me.panelBotoes.Location = New System.Drawing.Point(9, 397)
        Me.panelBotoes.Name = "panelBotoes"
        Me.panelBotoes.Size = New System.Drawing.Size(643, 40)
        Me.panelBotoes.TabIndex = 3
        '
        'lblTotal
        '
        Me.lblTotal.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblTotal.Location = New System.Drawing.Point(7, 14)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(248, 20)
        Me.lblTotal.TabIndex = 4
        Me.lblTotal.Text = "Total: 0 perfis | 0 com MFA obrigatório"
        '
        'btnExportarExcel
        '
        Me.btnExportarExcel.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.btnExportarExcel.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExportarExcel.ForeColor = System.Drawing.Color.White
        Me.btnExportarExcel.Location = New System.Drawing.Point(258, 5)
        Me.btnExportarExcel.Name = "btnExportarExcel"
        Me.btnExportarExcel.Size = New System.Drawing.Size(192, 30)
        Me.btnExportarExcel.TabIndex = 5
        Me.btnExportarExcel.Text = "Exportar relatório MFA"
        '
        'btnGravar
        '
        Me.btnGravar.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.btnGravar.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnGravar.ForeColor = System.Drawing.Color.White
        Me.btnGravar.Location = New System.Drawing.Point(453, 5)
        Me.btnGravar.Name = "btnGravar"
        Me.btnGravar.Size = New System.Drawing.Size(190, 30)
        Me.btnGravar.TabIndex = 0
        Me.btnGravar.Text = " Gravar Alterações"
        '
        'grpDecisaoGlobal
        '
        Me.grpDecisaoGlobal.Controls.Add(Me.lstDecisaoGlobal)
        Me.grpDecisaoGlobal.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpDecisaoGlobal.Location = New System.Drawing.Point(9, 445)
        Me.grpDecisaoGlobal.Name = "grpDecisaoGlobal"
        Me.grpDecisaoGlobal.Size = New System.Drawing.Size(643, 155)
        Me.grpDecisaoGlobal.TabIndex = 4
        Me.grpDecisaoGlobal.TabStop = False
        Me.grpDecisaoGlobal.Text = "📋 Histórico de Decisões Globais"
        '
        'lstDecisaoGlobal
        '
        Me.lstDecisaoGlobal.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.lstDecisaoGlobal.Location = New System.Drawing.Point(5, 20)
        Me.lstDecisaoGlobal.Name = "lstDecisaoGlobal"
        Me.lstDecisaoGlobal.Size = New System.Drawing.Size(628, 125)
        Me.lstDecisaoGlobal.TabIndex = 0
        '
        'ConfigMfaPerfis
        '
        Me.Controls.Add(Me.grpDecisaoGlobal)
        Me.Controls.Add(Me.panelBotoes)
        Me.Controls.Add(Me.dgvPerfis)
        Me.Controls.Add(Me.chkSelecionarTudo)
        Me.Controls.Add(Me.panelInstrucoes)
        Me.Controls.Add(Me.lblTitulo)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(666, 620)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuração MFA - Perfis Obrigatórios"
        Me.panelInstrucoes.ResumeLayout(False)
        CType(Me.dgvPerfis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelBotoes.ResumeLayout(False)
        Me.grpDecisaoGlobal.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblTitulo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents panelInstrucoes As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents lblInstrucoes As Gizmox.WebGUI.Forms.Label
    Friend WithEvents chkSelecionarTudo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents dgvPerfis As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colNomePerfil As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colMfaObrigatorio As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents panelBotoes As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btnExportarExcel As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnGravar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lblTotal As Gizmox.WebGUI.Forms.Label
    Friend WithEvents grpDecisaoGlobal As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents lstDecisaoGlobal As Gizmox.WebGUI.Forms.ListBox
End Class
