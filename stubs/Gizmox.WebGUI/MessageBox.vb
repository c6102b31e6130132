' Stand-in for the Visual WebGUI web framework's message box.
Imports System.Drawing
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' On the web a message box does not block: Show returns at once, and the answer reaches
    ''' onClosed later, with the box, which holds the DialogResult, as sender.
    ''' </summary>
    Public Class MessageBox
        Inherits Form

        Private ReadOnly _onClosed As EventHandler

        Private Sub New(text As String, caption As String, buttons As MessageBoxButtons, onClosed As EventHandler)
            _onClosed = onClosed
            Me.Text = caption
            FormBorderStyle = SWF.FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            Dim message As New Label With {.Text = text, .Location = New Point(12, 12)}
            message.Size = message.GetPreferredSize(New Size(420, 0))
            Controls.Add(message)
            ClientSize = New Size(444, message.Bottom + 52)
            ' Any buttons value other than YesNo gets a single OK button in this stub, whereas the
            ' framework's message box shows the buttons that each value names, such as OK and
            ' Cancel for OKCancel.
            Dim answers = If(buttons = MessageBoxButtons.YesNo,
                             {SWF.DialogResult.Yes, SWF.DialogResult.No}, {SWF.DialogResult.OK})
            For i = 0 To answers.Length - 1
                Dim answer = answers(i)
                Dim choice As New Button With {.Text = answer.ToString(), .Size = New Size(80, 28),
                                               .Location = New Point(352 - 88 * (answers.Length - 1 - i), message.Bottom + 14)}
                AddHandler choice.Click, Sub() Close(answer)
                Controls.Add(choice)
            Next
        End Sub

        Private Overloads Sub Close(result As SWF.DialogResult)
            DialogResult = result
            Close()
            _onClosed?.Invoke(Me, EventArgs.Empty)
        End Sub

        Public Overloads Shared Sub Show(text As String, caption As String,
                                         Optional buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                         Optional onClosed As EventHandler = Nothing)
            Call New MessageBox(text, caption, buttons, onClosed).Show()
        End Sub
    End Class

End Namespace
