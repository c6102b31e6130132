Imports GalmelioServices.GLOBAL_.MFA
Imports GalmelioMais.Core.Web
Imports System.Web.Security
Imports GalmelioServices

Partial Public Class ValidateOTC
    Inherits FormBase

#Region "Campos Privados"

    Private ReadOnly _mfaService As New MfaService()
    Private ReadOnly _onCodigoValidado As Action
    Private ReadOnly _onBypass As Action   ' opcional — só para docentes
    Private ReadOnly _secretKey As String
    Private ReadOnly _userIdentifier As String
    Private ReadOnly _idUtilizador As Integer
    Private ReadOnly _userIp As String
    Private ReadOnly _userAgent As String

    ' Controle de código por EMAIL (apenas para RECUPERAÇÃO quando sem acesso ao TOTP)
    Private _emailCodigo As String = Nothing
    Private _emailCodigoExpiry As DateTime = DateTime.MinValue
    Private _emailTentativas As Integer = 0
    Private Const _emailMaxTentativas As Integer = 3
    Private Const _emailMinutosValidade As Integer = 10

    ' Controle de modo: Email apenas OU TOTP + Email (fallback)
    Private ReadOnly _isEmailOnlyMode As Boolean ' Se True, só email. Se False, TOTP com fallback para email

#End Region

#Region "Construtor"

    ''' <summary>
    ''' Cria uma instância do formulário de validação MFA
    ''' </summary>
    ''' <param name="idUtilizador">ID do utilizador</param>
    ''' <param name="userIdentifier">Identificador do usuário (email ou ID)</param>
    ''' <param name="secretKey">Chave secreta MFA do usuário</param>
    ''' <param name="userIp">Endereço IP do usuário</param>
    ''' <param name="onCodigoValidado">Ação a executar após código validado com sucesso</param>
    ''' <param name="userAgent">User agent do navegador/app</param>
    ''' <param name="onBypass">Ação opcional para docentes (bypass)</param>
    Public Sub New(idUtilizador As Integer,
                   userIdentifier As String,
                   secretKey As String,
                   userIp As String,
                   onCodigoValidado As Action,
                   Optional userAgent As String = Nothing,
                   Optional onBypass As Action = Nothing)

        MyBase.New()

        ' Validações
        If idUtilizador <= 0 Then Throw New ArgumentException("ID do utilizador inválido", NameOf(idUtilizador))
        If String.IsNullOrWhiteSpace(userIdentifier) Then Throw New ArgumentNullException(NameOf(userIdentifier), "UserIdentifier é obrigatório")
        If String.IsNullOrWhiteSpace(userIp) Then Throw New ArgumentNullException(NameOf(userIp), "UserIp é obrigatório")
        If onCodigoValidado Is Nothing Then Throw New ArgumentNullException(NameOf(onCodigoValidado), "onCodigoValidado callback é obrigatório")

        InitializeComponent()

        _idUtilizador = idUtilizador
        _userIdentifier = userIdentifier
        _secretKey = If(secretKey, "")
        _isEmailOnlyMode = String.IsNullOrWhiteSpace(secretKey) ' Se não tem secretKey, é modo email-only
        _userIp = userIp
        _userAgent = userAgent
        _onCodigoValidado = onCodigoValidado
        _onBypass = onBypass

        ' Mostrar botão de bypass apenas se fornecida a ação (i.e. é docente)
        btnDocenteBypass.Visible = (onBypass IsNot Nothing)

    End Sub

#End Region

#Region "Métodos Públicos"

