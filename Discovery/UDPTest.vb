Imports System.Net.Sockets
Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>
''' Form that broadcasts "Discover" once when it loads and shows the first reply in lblReply.
''' </summary>
Public Class UDPTest
    ''' <summary>
    ''' Set by ReceiveCallback on an I/O thread and polled by ReceiveMessages, which stops waiting
    ''' and closes the socket once it is true.
    ''' </summary>
    Dim _messageReceived As Boolean = False

    Private Sub UDPTest_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs on a pool thread so the 100 ms polling loop never blocks the form's message loop.
        ThreadPool.QueueUserWorkItem(Sub() ReceiveMessages())
    End Sub

    Private Sub ReceiveMessages()

        Dim broadcast As New IPEndPoint(IPAddress.Parse(ConfigurationManager.AppSettings("DiscoveryAddress")), 54632)
        Dim udpSock As New UdpClient()
        udpSock.EnableBroadcast = True
        'Client to Server
        Dim CommBytes As Byte() = Encoding.ASCII.GetBytes("Discover")
        'Server Receive
        Dim receiveEndpoint As New IPEndPoint(IPAddress.Any, 54632)
        Dim s As New UDPState

        ' Not a bound port. Send binds the client to an ephemeral port, and EndReceive overwrites
        ' this endpoint with the sender's address.
        s.RemoteEndPoint = receiveEndpoint
        s.Client = udpSock


        udpSock.Send(CommBytes, CommBytes.Length, broadcast)

        ' Only one receive is posted, so only the first reply is read.
        udpSock.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), s)
        ' Disposing the form also ends the wait, so the socket is closed even if no reply comes.
        ' The pending receive then completes and throws inside ReceiveCallback, where the
        ' exception is caught.
        Do Until _messageReceived Or IsDisposed
            Thread.Sleep(100)
        Loop
        udpSock.Close()

    End Sub

    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        Dim u As UdpClient = CType(ar.AsyncState, UDPState).Client
        Dim e As IPEndPoint = CType(ar.AsyncState, UDPState).RemoteEndPoint

        Try
            Dim receiveBytes As Byte() = u.EndReceive(ar, e)
            Dim receiveString As String = Encoding.ASCII.GetString(receiveBytes)
            Dim parts() As String = receiveString.Split(","c)
            Dim row(2) As Object
            row(0) = parts(0)
            row(1) = e.Address.ToString
            row(2) = parts(1)
            ' Invoke is needed because the label belongs to the UI thread.
            Me.Invoke(New MethodInvoker(Sub() lblReply.Text = String.Join(", ", row)))
            _messageReceived = True

        Catch ex As SocketException

        Catch ex As Exception

        End Try
    End Sub

    Public Class UDPState
        'Used to encapsulate the IP and port information 
        'and hold  the socket for transmission and receiving
        Public Property RemoteEndPoint As IPEndPoint
        Public Property Client As UdpClient
    End Class

End Class
