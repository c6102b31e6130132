Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports OtpNet

''' <summary>
''' Drives the dialogs as a user would, under the display that the test script provides, and
''' makes each test's own data in the test database. E-mails are kept in Mails.
''' </summary>
Public MustInherit Class DialogTest
    Implements IDisposable

    Protected Const Ip As String = "127.0.0.1"
    Protected ReadOnly Mails As New List(Of String())

    Protected Sub New()
        MfaCallBacks.OnSendEmail = Function(para, assunto, corpo)
                                       Mails.Add({para, assunto, corpo})
                                       Return Nothing
                                   End Function
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Dispose()
        Next
    End Sub

    Protected Shared Function Open(Of T As Form)(form As T) As T
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Protected Shared Sub Click(button As Button)
        button.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Types the text key by key; a key the box refuses is not added.</summary>
    Protected Shared Sub Type(box As TextBox, text As String)
        For Each c In text
            Dim e As New KeyPressEventArgs(c)
            Raise(box, "OnKeyPress", e)
            If Not e.Handled Then box.AppendText(c)
        Next
    End Sub

    ''' <summary>Raises a control's event as the framework or the browser would.</summary>
    Protected Shared Sub Raise(target As Object, method As String, argument As Object)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {argument})
        Application.DoEvents()
    End Sub

    ''' <summary>Answers the newest message box with the button named; returns "title: text".</summary>
    Protected Shared Function Answer(Optional button As String = "OK") As String
        Application.DoEvents()
        Dim box = Application.OpenForms.OfType(Of Gizmox.WebGUI.Forms.MessageBox)().Last()
        Dim message = $"{box.Text}: {box.Controls.OfType(Of Label)().Single().Text}"
        box.Controls.OfType(Of Button)().Single(Function(b) b.Text = button).PerformClick()
        Application.DoEvents()
        Return message
    End Function

    Protected Shared Function OpenMessages() As Integer
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of Gizmox.WebGUI.Forms.MessageBox)().Count()
    End Function

    ''' <summary>The TOTP code of the key, steps 30-second steps from now.</summary>
    Protected Shared Function Totp(key As String, Optional steps As Integer = 0) As String
        Return New Totp(Base32Encoding.ToBytes(key)).ComputeTotp(DateTime.UtcNow.AddSeconds(30 * steps))
    End Function

    ''' <summary>The six-digit code in the last e-mail sent.</summary>
    Protected Function MailedCode() As String
        Return Regex.Match(Mails.Last()(2), ">(\d{6})<").Groups(1).Value
    End Function

    Protected Shared Function Sql(query As String, ParamArray values As Object()) As Object
        Return GalmelioServices.Db.Scalar(query, values)
    End Function

    ''' <summary>A new user; the e-mail is login@escola.example unless given (Nothing for none).</summary>
    Protected Shared Function NewUser(Optional email As String = "@") As (Id As Integer, Login As String)
        Dim login = "u" & Guid.NewGuid().ToString("N").Substring(0, 12)
        If email = "@" Then email = login & "@escola.example"
        Return (CInt(Sql("INSERT INTO utilizadores (login, email) VALUES (@p0, @p1) RETURNING id", login, email)), login)
    End Function

End Class
