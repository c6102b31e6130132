' Stand-in for the Visual WebGUI web framework: its event arguments, enums and client actions.
Imports Gizmox.WebGUI.Common.Interfaces
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    Public Class KeyPressEventArgs
        Inherits SWF.KeyPressEventArgs

        Public Sub New(keyChar As Char)
            MyBase.New(keyChar)
        End Sub
    End Class

    Public Class KeyEventArgs
        Inherits SWF.KeyEventArgs

        Public Sub New(keyData As SWF.Keys)
            MyBase.New(keyData)
        End Sub
    End Class

    Public Class FormClosingEventArgs
        Inherits SWF.FormClosingEventArgs

        Public Sub New(closeReason As SWF.CloseReason, cancel As Boolean)
            MyBase.New(closeReason, cancel)
        End Sub
    End Class

    Public Class DataGridViewCellEventArgs
        Inherits SWF.DataGridViewCellEventArgs

        Public Sub New(columnIndex As Integer, rowIndex As Integer)
            MyBase.New(columnIndex, rowIndex)
        End Sub
    End Class

    ''' <summary>
    ''' A script that the browser runs when the control is clicked. The one the library registers,
    ''' copyToClipboard, puts its argument on the clipboard and tells the owner how it went.
    ''' </summary>
    Public Class RegisteredClientAction
        Private ReadOnly _owner As UserControl
        Private ReadOnly _name As String
        Private ReadOnly _argument As String

        Private Sub New(owner As UserControl, name As String, argument As String)
            _owner = owner
            _name = name
            _argument = argument
        End Sub

        Public Shared Function CreateWithId(owner As UserControl, name As String, argument As String) As RegisteredClientAction
            Return New RegisteredClientAction(owner, name, argument)
        End Function

        Friend Sub Run()
            ' Only copyToClipboard does anything in this stub: any other name returns without
            ' running a script or firing an event back to the owner, whereas the framework runs
            ' the named script in the browser.
            If _name <> "copyToClipboard" Then Return
            Dim result = "copyToClipboardResultSucess"
            Try
                SWF.Clipboard.SetText(_argument)
            Catch
                result = "copyToClipboardResultFailed"
            End Try
            _owner.Fire(result)
        End Sub
    End Class

    Friend Class ClientEvent
        Implements IEvent

        Public Sub New(type As String)
            Me.Type = type
        End Sub

        Public ReadOnly Property Type As String Implements IEvent.Type
    End Class

    Public Enum BorderStyle
        FixedSingle = SWF.BorderStyle.FixedSingle
    End Enum

    Public Enum FlatStyle
        Flat = SWF.FlatStyle.Flat
    End Enum

    Public Enum FormBorderStyle
        FixedDialog = SWF.FormBorderStyle.FixedDialog
    End Enum

    Public Enum FormStartPosition
        CenterParent = SWF.FormStartPosition.CenterParent
    End Enum

    Public Enum HorizontalAlignment
        Center = SWF.HorizontalAlignment.Center
    End Enum

    Public Enum PictureBoxSizeMode
        StretchImage = SWF.PictureBoxSizeMode.StretchImage
    End Enum

    Public Enum DateTimePickerFormat
        Custom = SWF.DateTimePickerFormat.Custom
    End Enum

    Public Enum DataGridViewSelectionMode
        FullColumnSelect = SWF.DataGridViewSelectionMode.FullColumnSelect
    End Enum

    Public Enum DataGridViewAutoSizeColumnMode
        Fill = SWF.DataGridViewAutoSizeColumnMode.Fill
    End Enum

    Public Enum DataGridViewContentAlignment
        MiddleCenter = SWF.DataGridViewContentAlignment.MiddleCenter
    End Enum

    Public Enum MessageBoxButtons
        OK = SWF.MessageBoxButtons.OK
        YesNo = SWF.MessageBoxButtons.YesNo
    End Enum

End Namespace

Namespace Gizmox.WebGUI.Common.Interfaces

    Public Interface IEvent
        ReadOnly Property Type As String
    End Interface

End Namespace

Namespace Gizmox.WebGUI.Common.Resources

    ''' <summary>An image that the browser loads: its bytes and content type.</summary>
    Public Class ImageResourceHandle
        Public Sub New(bytes As Byte(), contentType As String)
            Me.Bytes = bytes
        End Sub

        Public ReadOnly Property Bytes As Byte()
    End Class

End Namespace
