<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ValidateOTC

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblTitulo = New Gizmox.WebGUI.Forms.Label()
        Me.lblInstrucoes = New Gizmox.WebGUI.Forms.Label()
        Me.lblCodigo = New Gizmox.WebGUI.Forms.Label()
        Me.txtCodigo = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnValidar = New Gizmox.WebGUI.Forms.Button()
        Me.panelDica = New Gizmox.WebGUI.Forms.Panel()
        Me.lblDica = New Gizmox.WebGUI.Forms.Label()
        Me.btnEnviarEmail = New Gizmox.WebGUI.Forms.Button()
        Me.lblEmailStatus = New Gizmox.WebGUI.Forms.Label()
        Me.btnDocenteBypass = New Gizmox.WebGUI.Forms.Button()
        Me.panelDica.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitulo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.lblTitulo.Location = New System.Drawing.Point(10, 15)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(400, 25)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "🔐 Validar Código MFA"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblInstrucoes
        '
        Me.lblInstrucoes.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblInstrucoes.Location = New System.Drawing.Point(10, 50)
        Me.lblInstrucoes.Name = "lblInstrucoes"
        Me.lblInstrucoes.Size = New System.Drawing.Size(400, 30)
        Me.lblInstrucoes.TabIndex = 1
        Me.lblInstrucoes.Text = "Digite o código de 6 dígitos da sua aplicação de autenticação:"
        Me.lblInstrucoes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCodigo
        '
        Me.lblCodigo.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblCodigo.Location = New System.Drawing.Point(23, 95)
        Me.lblCodigo.Name = "lblCodigo"
        Me.lblCodigo.Size = New System.Drawing.Size(81, 20)
        Me.lblCodigo.TabIndex = 2
        Me.lblCodigo.Text = "Código MFA:"
        '
        'txtCodigo
        '
        Me.txtCodigo.Font = New System.Drawing.Font("Courier New", 16.0!, System.Drawing.FontStyle.Bold)
        Me.txtCodigo.Location = New System.Drawing.Point(145, 90)
        Me.txtCodigo.MaxLength = 6
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Size = New System.Drawing.Size(120, 25)
        Me.txtCodigo.TabIndex = 3
        Me.txtCodigo.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Center
        '
        'btnValidar
        '
        Me.btnValidar.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.btnValidar.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnValidar.ForeColor = System.Drawing.Color.White
        Me.btnValidar.Location = New System.Drawing.Point(290, 86)
        Me.btnValidar.Name = "btnValidar"
        Me.btnValidar.Size = New System.Drawing.Size(120, 30)
        Me.btnValidar.TabIndex = 4
        Me.btnValidar.Text = "Validar"
        '
        'panelDica
        '
        Me.panelDica.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.panelDica.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.panelDica.Controls.Add(Me.lblDica)
        Me.panelDica.Location = New System.Drawing.Point(10, 129)
        Me.panelDica.Name = "panelDica"
        Me.panelDica.Size = New System.Drawing.Size(411, 75)
        Me.panelDica.TabIndex = 5
        '
        'lblDica
        '
        Me.lblDica.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblDica.Location = New System.Drawing.Point(5, 5)
        Me.lblDica.Name = "lblDica"
        Me.lblDica.Size = New System.Drawing.Size(401, 60)
        Me.lblDica.TabIndex = 0
        Me.lblDica.Text = "💡 DICA:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "• Digite apenas números (6 dígitos)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "• Certifique-se que a hora do dispositivo está correta"
        '
        'btnEnviarEmail
        '
        Me.btnEnviarEmail.CustomStyle = "F"
        Me.btnEnviarEmail.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.btnEnviarEmail.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.btnEnviarEmail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(183, Byte), Integer))
        Me.btnEnviarEmail.Location = New System.Drawing.Point(10, 212)
        Me.btnEnviarEmail.Name = "btnEnviarEmail"
        Me.btnEnviarEmail.Size = New System.Drawing.Size(411, 28)
        Me.btnEnviarEmail.TabIndex = 6
        Me.btnEnviarEmail.Text = "📧 Sem acesso ao dispositivo? Enviar código por email"
        '
        'lblEmailStatus
        '
        Me.lblEmailStatus.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Italic)
        Me.lblEmailStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(167, Byte), Integer), CType(CType(69, Byte), Integer))
        Me.lblEmailStatus.Location = New System.Drawing.Point(10, 247)
        Me.lblEmailStatus.Name = "lblEmailStatus"
        Me.lblEmailStatus.Size = New System.Drawing.Size(395, 35)
        Me.lblEmailStatus.TabIndex = 7
        Me.lblEmailStatus.Visible = False
        '
        'btnDocenteBypass
        '
        Me.btnDocenteBypass.CustomStyle = "F"
        Me.btnDocenteBypass.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.btnDocenteBypass.Font = New System.Drawing.Font("Segoe UI", 8.5!)
        Me.btnDocenteBypass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(108, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.btnDocenteBypass.Location = New System.Drawing.Point(10, 289)
        Me.btnDocenteBypass.Name = "btnDocenteBypass"
        Me.btnDocenteBypass.Size = New System.Drawing.Size(411, 28)
        Me.btnDocenteBypass.TabIndex = 8
        Me.btnDocenteBypass.Text = "🎓 Avançar, sem MFA, só como professor"
        Me.btnDocenteBypass.Visible = False
        '
        'ValidateOTC
        '
        Me.Controls.Add(Me.btnDocenteBypass)
        Me.Controls.Add(Me.lblEmailStatus)
        Me.Controls.Add(Me.btnEnviarEmail)
        Me.Controls.Add(Me.panelDica)
        Me.Controls.Add(Me.btnValidar)
        Me.Controls.Add(Me.txtCodigo)
        Me.Controls.Add(Me.lblCodigo)
        Me.Controls.Add(Me.lblInstrucoes)
        Me.Controls.Add(Me.lblTitulo)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(431, 328)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterParent
        Me.Text = "Validação MFA"
        Me.panelDica.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblTitulo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents lblInstrucoes As Gizmox.WebGUI.Forms.Label
    Friend WithEvents lblCodigo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtCodigo As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnValidar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents panelDica As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents lblDica As Gizmox.WebGUI.Forms.Label
    Friend WithEvents btnEnviarEmail As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lblEmailStatus As Gizmox.WebGUI.Forms.Label
    Friend WithEvents btnDocenteBypass As Gizmox.WebGUI.Forms.Button

End Class
