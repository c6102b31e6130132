Imports GalmelioDal.UtilizadoresOrmModel

Namespace GalmelioServices.GLOBAL_.MFA

    ''' <summary>
    ''' Which profiles must use MFA.
    ''' </summary>
    Public NotInheritable Class MfaConfigService

        Public Shared Function GetAllPerfisDisponiveis(idAplicacao As Integer) As List(Of PerfilInfo)
            Return Db.Query("SELECT id, nome FROM perfis WHERE id_aplicacao = @p0 ORDER BY nome",
                            Function(r) New PerfilInfo With {.Id = r.GetInt32(0), .Nome = r.GetString(1)}, idAplicacao)
        End Function

        Public Shared Function GetAllPerfisConfigurados() As List(Of MfaPerfilObrigatorio)
            ' Returns every stored row, including profiles stored as not mandatory.
            Return Db.Query("SELECT id_perfil, is_obrigatorio FROM mfa_perfil_obrigatorio",
                            Function(r) New MfaPerfilObrigatorio With {.IdPerfil = r.GetInt32(0), .IsObrigatorio = r.GetBoolean(1)})
        End Function

        ''' <summary>
        ''' Stores the setting; a change is logged as a global decision of the user whose login is
        ''' userNameLog. A profile not yet stored counts as not mandatory.
        ''' </summary>
        Public Shared Sub SetPerfilMfaObrigatorio(idPerfil As Integer, isObrigatorio As Boolean, userNameLog As String, userIp As String)
            ' The old value is read before the upsert so that the change can be detected; it is
            ' Nothing for a profile that has no row yet.
            Dim anterior = Db.Scalar("SELECT is_obrigatorio FROM mfa_perfil_obrigatorio WHERE id_perfil = @p0", idPerfil)
            ' Both the insert and the update use @p1, so the one value serves either path.
            Db.Execute("INSERT INTO mfa_perfil_obrigatorio (id_perfil, is_obrigatorio) VALUES (@p0, @p1) " &
                       "ON CONFLICT (id_perfil) DO UPDATE SET is_obrigatorio = @p1", idPerfil, isObrigatorio)
            ' Example: an unstored profile set to False compares False with False and returns
            ' without a log; set to True, it is logged. Storing the value it already had also
            ' writes no log.
            If isObrigatorio = CBool(If(anterior, False)) Then Return

            Dim nome = Db.Scalar("SELECT nome FROM perfis WHERE id = @p0", idPerfil)
            ' An unknown login gives author id 0, and the entry is still written.
            Dim idAutor = Db.Scalar("SELECT id FROM utilizadores WHERE login = @p0", userNameLog)
            MfaLogService.Log(CInt(If(idAutor, 0)), MfaLogService.DecisaoGlobal, True,
                              $"Perfil '{nome}': MFA {If(isObrigatorio, "obrigatório", "opcional")}", userIp)
        End Sub

    End Class

End Namespace
