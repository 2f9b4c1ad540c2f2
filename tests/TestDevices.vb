Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests stand up in place of a device: a UDP peer, a web server with Basic
''' authentication, and an answer to the Credentials dialog.
''' </summary>
Friend Module TestDevices
    Friend ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    ''' <summary>Pumps the calling thread's messages until the condition holds, for five seconds at most.</summary>
    Friend Sub PumpUntil(ByVal condition As Func(Of Boolean))
        Dim giveUp As Date = Now.AddSeconds(5)
        Do Until condition() OrElse Now > giveUp
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub
End Module

''' <summary>Records each datagram that reaches the address and answers it with the given replies.</summary>
Friend Class UdpResponder
    Implements IDisposable
    Private ReadOnly _udp As New UdpClient()
    Public ReadOnly Requests As New List(Of Byte())
    ''' <summary>When set, the replies come from this address instead, as a device's do when it answers a broadcast.</summary>
    Public ReplyFrom As String

    Public Sub New(ByVal address As String, ByVal port As Integer, ParamArray replies As String())
        _udp.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        _udp.Client.Bind(New IPEndPoint(IPAddress.Parse(address), port))
        Dim t As New Thread(
            Sub()
                Try
                    Do
                        Dim sender As New IPEndPoint(IPAddress.Any, 0)
                        Dim request As Byte() = _udp.Receive(sender)
                        SyncLock Requests
                            Requests.Add(request)
                        End SyncLock
                        Dim replier As UdpClient = If(ReplyFrom Is Nothing, _udp, New UdpClient(New IPEndPoint(IPAddress.Parse(ReplyFrom), 0)))
                        For Each reply As String In replies
                            replier.Send(Latin1.GetBytes(reply), reply.Length, sender)
                        Next
                        If replier IsNot _udp Then replier.Close()
                    Loop
                Catch ex As Exception
                End Try
            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Function RequestTexts() As String()
        SyncLock Requests
            Return Requests.Select(Function(r) Latin1.GetString(r)).ToArray()
        End SyncLock
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _udp.Close()
    End Sub
End Class

''' <summary>Serves pages on port 8081 to the user admin with the password secret, and records what is posted.</summary>
Friend Class HttpDevice
    Implements IDisposable
    Private ReadOnly _listener As New HttpListener()
    Public ReadOnly Pages As New Dictionary(Of String, String)
    Public ReadOnly Posts As New List(Of String)
    Public ReadOnly PostTimes As New List(Of Date)

    Public Sub New(ByVal address As String)
        _listener.Prefixes.Add("http://" & address & ":8081/")
        _listener.Start()
        _listener.BeginGetContext(AddressOf Serve, Nothing)
    End Sub

    Private Sub Serve(ByVal ar As IAsyncResult)
        Dim context As HttpListenerContext
        Try
            context = _listener.EndGetContext(ar)
            _listener.BeginGetContext(AddressOf Serve, Nothing)
        Catch ex As Exception
            Return
        End Try
        Dim page As String = "OK"
        If context.Request.Headers("Authorization") <> "Basic " & Convert.ToBase64String(Encoding.ASCII.GetBytes("admin:secret")) Then
            context.Response.StatusCode = 401
            context.Response.AddHeader("WWW-Authenticate", "Basic realm=""device""")
        ElseIf context.Request.HttpMethod = "POST" Then
            SyncLock Posts
                Posts.Add(New StreamReader(context.Request.InputStream).ReadToEnd())
                PostTimes.Add(Now)
            End SyncLock
        ElseIf Pages.ContainsKey(context.Request.Url.AbsolutePath) Then
            page = Pages(context.Request.Url.AbsolutePath)
        End If
        Dim data As Byte() = Latin1.GetBytes(page)
        context.Response.OutputStream.Write(data, 0, data.Length)
        context.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub
End Class

''' <summary>
''' Answers each Credentials dialog that opens on this thread with the next user name and password,
''' and cancels it once they have run out. Any other modal dialog, such as a message box, is
''' counted and closed.
''' </summary>
Friend Class CredentialsAnswerer
    Implements IDisposable
    Private WithEvents _timer As New System.Windows.Forms.Timer With {.Interval = 20}
    Private ReadOnly _answers As Queue(Of String())
    Public Asked As Integer
    Public OtherDialogs As Integer

    Public Sub New(ParamArray answers As String()())
        _answers = New Queue(Of String())(answers)
        _timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles _timer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible AndAlso Not TypeOf f Is Credentials).ToList()
            OtherDialogs += 1
            dialog.Close()
        Next
        For Each dialog As Credentials In Application.OpenForms.OfType(Of Credentials)().Where(Function(f) f.Visible AndAlso f.Tag Is Nothing).ToList()
            Asked += 1
            dialog.Tag = "answered"
            If _answers.Count = 0 Then
                dialog.btnCancel.PerformClick()
            Else
                Dim answer As String() = _answers.Dequeue()
                dialog.txtUserName.Text = answer(0)
                dialog.txtPassword.Text = answer(1)
                dialog.btnOK.PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
