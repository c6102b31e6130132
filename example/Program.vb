Imports System.IO
Imports System.Net.Mail
Imports System.Windows.Forms
Imports GalmelioServices
Imports GalmelioServices.GLOBAL_.MFA
Imports MfaGUILibrary

''' <summary>
''' The example host: it does the larger application's part for the MFA dialogs. It sends the
''' e-mails into the pickup folder "mail" beneath the current directory and opens the dialog
''' that its arguments name; the callbacks print what happened.
''' </summary>
Module Program

    ''' <summary>
    ''' Written to standard error whenever Main gets fewer than two arguments or a first argument
    ''' that Abrir does not handle.
    ''' </summary>
    Private Const Uso As String = "uso: setup <userId> | validate <userId> [docente] | manage <userId> <own|admin|both> | config <applicationId> | aviso <userId>"
    Private Const Ip As String = "127.0.0.1"
    Private Const Admin As String = "admin"
    ''' <summary>
    ''' Evaluated once, when the module first loads, from the current directory at that moment;
    ''' EnviarEmail creates the folder on each send if it is missing.
    ''' </summary>
    Private ReadOnly PastaCorreio As String = Path.Combine(Environment.CurrentDirectory, "mail")

    Function Main(args As String()) As Integer
        ' The e-mail callback is set before any dialog is built, so every form that Abrir creates
        ' already finds it in place.
        MfaCallBacks.OnSendEmail = AddressOf EnviarEmail
        ' A missing argument skips Abrir, and Abrir gives Nothing for an unknown verb; both paths
        ' print the usage text and end with exit code 2.
        Dim form = If(args.Length >= 2, Abrir(args), Nothing)
        If form Is Nothing Then
            Console.Error.WriteLine(Uso)
            Return 2
        End If
        ' Blocks until the form closes, so the exit code 0 is returned only after the dialog is
        ' gone.
        Application.Run(form)
        Return 0
    End Function

    Private Function Abrir(args As String()) As Form
        Dim id = CInt(args(1))
        ' For "config" the number is an application id, not a user id, so it is handled before the
        ' user lookup below.
        If args(0) = "config" Then
            Dim config As New ConfigMfaPerfis(Admin, Ip)
            config.Populate(id)
            Return config
        End If

        Dim user = GalmelioMembership.GetUser(id)
        If user Is Nothing Then Throw New ArgumentException($"Utilizador {id} não existe")
        Select Case args(0)
            Case "setup"
                ' The result callback tells the two methods apart by the key: an empty SecretKey
                ' means the e-mail method was chosen.
                Dim setup As New SetupMFA(id, user.UserName, user.UserName, Ip, "Galmelio",
                                          Sub(r) Console.WriteLine(If(r.SecretKey = "", "MFA por e-mail ativado", "MFA por aplicação ativado")),
                                          Sub() Console.WriteLine("Configuração cancelada"), user.Email)
                ' The setup is generated before the form is returned, so it is ready before
                ' Application.Run shows it.
                setup.GerarMfaSetup()
                Return setup
            Case "validate"
                Dim onBypass As Action = Nothing
                ' onBypass stays Nothing unless the third argument is exactly "docente".
                If args.Length > 2 AndAlso args(2) = "docente" Then onBypass = Sub() Console.WriteLine("Entrada de docente sem MFA")
                ' The null-conditional gives Nothing as the key when the user has no MFA record.
                Return New ValidateOTC(id, user.UserName, MfaDataService.GetMfaInfo(id)?.SecretKey, Ip,
                                       Sub() Console.WriteLine("Código validado"), "Example", onBypass)
            Case "manage"
                ' The two flags follow from papel: "own" gives True, False; "admin" gives False,
                ' True; "both" gives True, True. Any other word, such as "x", also gives True,
                ' True.
                Dim papel = If(args.Length > 2, args(2), "own")
                Return New ManageMFA(id, user.UserName, If(papel = "admin", Admin, user.UserName), Ip,
                                     papel <> "admin", papel <> "own")
            Case "aviso"
                ' ObterExcecao gives Nothing for a user who never had an exception, and that
                ' Nothing is passed on as it is.
                Return New MfaExcecaoAviso(MfaExcecaoService.ObterExcecao(id), Sub() Console.WriteLine("Aviso confirmado"))
        End Select
        Return Nothing
    End Function

    ''' <summary>Returns the error text when the e-mail fails, Nothing when it was sent.</summary>
    Private Function EnviarEmail(destinatario As String, assunto As String, corpo As String) As String
        ' Failures are reported through the return value rather than thrown.
        Try
            Directory.CreateDirectory(PastaCorreio)
            ' SpecifiedPickupDirectory makes Send write each message as a file in PastaCorreio
            ' instead of contacting a server.
            Using smtp As New SmtpClient() With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory,
                                                 .PickupDirectoryLocation = PastaCorreio},
                  mensagem As New MailMessage("mfa@galmelio.example", destinatario, assunto, corpo) With {.IsBodyHtml = True}
                smtp.Send(mensagem)
            End Using
            Console.WriteLine($"E-mail para {destinatario} em {PastaCorreio}")
            Return Nothing
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Module
