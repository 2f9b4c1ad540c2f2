Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Net.NetworkInformation
''' <summary>
''' Edits a device's network settings: it checks HTTP access to the device on creation, then sends
''' the chosen settings to it over UDP and waits for a reply.
''' </summary>
Public Class SetIP


    Private _DHCP As Boolean
    Private _IPAddress As String
    Private _SubnetMask As String
    Private _Gateway As String
    Private _DNS1 As String
    ''' <summary>
    ''' Ends the wait loop in SendCommunication; it is set by the timer tick or by the first UDP
    ''' reply.
    ''' </summary>
    Private timesUp As Boolean = False
    ''' <summary>
    ''' Collects the UDP reply text, with CRLF between replies. It stays empty when the device does
    ''' not answer.
    ''' </summary>
    Private _msgs As String = ""
    Private messageReceived As Boolean = False
    Private _domain As String
    Private _httpPort As String
    Private _authenticationFailed As Boolean
    ''' <summary>
    ''' Makes the Finally block in SendRequest call it again. It is reset at the start of each
    ''' SendRequest, so only a value set during that attempt, such as from the credentials dialog,
    ''' triggers a retry.
    ''' </summary>
    Public Property RetryAuthentication As Boolean
    ''' <summary>
    ''' When set, its Discover method is called after the UDP exchange.
    ''' </summary>
    Public Property DiscoverForm As frmMain

    ''' <summary>
    ''' IPSettings is read by position. Index 2 holds the DHCP flag ("on"). Indexes 3 to 6 hold the
    ''' IP address, mask, gateway and DNS. Index 7 holds the HTTP port.
    ''' </summary>
    Public Sub New(IPSettings() As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


        If IPSettings(2) = "on" Then
            _DHCP = True
            txtIPAddress.Enabled = False
            txtSubnetMask.Enabled = False
            txtGateway.Enabled = False
            txtDNS.Enabled = False
        Else
            _DHCP = False
            txtIPAddress.Enabled = True
            txtSubnetMask.Enabled = True
            txtGateway.Enabled = True
            txtDNS.Enabled = True
        End If
        _IPAddress = IPSettings(3)
        _SubnetMask = IPSettings(4)
        _Gateway = IPSettings(5)
        _DNS1 = IPSettings(6)

        _httpPort = IPSettings(7)

        chkDHCP.Checked = _DHCP
        txtIPAddress.Text = _IPAddress
        txtSubnetMask.Text = _SubnetMask
        txtGateway.Text = _Gateway
        txtDNS.Text = _DNS1

        _domain = _IPAddress
        Dim port As Integer = 0

        If Integer.TryParse(_httpPort, port) Then
            If port > 0 And Not (port = 80) Then
                _domain &= ":" & _httpPort
            End If
        End If

        ' Access is checked while the form is being built, so a failed login can close it before
        ' it is shown.
        SendRequest()

    End Sub

    Private Sub chkDHCP_CheckStateChanged(sender As Object, e As EventArgs) Handles chkDHCP.CheckStateChanged
        If chkDHCP.Checked = True Then
            txtIPAddress.Enabled = False
            txtSubnetMask.Enabled = False
            txtGateway.Enabled = False
            txtDNS.Enabled = False
        Else
            txtIPAddress.Enabled = True
            txtSubnetMask.Enabled = True
            txtGateway.Enabled = True
            txtDNS.Enabled = True
        End If
    End Sub

    Private Sub SendCommunication(send As String)
        'Send to Server
        Dim u As New UdpClient()
        ' The target is the IP given to the constructor, not the edited text box, on fixed UDP
        ' port 54632.
        Dim e As New IPEndPoint(IPAddress.Parse(_IPAddress), 54632)

        Dim s As New UDPState
        s.RemoteEndPoint = e
        s.Client = u

        Try

            'Upd Sent
            u.Send(Encoding.ASCII.GetBytes(send), send.Length, e)
            'start receive
            u.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), s)

            Timer1.Interval = 30 * 1000
            Timer1.Start()
            ' Pumps UI messages so the timer can tick while this method blocks. The loop ends
            ' after 30 seconds or as soon as ReceiveCallback stores a reply.
            Do Until timesUp
                If messageReceived Then
                    messageReceived = False
                    u.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), s)
                End If
                Application.DoEvents()
                Thread.Sleep(10)
            Loop

            If _msgs.Count = 0 Then
                MsgBox("No response from client.")
            End If
            If Not DiscoverForm Is Nothing Then
                DiscoverForm.Discover()
            End If
            ' The form is disposed after any send, whether or not a reply came.
            Me.Dispose()

        Catch ex As Exception
            Throw ex
        Finally
            u.Close()
        End Try

    End Sub

    Private Sub btnAppy_Click(sender As Object, e As EventArgs) Handles btnAppy.Click

        Dim message As String
        message = "SetIP:"
        If chkDHCP.Checked = True Then
            message &= "on,"
        Else
            message &= " ,"
        End If
        message &= txtIPAddress.Text & ","
        message &= txtSubnetMask.Text & ","
        message &= txtGateway.Text & ","
        message &= txtDNS.Text & ","


        SendCommunication(message)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Dispose()

    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Timeout path: stops the wait loop in SendCommunication.
        timesUp = True
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread when a datagram arrives. It returns early if the socket is
    ''' already gone, and it ignores receive errors so a late callback after u.Close does nothing.
    ''' </summary>
    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        Dim u As UdpClient = CType(ar.AsyncState, UDPState).Client
        Dim e As IPEndPoint = CType(ar.AsyncState, UDPState).RemoteEndPoint

        If u.Client Is Nothing Then
            Return
        End If
        Try
            Dim receiveBytes As Byte() = u.EndReceive(ar, e)
            Dim receiveString As String = Encoding.UTF7.GetString(receiveBytes)


            If Not String.IsNullOrEmpty(_msgs) Then
                _msgs &= vbCrLf
            End If
            _msgs &= receiveString
            ' A single reply is enough to end the wait.
            timesUp = True
        Catch ex As SocketException

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks the device's web credentials with a GET whose body is read and then discarded.
    ''' </summary>
    Public Sub SendRequest()
        _authenticationFailed = False
        RetryAuthentication = False
        Dim request As HttpWebRequest = CType(Net.WebRequest.Create("http://" & _domain & "/settings/DeviceSettings.zhtml"), HttpWebRequest)
        request.Method = "GET"
        request.Credentials = New NetworkCredential(_httpUserName, _httpPassword)
        request.PreAuthenticate = True


        Dim response As HttpWebResponse = Nothing

        Try

            ' Get response 
            response = CType(request.GetResponse, HttpWebResponse)


            Console.WriteLine("Content length is {0}", response.ContentLength)
            Console.WriteLine("Content type is {0}", response.ContentType)

            ' Get the response stream into a reader
            Dim responseStream As IO.Stream = response.GetResponseStream()
            Dim reader As New IO.StreamReader(responseStream, System.Text.Encoding.UTF7)
            reader.ReadToEnd()
            response.Close()
            reader.Close()
        Catch wx As WebException
            ' ProtocolError covers HTTP error statuses such as an authorization failure. That case
            ' opens the credentials dialog, which receives this form. Other failures just show the
            ' message.
            If wx.Status = WebExceptionStatus.ProtocolError Then
                Dim cred As New Credentials()
                cred.SetIpForm = Me
                cred.ShowDialog()
                _authenticationFailed = True
            Else
                MsgBox(wx.Message)
                _authenticationFailed = True
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If response IsNot Nothing Then response.Close()
            ' This can recurse once per retry. Without a retry, a failure closes the form, and
            ' success leaves it open.
            If RetryAuthentication Then
                SendRequest()
            ElseIf _authenticationFailed Then
                Me.Close()
            End If
        End Try
    End Sub

    Private Sub SetIP_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the HTTP credentials when this form closes.
        _httpUserName = ""
        _httpPassword = ""
    End Sub

    Public Class UDPState
        'Used to encapsulate the IP and port information 
        'and hold  the socket for transmission and receiving
        Public Property RemoteEndPoint As IPEndPoint
        Public Property Client As UdpClient
    End Class

End Class
