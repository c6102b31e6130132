Imports System.Windows.Forms
Imports GalmelioDal.UtilizadoresOrmModel
Imports Xunit

Public Class MfaExcecaoAvisoTests
    Inherits DialogTest

    <Fact>
    Public Sub ShowsExpiryAndReason_CountsDownTenSecondsThenClosesAndConfirms()
        Dim expira = DateTime.Now.AddDays(3)
        Dim confirmado = False
        ' The exception record is built in memory, and the callback only records that it ran.
        Dim form = Open(New MfaExcecaoAviso(New UtilizadorMfaExcecao With {.DataExpiracao = expira, .Motivo = "Telemóvel avariado"},
                                            Sub() confirmado = True))
        Assert.Equal($"⏱  Válida até: {expira:dd/MM/yyyy HH:mm}", form.lblDetalheExpiracao.Text)
        Assert.Equal("📋  Motivo: Telemóvel avariado", form.lblDetalheMotivo.Text)

        Dim relogio = Stopwatch.StartNew()
        Click(form.btnTomeiConhecimento)
        Assert.False(form.btnTomeiConhecimento.Visible)
        Assert.Equal("A entrar em 10 segundos...", form.lblCountdown.Text)
        Dim vistos As New HashSet(Of String)
        ' Pumping messages on this thread lets the countdown's timer run. The 20-second cap ends
        ' the wait if the callback never comes.
        While Not confirmado AndAlso relogio.Elapsed.TotalSeconds < 20
            Application.DoEvents()
            vistos.Add(form.lblCountdown.Text)
            Threading.Thread.Sleep(20)
        End While

        Assert.True(confirmado)
        ' Ten one-second ticks plus room for timer lag. Polling every 20 ms is frequent enough to
        ' catch the last text, 1 segundos.
        Assert.InRange(relogio.Elapsed.TotalSeconds, 9.5, 15)
        Assert.Contains("A entrar em 1 segundos...", vistos)
        Assert.False(form.Visible)
    End Sub

End Class
