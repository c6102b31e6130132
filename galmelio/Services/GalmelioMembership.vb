Imports System.Web.Security

Namespace GalmelioServices

    ''' <summary>
    ''' The application's users as membership records: name and e-mail.
    ''' </summary>
    Public NotInheritable Class GalmelioMembership

        Public Shared Function GetUser(login As String) As MembershipUser
            ' The login must match the column exactly, as an equality test in SQL.
            Return Find("login = @p0", login)
        End Function

        Public Shared Function GetUser(idUtilizador As Integer) As MembershipUser
            Return Find("id = @p0", idUtilizador)
        End Function

        Private Shared Function Find(condicao As String, valor As Object) As MembershipUser
            ' Only id, login and e-mail are read: the login becomes the name, the id the provider
            ' key, and the other fields stay Nothing or their defaults. A NULL e-mail gives
            ' Nothing. FirstOrDefault gives Nothing when no row matches.
            Return Db.Query("SELECT id, login, email FROM utilizadores WHERE " & condicao,
                            Function(r) New MembershipUser(NameOf(GalmelioMembership), r.GetString(1), r.GetInt32(0), Db.Field(Of String)(r, "email"),
                                                           Nothing, Nothing, True, False, Nothing, Nothing, Nothing, Nothing, Nothing),
                            valor).FirstOrDefault()
        End Function

    End Class

End Namespace
