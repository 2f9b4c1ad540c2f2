Imports System.Net
Imports System.Net.Sockets
Imports UPSDiscoveryLibrary

''' <summary>
''' Each job of the program, through its own forms, against devices on 127.x addresses. The
''' discovery address and ControlTest's address come from this project's App.config.
''' </summary>
Public Class DiscoveryTests
    ''' <summary>
    ''' Tests that discover through frmMain or UDPTest bind their responder at this address, so it
    ''' has to match the discovery address the program reads from App.config.
    ''' </summary>
    Private Const DiscoveryAddress As String = "127.0.0.21"
    Private Const PowerUnitReply As String = "PDU,00:0C:15:00:00:21,on,127.0.0.30,255.0.0.0,127.0.0.1,127.0.0.1,8081"
    ''' <summary>
    ''' This reply differs from the power unit's reply in its address, mask and gateway, so the row
    ''' assertions can tell which reply filled which row.
    ''' </summary>
    Private Const UPSReply As String = "UPS,00:0C:15:00:00:22, ,127.0.0.31,255.255.0.0,127.0.0.7,127.0.0.1,80"

    ''' <summary>The program keeps the last login in Globals; each test starts without one.</summary>
    Public Sub New()
        ' Cleared so that every test counting Credentials prompts sees each prompt asked. The
        ' assembly attribute runs tests one at a time, so no two tests share this state at once.
        Globals._httpUserName = ""
        Globals._httpPassword = ""
    End Sub

    ''' <summary>
    ''' Builds the eight settings fields that SetIP and Sequence are opened with, in the order of
    ''' the discovery reply fields, with the given address fourth and a blank third field.
    ''' </summary>
    Private Shared Function Settings(ByVal address As String) As String()
        Return {"PDU", "00:0C:15:00:00:21", " ", address, "255.0.0.0", "127.0.0.1", "127.0.0.1", "8081"}
    End Function

    ''' <summary>
    ''' Both replies go back to the sender's endpoint. The grid is expected to hold one row per
    ''' reply in arrival order, after exactly one Discover datagram.
    ''' </summary>
    <Fact>
    Public Sub Discover_ListsEveryDeviceThatReplies()
        Using responder As New UdpResponder(DiscoveryAddress, 54632, PowerUnitReply, UPSReply)
            Dim main As New frmMain()
            ' Discover runs on a form that is never shown, and the asserts follow at once, so it
            ' must have collected the replies by the time it returns.
            main.Discover()

            Assert.Equal({"Discover"}, responder.RequestTexts())
            Assert.Equal(2, main.DataGridView1.Rows.Count)
            Assert.Equal("PDU", main.DataGridView1.Rows(0).Cells("colName").Value)
            Assert.Equal("127.0.0.31", main.DataGridView1.Rows(1).Cells("colIPAddress").Value)
            Assert.Equal("127.0.0.7", main.DataGridView1.Rows(1).Cells("colGateway").Value)
        End Using
    End Sub

    <Fact>
    Public Sub UDPTest_ShowsTheFirstReply()
        Using responder As New UdpResponder(DiscoveryAddress, 54632, PowerUnitReply) With {.ReplyFrom = "127.0.0.24"}
            Dim form As New UDPTest()
            form.Show()
            ' The reply only shows up after Show, so messages are pumped until the label fills,
            ' for five seconds at most.
            PumpUntil(Function() form.lblReply.Text <> "")

            Assert.Equal({"Discover"}, responder.RequestTexts())
            Assert.Equal("PDU, 127.0.0.24, 00:0C:15:00:00:21", form.lblReply.Text)
            form.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The answerer first gives a wrong password, which HttpDevice refuses with 401, then the right
    ''' one. Asked being 2 right after New shows the prompting happens inside the constructor and
    ''' the dialog survives it.
    ''' </summary>
    <Fact>
    Public Sub SetIP_AsksAgainAfterAWrongPasswordThenSendsTheNewSettings()
        Using device As New HttpDevice("127.0.0.23"), responder As New UdpResponder("127.0.0.23", 54632, "OK"),
              answerer As New CredentialsAnswerer({"admin", "wrong"}, {"admin", "secret"})
            Dim dlg As New SetIP(Settings("127.0.0.23"))
            Assert.Equal(2, answerer.Asked)
            Assert.False(dlg.IsDisposed)
            Assert.Equal("127.0.0.23", dlg.txtIPAddress.Text)

            dlg.Show()
            dlg.txtGateway.Text = "127.0.0.9"
            dlg.btnAppy.PerformClick()

            Assert.Equal({"SetIP: ,127.0.0.23,255.0.0.0,127.0.0.9,127.0.0.1,"}, responder.RequestTexts())
            Assert.True(dlg.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub MainWindow_OpensSetIPForTheSelectedRowUnlessTheLoginIsCancelled()
        ' The UPS answers first, so row 1 is the power unit at 127.0.0.30.
        Using responder As New UdpResponder(DiscoveryAddress, 54632, UPSReply, PowerUnitReply), device As New HttpDevice("127.0.0.30")
            Dim main As New frmMain()
            main.Show()
            main.DataGridView1.CurrentCell = main.DataGridView1.Rows(1).Cells(0)
            ' An answerer with no answers cancels the first prompt, after which no SetIP form may
            ' be open.
            Using answerer As New CredentialsAnswerer()
                main.btnSetIP.PerformClick()
                Assert.Equal(1, answerer.Asked)
                Assert.Empty(Application.OpenForms.OfType(Of SetIP)())
            End Using
            ' With the right login, the single SetIP form must point back to the main window and
            ' show the selected row's address, locked against editing.
            Using answerer As New CredentialsAnswerer({"admin", "secret"})
                main.btnSetIP.PerformClick()
                Dim dlg As SetIP = Application.OpenForms.OfType(Of SetIP)().Single()
                Assert.Same(main, dlg.DiscoverForm)
                Assert.Equal("127.0.0.30", dlg.txtIPAddress.Text)
                Assert.False(dlg.txtIPAddress.Enabled)
            End Using
            main.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Serves the two pages Sequence reads, with fields joined by ChrW(255). The index page lists
    ''' outlet names A to E; the model name decides which outlets become rows, or whether the dialog
    ''' refuses.
    ''' </summary>
    Private Shared Function OutletDevice(ByVal address As String, ByVal model As String) As HttpDevice
        Dim device As New HttpDevice(address)
        Dim s As String = ChrW(255)
        device.Pages("/mobcfg.cgi") = String.Join(s, "PDU", "00:0C:15:00:00:21", address, "1.0", "0001", model, "", "")
        device.Pages("/idxcfg.cgi") = String.Join(s, "PDU", model, "A", "B", "C", "D", "E", "1", "1", "1", "1", "1", "OFF", "OFF", "OFF", "OFF", "OFF")
        Return device
    End Function

    ''' <summary>
    ''' Row 2 gets order 1 and row 0 gets order 2, so On posts outlet 5 then outlet 3, and Off posts
    ''' them in reverse. Rows left without an order are not posted. The posts must be at least 900
    ''' ms apart.
    ''' </summary>
    <Fact>
    Public Sub Sequence_SwitchesOnInOrderWithTheDelaysAndOffInReverse()
        Using device As HttpDevice = OutletDevice("127.0.0.25", "RLNK-SW715R"), answerer As New CredentialsAnswerer({"admin", "secret"})
            Dim dlg As New Sequence(Settings("127.0.0.25"))
            dlg.Show()
            ' This model gives five rows, one per listed name.
            Assert.Equal(5, dlg.DataGridView1.Rows.Count)
            dlg.DataGridView1.Rows(2).Cells("SequenceOrder").Value = 1
            dlg.DataGridView1.Rows(0).Cells("SequenceOrder").Value = 2

            dlg.btnSequence.PerformClick()
            Assert.Equal({"outlet=5&command=ON&OutletDelay=1", "outlet=3&command=ON&OutletDelay=1"}, device.Posts)
            Assert.True((device.PostTimes(1) - device.PostTimes(0)).TotalMilliseconds >= 900)

            device.Posts.Clear()
            dlg.btnSequenceOff.PerformClick()
            Assert.Equal({"outlet=3&command=OFF&OutletDelay=1", "outlet=5&command=OFF&OutletDelay=1"}, device.Posts)

            ' An unreachable device is reported, and the buttons work again.
            device.Dispose()
            dlg.btnSequence.PerformClick()
            ' The message box is closed by the answerer, so the click returns; the count of one
            ' shows the failure was reported once.
            Assert.Equal(1, answerer.OtherDialogs)
            Assert.True(dlg.btnSequence.Enabled)
            dlg.Close()
        End Using
    End Sub

    ''' <summary>
    ''' For this model name C is dropped. OutletIndex keeps the device numbering 3, 4, 6, 7,
    ''' skipping 5, while OutletNumber runs 3 to 6, so the two columns part from the third row on.
    ''' </summary>
    <Fact>
    Public Sub Sequence_ListsTheOutletsOfA620WithoutItsFifth()
        Using device As HttpDevice = OutletDevice("127.0.0.26", "RLNK-SW620R"), answerer As New CredentialsAnswerer({"admin", "secret"})
            Dim dlg As New Sequence(Settings("127.0.0.26"))
            dlg.Show()
            Dim rows = dlg.DataGridView1.Rows.Cast(Of DataGridViewRow)()

            Assert.Equal({"A", "B", "D", "E"}, rows.Select(Function(r) CStr(r.Cells("OutletName").Value)))
            Assert.Equal({3, 4, 6, 7}, rows.Select(Function(r) CInt(r.Cells("OutletIndex").Value)))
            Assert.Equal({3, 4, 5, 6}, rows.Select(Function(r) CInt(r.Cells("OutletNumber").Value)))
            dlg.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Sequence_RefusesAModelThatCannotBeSequenced()
        Using device As HttpDevice = OutletDevice("127.0.0.32", "RLNK-SW215-NS"), answerer As New CredentialsAnswerer({"admin", "secret"})
            ' Only the constructor runs: one warning is expected and the dialog disposes itself,
            ' so it is never shown.
            Dim dlg As New Sequence(Settings("127.0.0.32"))

            Assert.Equal(1, answerer.OtherDialogs)
            Assert.True(dlg.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' The body's address is the one the dialog edits and sends to, so each UPSSetIP test binds its
    ''' responder there.
    ''' </summary>
    Private Shared Function OpenUPSSetIP(ByVal address As String) As UPSSetIP
        Dim aUPS As New UPS()
        aUPS.BodySection.Body = New BodySection.Body_t With {.IPAddress = address, .SubnetMask = "255.0.0.0", .Gateway = "127.0.0.1"}
        Dim dlg As New UPSSetIP(aUPS)
        dlg.Show()
        Return dlg
    End Function

    <Fact>
    Public Sub UPSSetIP_SendsTheRequestAndCloses()
        Using responder As New UdpResponder("127.0.0.27", 53566, ChrW(&H80)), answerer As New CredentialsAnswerer({"admin", "secret"})
            Dim dlg As UPSSetIP = OpenUPSSetIP("127.0.0.27")
            dlg.txtSubnetMask.Text = "255.255.0.0"
            dlg.txtGateway.Text = "127.0.0.7"
            dlg.btnAppy.PerformClick()

            ' The expected bytes come from BodySection.SetIP with the edited mask and gateway, the
            ' answerer's login and the original address as destination. This checks what the
            ' dialog passes without restating the byte layout.
            Dim expected As New BodySection()
            expected.Body = New BodySection.Body_t With {.SubnetMask = "255.255.0.0", .Gateway = "127.0.0.7"}
            Assert.Equal(expected.SetIP("admin", "secret", "127.0.0.27"), responder.Requests.Single())
            Assert.True(dlg.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub UPSSetIP_RefusesAnInvalidAddressAndSendsNothing()
        Using responder As New UdpResponder("127.0.0.28", 53566, ChrW(&H80)), answerer As New CredentialsAnswerer({"admin", "secret"})
            Dim dlg As UPSSetIP = OpenUPSSetIP("127.0.0.28")
            ' An octet above 255 must be caught before sending: one message box, no datagram, and
            ' the form stays enabled for correction.
            dlg.txtIPAddress.Text = "999.0.0.1"
            dlg.btnAppy.PerformClick()

            Assert.Equal(1, answerer.OtherDialogs)
            Assert.Empty(responder.Requests)
            Assert.True(dlg.Enabled)

            ' A gateway that is no address is reported, and the form can be corrected.
            dlg.txtIPAddress.Text = "127.0.0.28"
            dlg.txtGateway.Text = "300.0.0.1"
            dlg.btnAppy.PerformClick()
            Assert.Equal(2, answerer.OtherDialogs)
            Assert.Empty(responder.Requests)
            Assert.True(dlg.Enabled)
            dlg.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UPSSetIP_ClosesWithoutSendingWhenTheLoginIsCancelled()
        ' The empty answerer cancels the login; the dialog must close with no message box and
        ' nothing sent.
        Using responder As New UdpResponder("127.0.0.29", 53566, ChrW(&H80)), answerer As New CredentialsAnswerer()
            Dim dlg As UPSSetIP = OpenUPSSetIP("127.0.0.29")
            dlg.btnAppy.PerformClick()

            Assert.Equal(0, answerer.OtherDialogs)
            Assert.Empty(responder.Requests)
            Assert.True(dlg.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ControlTest_LogsInWithTheChecksummedFrame()
        Dim listener As New TcpListener(IPAddress.Parse("127.0.0.22"), 60000)
        listener.Start()
        Dim form As New ControlTest()
        form.Show()
        form.btnLogin.PerformClick()

        ' A single Read may return fewer bytes, so reading loops until all 20 are in, and the
        ' five-second timeout stops a missing frame from hanging the test.
        Using client As TcpClient = listener.AcceptTcpClient()
            Dim frame(19) As Byte
            client.GetStream().ReadTimeout = 5000
            Dim count As Integer = 0
            Do While count < frame.Length
                count += client.GetStream().Read(frame, count, frame.Length - count)
            Loop
            ' The 20 bytes are five leading bytes, the 13 ASCII bytes of user|password and two
            ' trailing bytes, all given as literals.
            Assert.Equal(New Byte() {&HFE, &H10, &H0, &H2, &H2}.Concat(Text.Encoding.ASCII.GetBytes("user|password")).Concat({&H40, &HFF}), frame)
            Assert.True(form.btnOutlet1ON.Enabled)

            ' A ping and another frame that arrive in one read are both handled.
            Dim frames As Byte() = {&HFE, &H3, &H0, &H1, &H0, &H2, &HFF, &HFE, &H4, &H0, &H41, &H1, &H1, &H45, &HFF}
            ' Only the first frame gets an answer, the seven bytes read next. The second frame is
            ' only logged, in lowercase hex without padding.
            client.GetStream().Write(frames, 0, frames.Length)
            Dim answer(6) As Byte
            count = 0
            Do While count < answer.Length
                count += client.GetStream().Read(answer, count, answer.Length - count)
            Loop
            Assert.Equal(New Byte() {&HFE, &H3, &H0, &H1, &H10, &H12, &HFF}, answer)
            PumpUntil(Function() form.txtStatus.Text.Contains("fe 4 0 41 1 1 45 ff"))
            Assert.Contains("fe 4 0 41 1 1 45 ff", form.txtStatus.Text)
        End Using
        form.Close()
        listener.Stop()
    End Sub

    <Fact>
    Public Sub ControlTest_LogsAFailedConnectAndLetsLoginBeTriedAgain()
        ' Nothing listens yet, so the connect fails: the status must begin with "Error: " and the
        ' outlet buttons stay disabled, and a later click must still be able to log in.
        Dim form As New ControlTest()
        form.Show()
        form.btnLogin.PerformClick()
        Assert.StartsWith("Error: ", form.txtStatus.Text)
        Assert.False(form.btnOutlet1ON.Enabled)

        Dim listener As New TcpListener(IPAddress.Parse("127.0.0.22"), 60000)
        listener.Start()
        form.btnLogin.PerformClick()
        Using client As TcpClient = listener.AcceptTcpClient()
            Assert.True(form.btnOutlet1ON.Enabled)
        End Using
        form.Close()
        listener.Stop()
    End Sub

    <Fact>
    Public Sub IPTextBox_TakesDigitsDotsAndEditingKeysOnly()
        Dim box As New KeyProbe()

        Assert.True(box.Refuses("a"c))
        Assert.False(box.Refuses("7"c))
        Assert.False(box.Refuses("."c))
        ' ChrW(8) is backspace, one of the editing keys that must get through.
        Assert.False(box.Refuses(ChrW(8)))
    End Sub

    ''' <summary>
    ''' Subclassing reaches the protected OnKeyPress; Handled left True means the key was refused.
    ''' </summary>
    Private Class KeyProbe
        Inherits IPTextBox

        Public Function Refuses(ByVal key As Char) As Boolean
            Dim e As New KeyPressEventArgs(key)
            OnKeyPress(e)
            Return e.Handled
        End Function
    End Class

End Class
