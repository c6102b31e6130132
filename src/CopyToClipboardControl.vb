Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms

Public Class CopyToClipboardControl
    Inherits UserControl

    Public Property ShowManualCopyOnFail As Boolean = True

    ''' <summary>
    ''' Invocado no sucesso ou Insucesso do comando copyToClipboard.
    ''' False == Copia falhou (apenas quando ShowManualCopyOnFail = False)
    ''' </summary>
    Public Property OnCopyEnded As Action(Of Boolean)

    Private _textToCopy As String = ""

    Public Sub SetMenuItemClientAction(ctrl As Control, textToCopy As String)
        ' A failure shows the text of the control clicked last.
        _textToCopy = textToCopy
        AddHandler ctrl.Click, Sub() _textToCopy = textToCopy
        ctrl.ClientAction = GetClientAction(textToCopy)
    End Sub

    Private Function GetClientAction(textToCopy As String) As RegisteredClientAction
        Return RegisteredClientAction.CreateWithId(Me, "copyToClipboard", textToCopy)
    End Function

    Protected Overrides Sub FireEvent(objEvent As IEvent)
        ' SystemJS resulted
        If objEvent.Type = "copyToClipboardResultSucess" Then
            OnCopyEnded?.Invoke(True)
            Return
        End If

        If objEvent.Type = "copyToClipboardResultFailed" Then
            ' When the manual-copy message is shown, OnCopyEnded is never invoked.
            If ShowManualCopyOnFail = True Then
                MyMsg.W("Não foi possível copiar automaticamente." & vbCrLf & vbCrLf & "Texto: " & _textToCopy, "Copiar Manualmente")
            Else
                OnCopyEnded?.Invoke(False)
            End If

            Return
        End If

        ' Other events go to the base control.
        MyBase.FireEvent(objEvent)
    End Sub

End Class
