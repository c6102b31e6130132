Imports GalmelioDal.UtilizadoresOrmModel

Namespace GalmelioServices.GLOBAL_.MFA

    ''' <summary>
    ''' A user's MFA record. Each change writes a log entry.
    ''' </summary>
    Public NotInheritable Class MfaDataService

        Public Shared Function HasMfaEnabled(idUtilizador As Integer) As Boolean
            ' Only the presence of the record is tested, so the e-mail method, whose key is empty,
            ' also counts as enabled.
            Return GetMfaInfo(idUtilizador) IsNot Nothing
        End Function

        Public Shared Function GetMfaInfo(idUtilizador As Integer) As UtilizadorMfa
            ' FK_Utilizador comes from the argument, not from the row; a NULL secret_key becomes
            ' Nothing.
            Return Db.Query("SELECT * FROM utilizador_mfa WHERE fk_utilizador = @p0",
                            Function(r) New UtilizadorMfa With {
                                .FK_Utilizador = idUtilizador,
                                .SecretKey = Db.Field(Of String)(r, "secret_key"),
                                .Metodo = Db.Field(Of String)(r, "metodo"),
                                .ActivatedAt = Db.Field(Of DateTime)(r, "activated_at"),
                                .LastUsedAt = Db.Field(Of DateTime?)(r, "last_used_at")
                            }, idUtilizador).FirstOrDefault()
        End Function

        Public Shared Sub SaveSecretKey(idUtilizador As Integer, secretKey As String, userNameLog As String, userIp As String, metodo As String)
            Save(idUtilizador, secretKey, metodo, userNameLog, userIp)
        End Sub

        Public Shared Sub SaveEmailMethod(idUtilizador As Integer, userNameLog As String, userIp As String)
            ' The Nothing key reaches the database as NULL through Db's parameter handling.
            Save(idUtilizador, Nothing, "Email", userNameLog, userIp)
        End Sub

        Private Shared Sub Save(idUtilizador As Integer, secretKey As String, metodo As String, userNameLog As String, userIp As String)
            ' The conflict on fk_utilizador keeps one row per user: a new activation overwrites
            ' the key, the method and the time, and clears last_used_at.
            Db.Execute("INSERT INTO utilizador_mfa (fk_utilizador, secret_key, metodo, activated_at) VALUES (@p0, @p1, @p2, @p3) " &
                       "ON CONFLICT (fk_utilizador) DO UPDATE SET secret_key = @p1, metodo = @p2, activated_at = @p3, last_used_at = NULL",
                       idUtilizador, secretKey, metodo, DateTime.Now)
            ' The same "Ativação" entry is written for a first activation and for a change of
            ' method.
            MfaLogService.Log(idUtilizador, "Ativação", True, $"Método {metodo}, por {userNameLog}", userIp)
        End Sub

        Public Shared Sub RemoveMfa(idUtilizador As Integer, userNameLog As String, userIp As String)
            ' The log entry below is written even when no row was deleted.
            Db.Execute("DELETE FROM utilizador_mfa WHERE fk_utilizador = @p0", idUtilizador)
            MfaLogService.Log(idUtilizador, "Desativação", True, $"Por {userNameLog}", userIp)
        End Sub

    End Class

End Namespace
