' Edits a UPS's network settings (DHCP, IP address, subnet mask, gateway) and sends them to the
' device over UDP port 53566. The constructor fills the controls from the UPS body and opens a
' credentials dialog modally. Apply writes the settings into the body, has SetIP build a request
' from the stored credentials and the typed address, and sends it. It then starts an asynchronous
' receive whose callback appends replies to _msgs and sets timesUp. After a short bounded wait the
' discovery form rediscovers and this form is disposed, and closing the form clears the stored
' credentials.
Imports System.Net
Imports System.Net.Sockets.UdpClient
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports UPSDiscoveryLibrary

Public Class UPSSetIP

    Private _UPS As UPS
    ''' <summary>
    ''' Set by either the timer tick or ReceiveCallback, and ends the wait loop in
    ''' SendCommunication.
    ''' </summary>
    Dim timesUp As Boolean = False
    ''' <summary>
    ''' Replies are joined with CRLF, and if it is still empty after the wait, the user sees the
    ''' no-response message.
    ''' </summary>
    Private _msgs As String = ""
    Dim messageReceived As Boolean = False
    Private _domain As String
    Dim _authenticationFailed As Boolean
    Public Property RetryAuthentication As Boolean
    Public Property DiscoverForm As frmMain

    ''' <summary>
    ''' Passed through BeginReceive so the callback can reach the client and the endpoint.
    ''' </summary>
    Public Class UDPState
        Public Property RemoteEndPoint As IPEndPoint
        Public Property Client As UdpClient
    End Class

    Public Sub New(ByVal UPSData As UPS)
        'This call is required by the Windows Form Designer
        InitializeComponent()
        _UPS = UPSData
        ' The address fields are locked while DHCP supplies the settings.
        If UPSData.BodySection.Body.DHCP Then
            txtIPAddress.Enabled = False
            txtSubnetMask.Enabled = False
            txtGateway.Enabled = False
        Else
            txtIPAddress.Enabled = True
            txtSubnetMask.Enabled = True
            txtGateway.Enabled = True
        End If
        chkDHCP.Checked = _UPS.BodySection.Body.DHCP
        txtIPAddress.Text = _UPS.BodySection.Body.IPAddress
        txtSubnetMask.Text = _UPS.BodySection.Body.SubnetMask
        txtGateway.Text = _UPS.BodySection.Body.Gateway
        _domain = _UPS.BodySection.Body.IPAddress

        Dim aCredentialsForm As New Credentials

        aCredentialsForm.SetIpForm = Nothing

        ' Because the dialog is modal and runs inside the constructor, it finishes before this
        ' form can be shown.
        aCredentialsForm.ShowDialog()

    End Sub

    Private Sub chkDHCP_CheckStateChanged(sender As Object, e As EventArgs) Handles chkDHCP.CheckStateChanged

        If chkDHCP.Checked Then
            txtIPAddress.Enabled = False
            txtSubnetMask.Enabled = False
            txtGateway.Enabled = False
        Else
            txtIPAddress.Enabled = True
            txtSubnetMask.Enabled = True
            txtGateway.Enabled = True
        End If
    End Sub

    Private Sub SendCommunication()
        Dim aUDPClient As UdpClient = Nothing
        'Set and IPAddress for the external port that is also 53566
        Dim externalEndPoint As New IPEndPoint(IPAddress.Parse(_UPS.BodySection.Body.IPAddress),
    53566)
        Dim waitPasses As Short = 0
        Dim aRequest As Byte()
        Dim body = _UPS.BodySection.Body
        Dim state As New UDPState()
        state.RemoteEndPoint = externalEndPoint
        ' Disabling the form blocks a second Apply while the request is in flight.
        Me.Enabled = False

        Try
            'Create a UDP Client with local port set to listening port
            aUDPClient = New UdpClient(53566)
            state.Client = aUDPClient

            body.DHCP = chkDHCP.Checked
            body.Gateway = txtGateway.Text
            body.SubnetMask = txtSubnetMask.Text
            _UPS.BodySection.Body = body
            ' Nothing is sent when both credentials are empty; the code goes straight to
            ' rediscovery and disposal.
            If Not (_httpUserName = "" And _httpPassword = "") Then
                aRequest = _UPS.BodySection.SetIP(_httpUserName, _httpPassword, txtIPAddress.Text)
                ' SetIP returns Nothing for an address it rejects, and Exit Sub still runs the
                ' Finally that closes the client.
                If aRequest Is Nothing Then
                    MsgBox("IP Address invalid.  Please try again.", MsgBoxStyle.Exclamation)
                    Me.Enabled = True
                    Exit Sub
                End If
                aUDPClient.Send(aRequest, aRequest.Length, externalEndPoint)
                aUDPClient.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), state)

                Timer1.Interval = 5000
                Timer1.Start()

                ' 200 passes of a 10 ms sleep bound the wait to about two seconds, and it ends
                ' sooner once timesUp is set.
                waitPasses = 0
                While Not timesUp And waitPasses < 200
                    If messageReceived Then
                        messageReceived = False
                        aUDPClient.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), state)
                    End If
                    waitPasses += 1
                    System.Threading.Thread.Sleep(10)
                End While
                ' Count here is the number of characters in the string, so zero means no reply was
                ' appended.
                If _msgs.Count = 0 Then
                    MsgBox("No response from client.")
                End If
            End If
            ' The 500 ms pause and the rediscovery happen whether or not a reply arrived.
            Thread.Sleep(500)
            If DiscoverForm IsNot Nothing Then
                DiscoverForm.Discover()
            End If
            If aUDPClient IsNot Nothing Then
                aUDPClient.Close()
            End If
            MyBase.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Enabled = True
        Finally
            If aUDPClient IsNot Nothing Then
                aUDPClient.Close()
            End If
        End Try

    End Sub

    Private Sub btnAppy_Click(sender As Object, e As EventArgs) Handles btnAppy.Click
        SendCommunication()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        MyBase.Dispose()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        timesUp = True
    End Sub

    Private Sub ReceiveCallback(ar As IAsyncResult)
        Dim u As UdpClient = CType(ar.AsyncState, UDPState).Client
        Dim e As IPEndPoint = CType(ar.AsyncState, UDPState).RemoteEndPoint

        ' Returns without calling EndReceive once the client's socket is gone.
        If u.Client Is Nothing Then Exit Sub
        Try
            ' EndReceive writes the sender's actual endpoint into e, and any exception is
            ' swallowed.
            Dim receiveBytes As [Byte]() = u.EndReceive(ar, e)
            Dim receiveString As String = Encoding.UTF7.GetString(receiveBytes)

            If Not String.IsNullOrEmpty(_msgs) Then
                _msgs += vbCrLf
            End If
            _msgs += receiveString
            ' Any single reply ends the wait loop.
            timesUp = True
        Catch ex As SocketException

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Clearing the credentials means the next form has to obtain them again.
    ''' </summary>
    Private Sub UPSSetIP_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        _httpUserName = ""
        _httpPassword = ""

    End Sub
End Class
