Imports Gizmox.WebGUI.Forms

Namespace GalmelioMais.Core.Web

    Public Enum DownloadContentType
        Excel
    End Enum

    ''' <summary>
    ''' Base of the application's dialogs.
    ''' </summary>
    Public Class FormBase
        Inherits Form

        ''' <summary>
        ''' Hands the file to the browser, which saves it as a download.
        ''' </summary>
        Public Sub SendFile(bytes As Byte(), fileName As String, contentType As DownloadContentType)
            Download(bytes, fileName)
        End Sub

    End Class

End Namespace
