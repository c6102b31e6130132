<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupMFA
    Inherits GalmelioMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupMFA))
        Me.lblTitulo = New Gizmox.WebGUI.Forms.Label()
        Me.panelEscolhaMetodo = New Gizmox.WebGUI.Forms.Panel()
        Me.rbApp = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbEmail = New Gizmox.WebGUI.Forms.RadioButton()
        Me.pictureBoxQR = New Gizmox.WebGUI.Forms.PictureBox()
        Me.lblSecretKey = New Gizmox.WebGUI.Forms.Label()
        Me.txtSecretKey = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnCopiarSecretKey = New Gizmox.WebGUI.Forms.Button()
        Me.panelValidacao = New Gizmox.WebGUI.Forms.Panel()
        Me.lblInstrucaoValidacao = New Gizmox.WebGUI.Forms.Label()
        Me.lblCodigoValidacao = New Gizmox.WebGUI.Forms.Label()
        Me.txtCodigoValidacao = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnValidarCodigo = New Gizmox.WebGUI.Forms.Button()
        Me.btnEnviarCodigoEmail = New Gizmox.WebGUI.Forms.Button()
        Me.lblEmailStatus = New Gizmox.WebGUI.Forms.Label()
        Me.panelInstrucoes = New Gizmox.WebGUI.Forms.Panel()
        Me.lblInstrucoes = New Gizmox.WebGUI.Forms.Label()
        CType(Me.pictureBoxQR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelEscolhaMetodo.SuspendLayout()
        Me.panelValidacao.SuspendLayout()
        Me.panelInstrucoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitulo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.lblTitulo.Location = New System.Drawing.Point(10, 5)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(449, 25)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "🔐 Configurar Multi-Factor Authentication"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'panelEscolhaMetodo
        '
        Me.panelEscolhaMetodo.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.panelEscolhaMetodo.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.panelEscolhaMetodo.Controls.Add(Me.rbApp)
        Me.panelEscolhaMetodo.Controls.Add(Me.rbEmail)
        Me.panelEscolhaMetodo.Location = New System.Drawing.Point(10, 35)
        Me.panelEscolhaMetodo.Name = "panelEscolhaMetodo"
        Me.panelEscolhaMetodo.Size = New System.Drawing.Size(452, 52)
        Me.panelEscolhaMetodo.TabIndex = 7
        '
        'rbApp
        '
        Me.rbApp.Checked = True
        Me.rbApp.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.rbApp.Location = New System.Drawing.Point(30, 14)
        Me.rbApp.Name = "rbApp"
        Me.rbApp.Size = New System.Drawing.Size(180, 22)
        Me.rbApp.TabIndex = 0
        Me.rbApp.TabStop = True
        Me.rbApp.Text = "📱 Usar aplicação (Google/MS)"
        '
        'rbEmail
        '
        Me.rbEmail.Font = New System.Drawing.Font("Segoe UI", 9.5!)
        Me.rbEmail.Location = New System.Drawing.Point(240, 14)
        Me.rbEmail.Name = "rbEmail"
        Me.rbEmail.Size = New System.Drawing.Size(190, 22)
        Me.rbEmail.TabIndex = 1
        Me.rbEmail.Text = "📧 Receber código por e-mail"
        '
        'pictureBoxQR
        '
        Me.pictureBoxQR.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.pictureBoxQR.Location = New System.Drawing.Point(134, 97)
        Me.pictureBoxQR.Name = "pictureBoxQR"
        Me.pictureBoxQR.Size = New System.Drawing.Size(185, 185)
        Me.pictureBoxQR.SizeMode = Gizmox.WebGUI.Forms.PictureBoxSizeMode.StretchImage
        Me.pictureBoxQR.TabIndex = 1
        Me.pictureBoxQR.TabStop = False
        '
        'lblSecretKey
        '
        Me.lblSecretKey.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSecretKey.Location = New System.Drawing.Point(10, 291)
        Me.lblSecretKey.Name = "lblSecretKey"
        Me.lblSecretKey.Size = New System.Drawing.Size(449, 20)
        Me.lblSecretKey.TabIndex = 2
        Me.lblSecretKey.Text = "Secret Key (guarde num local seguro):"
        '
        'txtSecretKey
        '
        Me.txtSecretKey.Font = New System.Drawing.Font("Courier New", 10.0!)
        Me.txtSecretKey.Location = New System.Drawing.Point(10, 312)
        Me.txtSecretKey.Name = "txtSecretKey"
        Me.txtSecretKey.ReadOnly = True
        Me.txtSecretKey.Size = New System.Drawing.Size(342, 25)
        Me.txtSecretKey.TabIndex = 3
        '
        'btnCopiarSecretKey
        '
        Me.btnCopiarSecretKey.Enabled = False
        Me.btnCopiarSecretKey.Location = New System.Drawing.Point(369, 310)
        Me.btnCopiarSecretKey.Name = "btnCopiarSecretKey"
        Me.btnCopiarSecretKey.Size = New System.Drawing.Size(90, 30)
        Me.btnCopiarSecretKey.TabIndex = 4
        Me.btnCopiarSecretKey.Text = "📋 Copiar"
        '
        'panelValidacao
        '
        Me.panelValidacao.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.panelValidacao.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.panelValidacao.Controls.Add(Me.btnEnviarCodigoEmail)
        Me.panelValidacao.Controls.Add(Me.lblEmailStatus)
        Me.panelValidacao.Controls.Add(Me.lblInstrucaoValidacao)
        Me.panelValidacao.Controls.Add(Me.lblCodigoValidacao)
        Me.panelValidacao.Controls.Add(Me.txtCodigoValidacao)
        Me.panelValidacao.Controls.Add(Me.btnValidarCodigo)
        Me.panelValidacao.Location = New System.Drawing.Point(10, 343)
        Me.panelValidacao.Name = "panelValidacao"
        Me.panelValidacao.Size = New System.Drawing.Size(452, 125)
        Me.panelValidacao.TabIndex = 5
        '
        'btnEnviarCodigoEmail
        '
        Me.btnEnviarCodigoEmail.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(123, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnEnviarCodigoEmail.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnEnviarCodigoEmail.ForeColor = System.Drawing.Color.White
        Me.btnEnviarCodigoEmail.Location = New System.Drawing.Point(126, 6)
        Me.btnEnviarCodigoEmail.Name = "btnEnviarCodigoEmail"
        Me.btnEnviarCodigoEmail.Size = New System.Drawing.Size(200, 30)
        Me.btnEnviarCodigoEmail.TabIndex = 4
        Me.btnEnviarCodigoEmail.Text = "📧 Enviar código por e-mail"
        Me.btnEnviarCodigoEmail.Visible = False
        '
        'lblEmailStatus
        '
        Me.lblEmailStatus.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Italic)
        Me.lblEmailStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.lblEmailStatus.Location = New System.Drawing.Point(10, 40)
        Me.lblEmailStatus.Name = "lblEmailStatus"
        Me.lblEmailStatus.Size = New System.Drawing.Size(438, 18)
        Me.lblEmailStatus.TabIndex = 5
        Me.lblEmailStatus.Text = ""
        Me.lblEmailStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEmailStatus.Visible = False
        '
        'lblInstrucaoValidacao
        '
        Me.lblInstrucaoValidacao.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstrucaoValidacao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblInstrucaoValidacao.Location = New System.Drawing.Point(10, 6)
        Me.lblInstrucaoValidacao.Name = "lblInstrucaoValidacao"
        Me.lblInstrucaoValidacao.Size = New System.Drawing.Size(438, 35)
        Me.lblInstrucaoValidacao.TabIndex = 0
        Me.lblInstrucaoValidacao.Text = "✅ CONFIRME que leu o QR code na sua aplicação de autenticação" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Digite o código de 6 dígito" & _
    "s que aparece na aplicação:"
        '
        'lblCodigoValidacao
        '
        Me.lblCodigoValidacao.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblCodigoValidacao.Location = New System.Drawing.Point(10, 45)
        Me.lblCodigoValidacao.Name = "lblCodigoValidacao"
        Me.lblCodigoValidacao.Size = New System.Drawing.Size(79, 20)
        Me.lblCodigoValidacao.TabIndex = 1
        Me.lblCodigoValidacao.Text = "Código MFA:"
        Me.lblCodigoValidacao.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCodigoValidacao
        '
        Me.txtCodigoValidacao.Font = New System.Drawing.Font("Courier New", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtCodigoValidacao.Location = New System.Drawing.Point(167, 43)
        Me.txtCodigoValidacao.MaxLength = 6
        Me.txtCodigoValidacao.Name = "txtCodigoValidacao"
        Me.txtCodigoValidacao.Size = New System.Drawing.Size(120, 25)
        Me.txtCodigoValidacao.TabIndex = 2
        Me.txtCodigoValidacao.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Center
        '
        'btnValidarCodigo
        '
        Me.btnValidarCodigo.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.btnValidarCodigo.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnValidarCodigo.ForeColor = System.Drawing.Color.White
        Me.btnValidarCodigo.Location = New System.Drawing.Point(145, 74)
        Me.btnValidarCodigo.Name = "btnValidarCodigo"
        Me.btnValidarCodigo.Size = New System.Drawing.Size(163, 30)
        Me.btnValidarCodigo.TabIndex = 3
        Me.btnValidarCodigo.Text = "Confirmar e Validar"
        '
        'panelInstrucoes
        '
        Me.panelInstrucoes.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panelInstrucoes.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.panelInstrucoes.Controls.Add(Me.lblInstrucoes)
        Me.panelInstrucoes.Location = New System.Drawing.Point(10, 462)
        Me.panelInstrucoes.Name = "panelInstrucoes"
        Me.panelInstrucoes.Size = New System.Drawing.Size(452, 91)
        Me.panelInstrucoes.TabIndex = 6
        '
        'lblInstrucoes
        '
        Me.lblInstrucoes.Font = New System.Drawing.Font("Segoe UI", 7.0!)
        Me.lblInstrucoes.Location = New System.Drawing.Point(5, 2)
        Me.lblInstrucoes.Name = "lblInstrucoes"
        Me.lblInstrucoes.Size = New System.Drawing.Size(437, 87)
        Me.lblInstrucoes.TabIndex = 0
        Me.lblInstrucoes.Text = resources.GetString("lblInstrucoes.Text")
        '
        'SetupMFA
        '
        Me.Controls.Add(Me.panelInstrucoes)
        Me.Controls.Add(Me.panelValidacao)
        Me.Controls.Add(Me.btnCopiarSecretKey)
        Me.Controls.Add(Me.txtSecretKey)
        Me.Controls.Add(Me.lblSecretKey)
        Me.Controls.Add(Me.pictureBoxQR)
        Me.Controls.Add(Me.panelEscolhaMetodo)
        Me.Controls.Add(Me.lblTitulo)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(471, 558)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterParent
        Me.Text = "Configurar MFA"
        CType(Me.pictureBoxQR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelEscolhaMetodo.ResumeLayout(False)
        Me.panelValidacao.ResumeLayout(False)
        Me.panelInstrucoes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblTitulo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents panelEscolhaMetodo As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents rbApp As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbEmail As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents pictureBoxQR As Gizmox.WebGUI.Forms.PictureBox
    Friend WithEvents lblSecretKey As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtSecretKey As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnCopiarSecretKey As Gizmox.WebGUI.Forms.Button
    Friend WithEvents panelValidacao As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btnEnviarCodigoEmail As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lblEmailStatus As Gizmox.WebGUI.Forms.Label
    Friend WithEvents lblInstrucaoValidacao As Gizmox.WebGUI.Forms.Label
    Friend WithEvents lblCodigoValidacao As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtCodigoValidacao As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnValidarCodigo As Gizmox.WebGUI.Forms.Button
    Friend WithEvents panelInstrucoes As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents lblInstrucoes As Gizmox.WebGUI.Forms.Label
End Class
