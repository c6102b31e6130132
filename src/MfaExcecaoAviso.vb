' Shows a notice with an MFA exception's expiry and reason, then, once the user acknowledges it,
' counts down before closing the form and running the confirmation callback. Load fills the labels
' and hides the countdown, the button click starts a one-second timer, and each tick decrements
' the shared countdown field.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports GalmelioDal.UtilizadoresOrmModel
Imports GalmelioMais.Core.Web

Public Class MfaExcecaoAviso
    Inherits FormBase

    Private ReadOnly _excecao As UtilizadorMfaExcecao
    Private ReadOnly _onConfirmado As Action
    ''' <summary>
    ''' Seconds remaining; with the 1000 ms interval, 10 makes the callback run on the tenth tick,
    ''' about ten seconds after the click.
    ''' </summary>
    Private _countdown As Integer = 10

    Public Sub New(excecao As UtilizadorMfaExcecao, onConfirmado As Action)
        InitializeComponent()
        _excecao = excecao
        _onConfirmado = onConfirmado
    End Sub

    Private Sub MfaExcecaoAviso_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _excecao IsNot Nothing Then
            lblDetalheExpiracao.Text = $"⏱  Válida até: {_excecao.DataExpiracao:dd/MM/yyyy HH:mm}"

            Dim textoMotivo = If(String.IsNullOrWhiteSpace(_excecao.Motivo), "(sem motivo indicado)", _excecao.Motivo)
            lblDetalheMotivo.Text = $"📋  Motivo: {textoMotivo}"
        End If

        ' Esconder countdown por defeito
        lblCountdown.Visible = False
    End Sub

    Private Sub btnTomeiConhecimento_Click(sender As Object, e As EventArgs) Handles btnTomeiConhecimento.Click
        ' Esconder botão, mostrar countdown
        btnTomeiConhecimento.Visible = False
        lblCountdown.Text = $"A entrar em {_countdown} segundos..."
        lblCountdown.Visible = True

        timerContagem.Interval = 1000
        timerContagem.Start()
    End Sub

    Private Sub timerContagem_Tick(sender As Object, e As EventArgs) Handles timerContagem.Tick
        _countdown -= 1

        ' Stopping the timer first keeps later ticks from closing again or re-invoking the
        ' callback, which runs after Close.
        If _countdown <= 0 Then
            timerContagem.Stop()
            Me.Close()
            _onConfirmado?.Invoke()
        Else
            lblCountdown.Text = $"A entrar em {_countdown} segundos..."
        End If
    End Sub
End Class
