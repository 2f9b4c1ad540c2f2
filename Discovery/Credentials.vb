''' <summary>
''' Asks for the device's HTTP user name and password. OK stores them in Globals and tells the
''' calling form to retry its request; Cancel closes with no retry.
''' </summary>
Public Class Credentials
    Public Property SetIpForm As SetIP
    Public Property SequenceForm As Sequence

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        _httpUserName = txtUserName.Text
        _httpPassword = txtPassword.Text
        If SetIpForm IsNot Nothing Then
            SetIpForm.RetryAuthentication = True
        End If
        If SequenceForm IsNot Nothing Then
            SequenceForm.RetryAuthentication = True
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
