''' <summary>
''' A TextBox for an IPv4 address: it takes digits, '.' and editing keys, and refuses the rest.
''' </summary>
Public Class IPTextBox
    Inherits TextBox

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "."c OrElse Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub

End Class
