Public Class MfaCallBacks


    ''' <summary>
    ''' Shared by every form; stays Nothing until the host assigns a sender.
    ''' </summary>
    Public Shared Property OnSendEmail As Func(Of String, String, String, String)
    '(destinatario, assunto, corpo)

End Class
