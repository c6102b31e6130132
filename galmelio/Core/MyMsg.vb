Imports Gizmox.WebGUI.Forms

Namespace GalmelioMais.Core.Web

    ''' <summary>
    ''' The application's message boxes. They do not block: an answer comes back by callback.
    ''' </summary>
    Public NotInheritable Class MyMsg

        Public Shared Sub W(text As String, title As String)
            MessageBox.Show(text, title)
        End Sub

        ''' <summary>
        ''' Asks yes or no; onYes runs only on "yes".
        ''' </summary>
        Public Shared Sub YN(text As String, title As String, onYes As Action)
            MessageBox.Show(text, title, MessageBoxButtons.YesNo,
                            Sub(box, e)
                                If CType(box, Form).DialogResult = System.Windows.Forms.DialogResult.Yes Then onYes()
                            End Sub)
        End Sub

    End Class

End Namespace
