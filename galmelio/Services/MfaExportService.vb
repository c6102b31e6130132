Imports System.IO
Imports ClosedXML.Excel

Namespace GalmelioServices.GLOBAL_.MFA

    ''' <summary>
    ''' The MFA report of an application's users, as an .xlsx workbook.
    ''' </summary>
    Public NotInheritable Class MfaExportService

        ''' <summary>
        ''' Column c of each row goes under Titulos(c), so this order must match the nine columns of
        ''' the SELECT.
        ''' </summary>
        Private Shared ReadOnly Titulos As String() = {"Login", "Email", "Perfis", "MFA obrigatório", "MFA ativo", "Método",
                                                       "Ativado em", "Último uso", "Exceção ativa até"}

        ''' <summary>One row per user who has a profile of the application; Nothing when none has.</summary>
        Public Shared Function ExportarUtilizadoresMfaExcel(idAplicacao As Integer) As Byte()
            ' The inner joins keep only users who hold a profile of the application. string_agg
            ' lists their profile names, and bool_or marks MFA as mandatory when any of those
            ' profiles is; for example, profiles B (mandatory) and A (no row) give "A, B" and
            ' True. The subquery gives the latest unrevoked expiry after now, or NULL.
            Dim linhas = Db.Query(
                "SELECT u.login, u.email, string_agg(p.nome, ', ' ORDER BY p.nome), bool_or(COALESCE(o.is_obrigatorio, false)), " &
                "       m.fk_utilizador IS NOT NULL, m.metodo, m.activated_at, m.last_used_at, " &
                "       (SELECT max(e.data_expiracao) FROM utilizador_mfa_excecao e " &
                "         WHERE e.fk_utilizador = u.id AND e.deleted_on IS NULL AND e.data_expiracao > @p1) " &
                "FROM utilizadores u " &
                "JOIN utilizador_perfis up ON up.id_utilizador = u.id " &
                "JOIN perfis p ON p.id = up.id_perfil AND p.id_aplicacao = @p0 " &
                "LEFT JOIN mfa_perfil_obrigatorio o ON o.id_perfil = p.id " &
                "LEFT JOIN utilizador_mfa m ON m.fk_utilizador = u.id " &
                "GROUP BY u.id, u.login, u.email, m.fk_utilizador, m.metodo, m.activated_at, m.last_used_at ORDER BY u.login",
                Function(r) Enumerable.Range(0, r.FieldCount).Select(Function(i) r.GetValue(i)).ToArray(),
                idAplicacao, DateTime.Now)
            If linhas.Count = 0 Then Return Nothing

            Using livro As New XLWorkbook()
                Dim folha = livro.Worksheets.Add("MFA")
                ' Row 1 holds the titles and the data starts at row 2; ClosedXML numbers cells
                ' from 1, hence the +1 and +2.
                For c = 0 To Titulos.Length - 1
                    folha.Cell(1, c + 1).Value = Titulos(c)
                Next
                For l = 0 To linhas.Count - 1
                    For c = 0 To Titulos.Length - 1
                        folha.Cell(l + 2, c + 1).Value = Texto(linhas(l)(c))
                    Next
                Next
                Using ms As New MemoryStream()
                    livro.SaveAs(ms)
                    ' The bytes are taken after SaveAs and before the workbook is disposed.
                    Return ms.ToArray()
                End Using
            End Using
        End Function

        Private Shared Function Texto(valor As Object) As String
            ' Booleans become "Sim" or "Não"; the bool_or column is never NULL because of
            ' COALESCE.
            If TypeOf valor Is Boolean Then Return If(CBool(valor), "Sim", "Não")
            If TypeOf valor Is DateTime Then Return CDate(valor).ToString("dd/MM/yyyy HH:mm")
            ' NULL columns, such as the method and dates of a user without MFA, become empty
            ' cells.
            Return If(valor Is DBNull.Value, "", CStr(valor))
        End Function

    End Class

End Namespace
