Imports GalmelioDal.UtilizadoresOrmModel

Namespace GalmelioServices.GLOBAL_.MFA

    ''' <summary>
    ''' The MFA log: login attempts, changes to a user's MFA, and the global decisions on profiles.
    ''' </summary>
    Public NotInheritable Class MfaLogService

        ''' <summary>
        ''' Shared with MfaConfigService, which writes these entries, and with the queries below
        ''' that include or exclude them.
        ''' </summary>
        Friend Const DecisaoGlobal As String = "Decisão global"

        ''' <summary>
        ''' The time is the server's local DateTime.Now; an omitted userAgent is stored as NULL.
        ''' </summary>
        Friend Shared Sub Log(idUtilizador As Integer, eventType As String, success As Boolean, notes As String, ipAddress As String,
                              Optional userAgent As String = Nothing)
            Db.Execute("INSERT INTO utilizador_mfa_log (fk_utilizador, log_date, event_type, success, notes, ip_address, user_agent) " &
                       "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                       idUtilizador, DateTime.Now, eventType, success, notes, ipAddress, userAgent)
        End Sub

        ''' <summary>A success also records the last use of the user's MFA.</summary>
        Public Shared Sub LogLoginAttempt(idUtilizador As Integer, success As Boolean, userIp As String, userAgent As String)
            ' The attempt is logged first, with no notes, and only then is the last use updated.
            Log(idUtilizador, "Login", success, Nothing, userIp, userAgent)
            If success Then
                ' Changes nothing for a user who has no MFA record.
                Db.Execute("UPDATE utilizador_mfa SET last_used_at = @p1 WHERE fk_utilizador = @p0", idUtilizador, DateTime.Now)
            End If
        End Sub

        ''' <summary>The user's newest entries first; global decisions only when asked for.</summary>
        Public Shared Function GetRecentLogs(idUtilizador As Integer, count As Integer, incluirDecisoesGlobais As Boolean) As List(Of UtilizadorMfaLog)
            ' @p1 switches the filter: True makes the condition always hold, and False drops the
            ' global decisions. For example, count 10 with False gives the 10 newest other
            ' entries.
            Return Query("WHERE fk_utilizador = @p0 AND (@p1 OR event_type <> @p2) ORDER BY id DESC LIMIT @p3",
                         idUtilizador, incluirDecisoesGlobais, DecisaoGlobal, count)
        End Function

        Public Shared Function CountRecentFailures(idUtilizador As Integer, hours As Integer) As Integer
            ' Counts failures of every event type within the last hours hours; with hours 0 the
            ' cutoff is now, so earlier failures are not counted.
            Return CInt(Db.Scalar("SELECT count(*) FROM utilizador_mfa_log WHERE fk_utilizador = @p0 AND NOT success AND log_date > @p1",
                                  idUtilizador, DateTime.Now.AddHours(-hours)))
        End Function

        Public Shared Function GetLogsDecisaoGlobal() As List(Of UtilizadorMfaLog)
            ' Returns the decisions of every user, with no limit.
            Return Query("WHERE event_type = @p0 ORDER BY id DESC", DecisaoGlobal)
        End Function

        ''' <summary>The logins of the given users, in one query.</summary>
        Public Shared Function GetLoginsUtilizadores(ids As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            ' Ids are made distinct before being sent as one array to ANY; an id with no user is
            ' simply absent from the dictionary.
            Return Db.Query("SELECT id, login FROM utilizadores WHERE id = ANY(@p0)",
                            Function(r) New KeyValuePair(Of Integer, String)(r.GetInt32(0), r.GetString(1)),
                            ids.Distinct().ToArray()).ToDictionary(Function(p) p.Key, Function(p) p.Value)
        End Function

        Private Shared Function Query(condicao As String, ParamArray values As Object()) As List(Of UtilizadorMfaLog)
            ' The condition is appended after the FROM clause; user_agent is stored by Log but is
            ' not read back here.
            Return Db.Query("SELECT * FROM utilizador_mfa_log " & condicao,
                            Function(r) New UtilizadorMfaLog With {
                                .FK_Utilizador = Db.Field(Of Integer)(r, "fk_utilizador"),
                                .LogDate = Db.Field(Of DateTime)(r, "log_date"),
                                .EventType = Db.Field(Of String)(r, "event_type"),
                                .Success = Db.Field(Of Boolean)(r, "success"),
                                .Notes = Db.Field(Of String)(r, "notes"),
                                .IpAddress = Db.Field(Of String)(r, "ip_address")
                            }, values)
        End Function

    End Class

End Namespace
