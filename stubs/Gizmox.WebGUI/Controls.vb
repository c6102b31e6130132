' Stand-in for the Visual WebGUI web framework (Gizmox.WebGUI.Forms), which no registry serves.
' Each control derives from its Windows Forms namesake, so the dialogs show as real windows that
' stand in for the browser. It holds only the members that the library and the application call.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports Gizmox.WebGUI.Common.Resources
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' The framework's common base of controls. Here every control derives from its Windows Forms
    ''' namesake instead, so the part of that base that the library uses is an interface.
    ''' </summary>
    Public Interface Control
        Property ClientAction As RegisteredClientAction
        Event Click As EventHandler
    End Interface

    Public Class Form
        Inherits SWF.Form

        ''' <summary>The browser's downloads folder, beneath the current directory.</summary>
        Public Shared ReadOnly Property DownloadsFolder As String = Path.Combine(Environment.CurrentDirectory, "downloads")

        Public Shadows Event FormClosing(sender As Object, e As FormClosingEventArgs)

        ''' <summary>
        ''' On the web the server call returns at once and the window stays open in the browser.
        ''' </summary>
        Public Shadows Sub ShowDialog()
            Show()
        End Sub

        ''' <summary>Sends a file to the browser, which saves it in the downloads folder.</summary>
        Protected Sub Download(bytes As Byte(), fileName As String)
            Directory.CreateDirectory(DownloadsFolder)
            File.WriteAllBytes(Path.Combine(DownloadsFolder, fileName), bytes)
        End Sub

        Protected Overrides Sub OnFormClosing(e As SWF.FormClosingEventArgs)
            Dim args As New FormClosingEventArgs(e.CloseReason, e.Cancel)
            RaiseEvent FormClosing(Me, args)
            e.Cancel = args.Cancel
            MyBase.OnFormClosing(e)
        End Sub
    End Class

    Public Class UserControl
        Inherits SWF.UserControl

        ''' <summary>Receives the events that the browser fires at this control.</summary>
        Protected Overridable Sub FireEvent(objEvent As Common.Interfaces.IEvent)
        End Sub

        Friend Sub Fire(type As String)
            FireEvent(New ClientEvent(type))
        End Sub
    End Class

    Public Class Button
        Inherits SWF.Button
        Implements Control

        Public Property CustomStyle As String
        Public Property ClientAction As RegisteredClientAction Implements Control.ClientAction

        Private Custom Event ControlClick As EventHandler Implements Control.Click
            AddHandler(value As EventHandler)
                AddHandler MyBase.Click, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler MyBase.Click, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
                OnClick(e)
            End RaiseEvent
        End Event

        ''' <summary>The browser runs the client action after the click's handlers.</summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            ClientAction?.Run()
        End Sub
    End Class

    Public Class TextBox
        Inherits SWF.TextBox

        Public Shadows Event KeyPress(sender As Object, e As KeyPressEventArgs)
        Public Event EnterKeyDown(objSender As Object, objArgs As KeyEventArgs)

        Protected Overrides Sub OnKeyPress(e As SWF.KeyPressEventArgs)
            Dim args As New KeyPressEventArgs(e.KeyChar)
            RaiseEvent KeyPress(Me, args)
            e.Handled = args.Handled
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As SWF.KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = SWF.Keys.Enter Then RaiseEvent EnterKeyDown(Me, New KeyEventArgs(e.KeyData))
        End Sub
    End Class

    Public Class PictureBox
        Inherits SWF.PictureBox

        Private _image As ImageResourceHandle

        Public Shadows Property Image As ImageResourceHandle
            Get
                Return _image
            End Get
            Set(value As ImageResourceHandle)
                _image = value
                MyBase.Image = If(value Is Nothing, Nothing, Drawing.Image.FromStream(New MemoryStream(value.Bytes)))
            End Set
        End Property
    End Class

    Public Class Label
        Inherits SWF.Label
    End Class

    Public Class RadioButton
        Inherits SWF.RadioButton
    End Class

    Public Class CheckBox
        Inherits SWF.CheckBox
    End Class

    Public Class Panel
        Inherits SWF.Panel
    End Class

    Public Class GroupBox
        Inherits SWF.GroupBox
    End Class

    Public Class ListBox
        Inherits SWF.ListBox
    End Class

    Public Class DateTimePicker
        Inherits SWF.DateTimePicker
    End Class

    Public Class Timer
        Inherits SWF.Timer

        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class DataGridView
        Inherits SWF.DataGridView

        Public Property UseInternalPaging As Boolean

        Public Shadows Event CellValueChanged(sender As Object, e As DataGridViewCellEventArgs)

        Public Sub New()
            RowTemplate = New DataGridViewRow()
        End Sub

        Protected Overrides Sub OnCellValueChanged(e As SWF.DataGridViewCellEventArgs)
            MyBase.OnCellValueChanged(e)
            RaiseEvent CellValueChanged(Me, New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
        End Sub

        ''' <summary>As the web grid posts a check box at once, its value is committed on the click.</summary>
        Protected Overrides Sub OnCellMouseUp(e As SWF.DataGridViewCellMouseEventArgs)
            MyBase.OnCellMouseUp(e)
            If TypeOf CurrentCell Is SWF.DataGridViewCheckBoxCell Then CommitEdit(SWF.DataGridViewDataErrorContexts.Commit)
        End Sub
    End Class

    Public Class DataGridViewRow
        Inherits SWF.DataGridViewRow
    End Class

    Public Class DataGridViewCellStyle
        Inherits SWF.DataGridViewCellStyle
    End Class

    ''' <summary>
    ''' The web grid's columns do not sort, so FullColumnSelect is allowed with any of them.
    ''' </summary>
    Public Class DataGridViewColumn
        Inherits SWF.DataGridViewColumn

        Public Sub New(cellTemplate As SWF.DataGridViewCell)
            MyBase.New(cellTemplate)
            SortMode = SWF.DataGridViewColumnSortMode.NotSortable
        End Sub
    End Class

    Public Class DataGridViewTextBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewTextBoxCell())
        End Sub
    End Class

    Public Class DataGridViewCheckBoxColumn
        Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New SWF.DataGridViewCheckBoxCell())
        End Sub
    End Class

End Namespace
