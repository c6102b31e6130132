Imports GalmelioDal.UtilizadoresOrmModel

Namespace GalmelioServices.GLOBAL_.MFA

    ''' <summary>
    ''' Temporary exceptions, during which a user enters without MFA.
    ''' </summary>
    Public NotInheritable Class MfaExcecaoService

        ''' <summary>The user's latest exception; a revoked one carries DeletedOn.</summary>
        Public Shared Function ObterExcecao(idUtilizador As Integer) As UtilizadorMfaExcecao
            ' The newest row by id is returned whether or not it has expired or been revoked, so
            ' callers check DataExpiracao and DeletedOn; Nothing when the user has none.
            Return Db.Query("SELECT * FROM utilizador_mfa_excecao WHERE fk_utilizador = @p0 ORDER BY id DESC LIMIT 1",
                            Function(r) New UtilizadorMfaExcecao With {
                                .DataExpiracao = Db.Field(Of DateTime)(r, "data_expiracao"),
                                .Motivo = Db.Field(Of String)(r, "motivo"),
                                .ConcedidoPor = Db.Field(Of String)(r, "concedido_por"),
                                .DeletedOn = Db.Field(Of DateTime?)(r, "deleted_on")
                            }, idUtilizador).FirstOrDefault()
        End Function

        ''' <summary>admin is who grants it, as "name | ip".</summary>
        Public Shared Sub ConcederExcecao(idUtilizador As Integer, dataExpiracao As DateTime, motivo As String, userName As String, admin As String)
            ' Each grant adds a row and leaves the older ones in place; ObterExcecao then returns
            ' this newest one.
            Db.Execute("INSERT INTO utilizador_mfa_excecao (fk_utilizador, data_expiracao, motivo, concedido_por) VALUES (@p0, @p1, @p2, @p3)",
                       idUtilizador, dataExpiracao, motivo, admin)
            ' The log records userName and has no IP, while the table stores the admin text.
            MfaLogService.Log(idUtilizador, "Exceção concedida", True, $"Até {dataExpiracao:dd/MM/yyyy HH:mm}, por {userName}: {motivo}", Nothing)
        End Sub

        ''' <summary>Soft-deletes the active exception.</summary>
        Public Shared Sub RevogarExcecao(idUtilizador As Integer, admin As String)
            ' Only rows that are not yet revoked and not yet expired are stamped, and the one Now
            ' serves as both the stamp and the cutoff; an expired exception keeps DeletedOn
            ' Nothing.
            Db.Execute("UPDATE utilizador_mfa_excecao SET deleted_on = @p1 WHERE fk_utilizador = @p0 AND deleted_on IS NULL AND data_expiracao > @p1",
                       idUtilizador, DateTime.Now)
            ' Logged even when no row matched.
            MfaLogService.Log(idUtilizador, "Exceção revogada", True, $"Por {admin}", Nothing)
        End Sub

    End Class

End Namespace