#Region "Email OTC"

    ''' <summary>
    ''' Envia código por email de emergência (quando utilizador não consegue usar app TOTP)
    ''' </summary>
    Public Sub EnviarCodigoPorEmail()
        Try
            If MfaCallBacks.OnSendEmail Is Nothing Then
                MyMsg.W("O envio de email não está configurado nesta aplicação.", "Não Disponível")
                Return
            End If

            ' Buscar email do utilizador via Membership
            Dim user As MembershipUser = GalmelioMembership.GetUser(_idUtilizador)
            Dim email As String = If(user IsNot Nothing, user.Email, Nothing)
            If String.IsNullOrWhiteSpace(email) Then
                MyMsg.W("Não existe email associado a este utilizador." & vbCrLf &
                        "Contacte o administrador.",
                        "Sem Email")
                Return
            End If

            ' Gerar código de 6 dígitos (independente do TOTP)
            Dim bytes(3) As Byte
            Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                rng.GetBytes(bytes)
            End Using
            _emailCodigo = (100000 + CInt(BitConverter.ToUInt32(bytes, 0) Mod 899999UI)).ToString()
            _emailCodigoExpiry = DateTime.Now.AddMinutes(_emailMinutosValidade)
            _emailTentativas = 0

            ' Construir e enviar email via delegate
            Dim assunto As String = "Código de verificação MFA – Galmelio"
            Dim corpo As String =
                $"O seu código de verificação MFA é: <b style=""font-size:1.4em;letter-spacing:4px"">{_emailCodigo}</b>" &
                $"<br/><br/>Este código é válido durante <b>{_emailMinutosValidade} minutos</b>." &
                "<br/><br/>Se não solicitou este código, ignore este email."

            Dim erroEnvio As String = MfaCallBacks.OnSendEmail.Invoke(email, assunto, corpo)
            If Not String.IsNullOrWhiteSpace(erroEnvio) Then
                _emailCodigo = Nothing
                MyMsg.W("Não foi possível enviar o email." & vbCrLf &
                        "Por favor use a aplicação de autenticação.",
                        "Erro ao Enviar")
                Return
            End If

            ' Mostrar feedback: qual email foi usado (mascarado)
            Dim emailMask As String = MascararEmail(email)
            lblEmailStatus.Text = $"✉️ Código enviado para {emailMask}. Válido por {_emailMinutosValidade} min."
            lblEmailStatus.Visible = True

            ' Alterar instrução para indicar que aceita TOTP ou email
            lblInstrucoes.Text = "Introduza o código de 6 dígitos da aplicação de autenticação ou do email:"
            btnEnviarEmail.Text = "Reenviar código por email"

        Catch ex As Exception
            MyMsg.W($"Erro ao enviar código: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Shared Function MascararEmail(email As String) As String
        If String.IsNullOrWhiteSpace(email) Then Return ""
        Dim partes = email.Split("@"c)
        If partes.Length <> 2 Then Return email
        Dim user = partes(0)
        Dim dom = partes(1)
        Dim userMask = If(user.Length > 2, $"{user(0)}***{user(user.Length - 1)}", New String("*"c, user.Length))
        Return $"{userMask}@{dom}"
    End Function

#End Region

    ''' <summary>
    ''' Valida o código MFA inserido pelo usuário
    ''' </summary>
    Public Sub ValidarCodigo()
        Try
            ' Obter código do textbox
            Dim codigo As String = txtCodigo.Text.Trim()

            ' Validar se o campo está vazio
            If String.IsNullOrEmpty(codigo) Then
                MyMsg.W("Por favor, introduza o código de 6 dígitos.", "Código Obrigatório")
                txtCodigo.Focus()
                Return
            End If

            ' Validar comprimento
            If codigo.Length <> 6 Then
                MyMsg.W($"O código deve ter exatamente 6 dígitos.{vbCrLf}Você introduziu {codigo.Length} dígito(s).", "Código Inválido")
                txtCodigo.Focus()
                Return
            End If

            ' Verificar se é código de EMAIL primeiro (se existe e não expirou)
            Dim emailCodigoValido = Not String.IsNullOrEmpty(_emailCodigo) AndAlso DateTime.Now < _emailCodigoExpiry

            If emailCodigoValido AndAlso codigo = _emailCodigo Then
                RegistarEFechar(True)
                Return
            End If

            ' Se não é código de email, tentar validar com TOTP
            Dim isValid As Boolean

            If _isEmailOnlyMode Then
                ' Modo email-only: não validar TOTP, apenas código email
                If Not emailCodigoValido Then
                    MyMsg.W("Não existe código de email ativo. Clique em 'Enviar código por email' primeiro.", "Aviso")
                    Return
                End If

                ' Código email incorreto
                _emailTentativas += 1
                If _emailTentativas >= _emailMaxTentativas Then
                    _emailCodigo = Nothing
                    lblEmailStatus.Text = "⚠️ Demasiadas tentativas. Solicite um novo código por email."
                End If
                RegistarEFechar(False)
                Return
            End If

            ' Modo TOTP com fallback email: tentar TOTP primeiro
            isValid = _mfaService.VerifyMfaCode(_secretKey, codigo, 30)

            If isValid Then
                RegistarEFechar(True)
                Return
            End If

            ' Se TOTP falhou, verificar se código de email foi tentado
            If emailCodigoValido Then
                ' Contar tentativa de email incorreto
                _emailTentativas += 1
                If _emailTentativas >= _emailMaxTentativas Then
                    _emailCodigo = Nothing
                    lblEmailStatus.Text = "⚠️ Demasiadas tentativas. Solicite um novo código por email."
                End If
            End If

            RegistarEFechar(False)

        Catch ex As Exception
            MyMsg.W($"Erro ao validar código: {ex.Message}", "Erro")
        End Try
    End Sub

    Private Sub RegistarEFechar(sucesso As Boolean)
        ' ── Registar tentativa MFA ──────────────────────────
        Try
            MfaLogService.LogLoginAttempt(_idUtilizador, sucesso, _userIp, _userAgent)
        Catch
            ' Falha silenciosa — não interromper o fluxo de login
        End Try

        If sucesso Then
            ' ── Código válido: fechar e avançar ─────────────
            Me.Close()
            _onCodigoValidado?.Invoke()

        Else
            ' ── Código inválido: alertar e limpar campo ─────
            MyMsg.W("❌ Código inválido!" & vbCrLf & vbCrLf &
                    "Verifique se:" & vbCrLf &
                    "• O código está correto" & vbCrLf &
                    If(Not String.IsNullOrEmpty(_emailCodigo),
                       "• O código de email não expirou",
                       "• A hora do dispositivo está sincronizada" & vbCrLf &
                       "• O código não expirou"),
                    "Erro")
            txtCodigo.Clear()
            txtCodigo.Focus()
        End If
    End Sub

    Public Sub LimparCodigo()
        txtCodigo.Clear()
        txtCodigo.Focus()
    End Sub

#End Region

#Region "Eventos do Formulário"

    Private Sub btnValidar_Click(sender As Object, e As EventArgs) Handles btnValidar.Click
        ValidarCodigo()
    End Sub

    Private Sub btnEnviarEmail_Click(sender As Object, e As EventArgs) _
            Handles btnEnviarEmail.Click
        EnviarCodigoPorEmail()
    End Sub

    Private Sub btnDocenteBypass_Click(sender As Object, e As EventArgs) _
            Handles btnDocenteBypass.Click
        Me.Close()
        _onBypass?.Invoke()   ' NULL-safe: só executa se definido
    End Sub

    Private Sub txtCodigo_KeyPress(sender As Object, e As Gizmox.WebGUI.Forms.KeyPressEventArgs) Handles txtCodigo.KeyPress
        ' Permitir apenas números e backspace
        If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtCodigo_EnterKeyDown(objSender As Object, objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtCodigo.EnterKeyDown
        ' Validar ao pressionar Enter
        ValidarCodigo()
    End Sub

    Private Sub txtCodigo_TextChanged(sender As Object, e As EventArgs) Handles txtCodigo.TextChanged
    End Sub

    Private Sub ValidateOTC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Form já é inicializado no construtor
    End Sub

#End Region

End Class
