Namespace GalmelioDal.UtilizadoresOrmModel

    ''' <summary>
    ''' A user's MFA record: the authenticator key (empty for the e-mail method) and the method.
    ''' </summary>
    Public Class UtilizadorMfa
        Public Property FK_Utilizador As Integer
        ''' <summary>
        ''' SaveEmailMethod stores Nothing here with Metodo set to "Email".
        ''' </summary>
        Public Property SecretKey As String
        Public Property Metodo As String
        Public Property ActivatedAt As DateTime
        ''' <summary>
        ''' Nothing until the first successful login; every new activation resets it to NULL.
        ''' </summary>
        Public Property LastUsedAt As DateTime?
    End Class

    Public Class UtilizadorMfaLog
        Public Property FK_Utilizador As Integer
        Public Property LogDate As DateTime
        Public Property EventType As String
        Public Property Success As Boolean
        Public Property Notes As String
        Public Property IpAddress As String
    End Class

    Public Class UtilizadorMfaExcecao
        ''' <summary>
        ''' The services treat an exception as active while this lies in the future and DeletedOn is
        ''' Nothing.
        ''' </summary>
        Public Property DataExpiracao As DateTime
        Public Property Motivo As String
        ''' <summary>
        ''' Holds the admin argument given to ConcederExcecao.
        ''' </summary>
        Public Property ConcedidoPor As String
        Public Property DeletedOn As DateTime?
    End Class

    Public Class MfaPerfilObrigatorio
        Public Property IdPerfil As Integer
        Public Property IsObrigatorio As Boolean
    End Class

End Namespace
