' Main takes the user, password and optional model from the arguments, starts the discovery, UPS
' and control servers on background threads, and then runs the HTTP server on the main thread, so
' the process lives only as long as ServeHttp. The fields in _powerUnit and _ups are shared. A
' SetIP datagram or an accepted UPS request overwrites them, so the next Discover reply shows the
' new settings, and the HTTP pages are built from the same fields. Log locks _outletStates while
' it writes, so lines from different threads don't interleave.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports UPSDiscoveryLibrary

''' <summary>
''' Stand-in for the networked devices that Discovery configures: a rack power unit at 127.0.0.2
''' (discovery and SetIP over UDP 54632, its web pages over HTTP, the control port TCP 60000) and a
''' UPS at 127.0.0.3 (UDP 53566). It keeps its state in memory and prints every request it handles.
''' Start: DeviceStandIn.exe user password [model], the model RLNK-SW715R by default.
''' </summary>
Module DeviceStandIn
    Private ReadOnly PowerUnitAddress As IPAddress = IPAddress.Parse("127.0.0.2")
    Private ReadOnly UPSAddress As IPAddress = IPAddress.Parse("127.0.0.3")
    Private ReadOnly Separator As String = ChrW(255)
    Private _user As String
    Private _password As String
    Private _model As String = "RLNK-SW715R"
    ' Discovery reply fields: name, MAC, DHCP "on", IP address, subnet mask, gateway, DNS, HTTP port.
    Private ReadOnly _powerUnit As String() = {"PowerUnit", "00:0C:15:00:00:02", " ", "127.0.0.2", "255.0.0.0", "127.0.0.1", "127.0.0.1", "8080"}
    Private ReadOnly _ups As String() = {"UPS", "00:0C:15:00:00:03", " ", "127.0.0.3", "255.0.0.0", "127.0.0.1", "127.0.0.1", "80"}
    ' Outlets 3 to 7 of the power unit.
    Private ReadOnly _outletNames As String() = {"Server", "Switch", "Router", "Storage", "Monitor"}
    Private ReadOnly _outletDelays As Integer() = {2, 2, 2, 2, 2}
    Private ReadOnly _outletStates As String() = {"OFF", "OFF", "OFF", "OFF", "OFF"}

    Sub Main(ByVal args As String())
        If args.Length < 2 Then
            Console.WriteLine("Usage: DeviceStandIn.exe user password [model]")
            Return
        End If
        _user = args(0)
        _password = args(1)
        If args.Length > 2 Then _model = args(2)

        Start(AddressOf ServeDiscovery)
        Start(AddressOf ServeUPS)
        Start(AddressOf ServeControl)
        Log("model " & _model & ", HTTP on port " & _powerUnit(7))
        ServeHttp()
    End Sub

    Private Sub Start(ByVal work As ThreadStart)
        Dim t As New Thread(work)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Log(ByVal text As String)
        SyncLock _outletStates
            Console.WriteLine(Date.Now.ToString("HH:mm:ss.fff") & " " & text)
        End SyncLock
    End Sub

    Private Function Hex(ByVal data As IEnumerable(Of Byte)) As String
        Return String.Join(" ", data.Select(Function(b) b.ToString("x2")))
    End Function

    Private Sub ServeDiscovery()
        Dim udp As New UdpClient(New IPEndPoint(PowerUnitAddress, 54632))
        Do
            Dim client As New IPEndPoint(IPAddress.Any, 0)
            Dim request As String = Encoding.ASCII.GetString(udp.Receive(client))
            Log("UDP 54632 from " & client.ToString() & ": " & request)
            If request = "Discover" Then
                For Each device As String() In {_powerUnit, _ups}
                    Reply(udp, client, String.Join(",", device))
                Next
            ElseIf request.StartsWith("SetIP:") Then
                Dim fields As String() = request.Substring(6).Split(","c)
                _powerUnit(2) = If(fields(0) = "on", "on", " ")
                Array.Copy(fields, 1, _powerUnit, 3, 4)
                Reply(udp, client, "OK")
            End If
        Loop
    End Sub

    Private Sub Reply(ByVal udp As UdpClient, ByVal client As IPEndPoint, ByVal text As String)
        Dim data As Byte() = Encoding.ASCII.GetBytes(text)
        udp.Send(data, data.Length, client)
        Log("  answered: " & text)
    End Sub

    ''' <summary>
    ''' Decodes the request that BodySection.SetIP builds and answers with one TokenSection byte.
    ''' </summary>
    Private Sub ServeUPS()
        Dim udp As New UdpClient()
        udp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        udp.Client.Bind(New IPEndPoint(UPSAddress, 53566))
        Do
            Dim client As New IPEndPoint(IPAddress.Any, 0)
            Dim data As Byte() = udp.Receive(client)
            Log("UDP 53566 from " & client.ToString() & ": " & Hex(data))
            Dim at As Integer = 2
            Dim user As String = ReadText(data, at)
            Dim password As String = ReadText(data, at)
            Dim dhcp As Boolean = data(at) = 1
            Dim address As String = New IPAddress(data.Skip(at + 1).Take(4).ToArray()).ToString()
            Dim mask As String = New IPAddress(data.Skip(at + 5).Take(4).ToArray()).ToString()
            Dim gateway As String = New IPAddress(data.Skip(at + 9).Take(4).ToArray()).ToString()
            Log(String.Format("  token {0:x2} (command {1}), encryption {2:x2}, user {3}, DHCP {4}, IP {5}, mask {6}, gateway {7}",
                              data(0), data(0) And 15, data(1), user, dhcp, address, mask, gateway))
            Dim token As New TokenSection()
            token.Direction = True
            token.ErrorBit = Not (user = _user And password = _password)
            If Not token.ErrorBit Then
                _ups(2) = If(dhcp, "on", " ")
                _ups(3) = address
                _ups(4) = mask
                _ups(5) = gateway
            End If
            udp.Send(New Byte() {token.toByte()}, 1, client)
            Log(If(token.ErrorBit, "  refused: wrong credentials", "  UPS settings changed"))
        Loop
    End Sub

    Private Function ReadText(ByVal data As Byte(), ByRef at As Integer) As String
        Dim length As Integer = data(at)
        ReadText = Encoding.ASCII.GetString(data, at + 1, length)
        at += length + 1
    End Function

    ''' <summary>
    ''' The control port: a frame is FE, length, 00, command and data, checksum, FF.
    ''' </summary>
    Private Sub ServeControl()
        Dim listener As New TcpListener(PowerUnitAddress, 60000)
        listener.Start()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Log("TCP 60000: client connected")
            Start(Sub() ServeControlClient(client))
        Loop
    End Sub

    Private Sub ServeControlClient(ByVal client As TcpClient)
        Dim stream As NetworkStream = client.GetStream()
        Dim pinger As New Timer(Sub() SendFrame(stream, "ping", 1, 0), Nothing, 5000, 5000)
        Try
            Dim buffer(1023) As Byte
            Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
            Do While count > 0
                Dim frame As Byte() = buffer.Take(count).ToArray()
                Log("TCP 60000 received: " & Hex(frame))
                Select Case frame(3)
                    Case 1
                        Log("  ping answered")
                    Case 2
                        SendFrame(stream, "login reply", 2, 2, 1)
                    Case &H80
                        SendFrame(stream, "outlet 1 on", &H41, 1, 1)
                    Case &H41
                        SendFrame(stream, "outlet 1 off", &H41, 1, 0)
                End Select
                count = stream.Read(buffer, 0, buffer.Length)
            Loop
        Catch ex As IOException
        End Try
        pinger.Dispose()
        client.Close()
        Log("TCP 60000: client gone")
    End Sub

    Private Sub SendFrame(ByVal stream As NetworkStream, ByVal what As String, ParamArray body As Byte())
        Dim frame As New List(Of Byte) From {&HFE, CByte(body.Length + 1), 0}
        frame.AddRange(body)
        frame.Add(CByte(frame.Sum(Function(b) CInt(b)) And 127))
        frame.Add(&HFF)
        Try
            stream.Write(frame.ToArray(), 0, frame.Count)
            Log("  sent " & what & ": " & Hex(frame))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ServeHttp()
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & _powerUnit(7) & "/")
        listener.Start()
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim request As HttpListenerRequest = context.Request
            Dim page As String = Nothing
            Dim expected As String = "Basic " & Convert.ToBase64String(Encoding.ASCII.GetBytes(_user & ":" & _password))
            If request.Headers("Authorization") <> expected Then
                context.Response.StatusCode = 401
                context.Response.AddHeader("WWW-Authenticate", "Basic realm=""PowerUnit""")
                page = "Unauthorized"
            Else
                Select Case request.Url.AbsolutePath
                    Case "/settings/DeviceSettings.zhtml"
                        page = "<html><body>Device Settings</body></html>"
                    Case "/mobcfg.cgi"
                        page = String.Join(Separator, _powerUnit(0), _powerUnit(1), _powerUnit(3), "1.0", "0001", _model, "", "")
                    Case "/idxcfg.cgi"
                        page = String.Join(Separator, {_powerUnit(0), _model}.Concat(_outletNames).Concat(_outletDelays.Select(Function(d) d.ToString())).Concat(_outletStates))
                    Case "/OutletSubmit.cgi"
                        Dim form As New Dictionary(Of String, String)
                        For Each pair As String In New StreamReader(request.InputStream).ReadToEnd().Split("&"c)
                            form(pair.Split("="c)(0)) = pair.Split("="c)(1)
                        Next
                        Dim index As Integer = CInt(form("outlet")) - 3
                        _outletStates(index) = form("command")
                        _outletDelays(index) = CInt(form("OutletDelay"))
                        Log(String.Format("OUTLET {0} {1} (delay {2})", form("outlet"), form("command"), form("OutletDelay")))
                        page = "OK"
                    Case Else
                        context.Response.StatusCode = 404
                        page = "Not Found"
                End Select
            End If
            Log(String.Format("HTTP {0} {1} from {2}: {3} {4}", request.HttpMethod, request.Url.PathAndQuery, request.RemoteEndPoint, context.Response.StatusCode, page.Replace(Separator, "|")))
            Dim data As Byte() = Encoding.GetEncoding(28591).GetBytes(page)
            context.Response.ContentLength64 = data.Length
            context.Response.OutputStream.Write(data, 0, data.Length)
            context.Response.Close()
        Loop
    End Sub

End Module
