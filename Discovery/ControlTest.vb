' Drives a form that talks to a device over TCP port 60000, using the host named by the
' ControlTestAddress app setting. The login button builds a checksummed frame, connects if needed,
' sends the frame, saves the client's stream in a field and starts a background thread that polls
' the same client for incoming frames. The outlet buttons write fixed frames on that saved stream,
' so they rely on a login having set it first. All log text, from either thread, goes through
' WriteToLog, which moves it onto the UI thread. Closing the form stops the reader thread before
' the client is closed.
Option Strict Off

Imports System.Net.Sockets

Imports System.IO
Imports System.Text
Imports System.Threading

Public Class ControlTest
    Private _IPSettings As New List(Of String())
    ''' <summary>
    ''' Points back at WriteToLog, so Invoke can rerun that method on the UI thread.
    ''' </summary>
    Private WriteStatus As DelegateWriteStatus = New DelegateWriteStatus(AddressOf WriteToLog)
    Private tcp As New TcpClient
    ''' <summary>
    ''' Set only by the login handler, and the outlet handlers write through it.
    ''' </summary>
    Private stream As NetworkStream
    Private tcpListener As TcpListener
    ''' <summary>
    ''' Background reader started by login, which FormClosing aborts.
    ''' </summary>
    Private listener As Thread

    Public Delegate Sub DelegateWriteStatus(MsgString As String)

#Region "P/Invoke"
    Private Declare Function Wow64DisableWow64FsRedirection Lib "Kernel32.dll" (ByRef OldValue As Long) As Long
    Private Declare Function Wow64RevertWow64FsRedirection Lib "Kernel32.dll" (ByRef OldValue As Long) As Long
#End Region

    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click

        Dim rxdata(251) As Byte

        'Login
        Dim LoginHeader As Byte() = {&HFE, &H10, &H0, &H2, &H2}
        Dim LoginDetails As Byte() = Encoding.ASCII.GetBytes("user|password")
        Dim LoginChecksum As Byte() = {&H0, &HFF}
        Dim LoginMessage As Byte()
        Dim LoginCommand As Byte() = {&HFE, &H9, &H0, &H20, &H1, &H1, &H1, &H0, &H0, &H0, &H0, &H2A, &HFF}
        Dim i As Integer = 0
        Dim sum As Integer


        ' The checksum covers the header and the login text, but not the two checksum bytes
        ' themselves.
        For i = 0 To LoginHeader.Length - 1
            sum += LoginHeader(i)
        Next
        For i = 0 To LoginDetails.Length - 1
            sum += LoginDetails(i)
        Next

        ' Only the low seven bits of the sum are kept, so a sum of 300 gives 300 And 127 = 44. The
        ' second checksum byte stays &HFF and closes the frame.
        LoginChecksum(0) = sum And 127

        LoginMessage = LoginHeader.Concat(LoginDetails).Concat(LoginChecksum).ToArray()

        ' A failed connect is logged and ends the handler, so no stream is saved and no listener
        ' starts.
        Try
            If Not tcp.Connected Then
                tcp.Connect(ConfigurationManager.AppSettings("ControlTestAddress"), 60000)
            End If
        Catch ex As Exception
            WriteToLog("Error: " & ex.Message + vbCrLf)
            Exit Sub
        End Try


        If tcp.Connected Then
            stream = tcp.GetStream()
            stream.Write(LoginMessage, 0, LoginMessage.Length)
        End If

        If rxdata(5) = 1 Then
            WriteToLog("Logged In!" & vbCrLf)
        End If

        ' A second click keeps the listener that is already reading the stream.
        If listener Is Nothing OrElse Not listener.IsAlive Then
            listener = New Threading.Thread(AddressOf PingListener)
            listener.Start()
        End If

        btnOutlet1ON.Enabled = True
        btO1OFF.Enabled = True

    End Sub


    Private Sub PingListener()

        Dim pingresponse As Byte() = {&HFE, &H3, &H0, &H1, &H10, &H12, &HFF}

        Try
            Dim nwStream As NetworkStream = tcp.GetStream()
            ' Polls every 2 ms while the client reports it is connected. Any exception, such as a
            ' read on a closed socket, is swallowed and silently ends the thread.
            Do While (tcp.Connected)
                nwStream = tcp.GetStream()
                If (nwStream.CanRead And nwStream.DataAvailable) Then


                    ' VB array bounds are inclusive, so this holds ReceiveBufferSize + 1 bytes.
                    ' The read below fills at most ReceiveBufferSize of them.
                    Dim myReadBuffer(tcp.ReceiveBufferSize) As Byte
                    Dim SaveString As String = ""
                    Dim ASCIIString As String = ""
                    Dim i As Integer = 0


                    For i = 0 To tcp.ReceiveBufferSize - 1
                        myReadBuffer(i) = 0
                    Next

                    Dim count As Integer = nwStream.Read(myReadBuffer, 0, tcp.ReceiveBufferSize)
                    Dim start As Integer = 0

                    ' Each pass takes one frame of the bytes read, up to its &HFF byte, which ends
                    ' every frame this form sends. Text starts after the frame's five header bytes.
                    Do While start < count
                        SaveString = ""
                        ASCIIString = ""
                        ' If no &HFF is found, the For ends with i = count, so start becomes count
                        ' + 1 and the outer loop stops, while the partial frame is still logged.
                        ' For example, count 10 with &HFF at index 6 logs bytes 0 to 6, then
                        ' starts the next frame at 7.
                        For i = start To count - 1
                            If myReadBuffer(i) <> 255 Then
                                SaveString = SaveString & String.Format("{0:x}", myReadBuffer(i))
                                If i - start > 4 Then
                                    ASCIIString = ASCIIString & Encoding.ASCII.GetString(myReadBuffer, i, 1)
                                End If
                                SaveString = SaveString & " "
                            Else
                                SaveString = SaveString & String.Format("{0:x}", myReadBuffer(i))
                                If i - start > 4 Then
                                    ASCIIString = ASCIIString & Encoding.ASCII.GetString(myReadBuffer, i, 1)
                                End If
                                SaveString = SaveString & " "
                                Exit For
                            End If
                        Next

                        SaveString = SaveString & vbCrLf & vbCrLf
                        ASCIIString = ASCIIString & vbCrLf & vbCrLf

                        ' A frame whose fourth byte is 1 is answered with the fixed pingresponse
                        ' instead of having its hex logged. Its text part is logged either way.
                        If myReadBuffer(start + 3) = 1 Then
                            nwStream.Write(pingresponse, 0, pingresponse.Length)
                        Else
                            WriteToLog(SaveString)
                        End If
                        WriteToLog(ASCIIString)
                        start = i + 1
                    Loop

                End If
                Threading.Thread.Sleep(2)
            Loop
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ControlTest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Any exception from stopping tcpListener is ignored, so the rest of the shutdown still
        ' runs.
        Try
            tcpListener.Stop()
        Catch ex As Exception
        End Try

        ' Abort is repeated until the thread reports it is no longer alive, so the client below is
        ' closed only after reading has stopped.
        Do While listener IsNot Nothing AndAlso listener.IsAlive
            listener.Abort()
        Loop

        tcp.Close()

    End Sub


    Private Sub WriteToLog(strText As String)
        ' When called from the listener thread, Invoke blocks until the UI thread has appended the
        ' text.
        If Me.InvokeRequired Then
            Me.Invoke(WriteStatus, strText)
        Else
            txtStatus.AppendText(strText)
        End If
    End Sub


    Private Sub btnOutlet1ON_Click(sender As Object, e As EventArgs) Handles btnOutlet1ON.Click

        Dim command As Byte() = {&HFE, &HA, &H0, &H80, &H2, &H30, &H30, &H30, &H31, &H7C, &H39, &H39, &H39, &HFF}

        Try
            If tcp.Connected Then
                ' Writes on the stream saved at login, and a write failure is caught and logged
                ' below.
                stream.Write(command, 0, command.Length)
                btO1OFF.Enabled = True
            Else
                btnLogin.Enabled = True
                WriteToLog("Connection closed" & vbCrLf)
            End If
        Catch ex As Exception
            WriteToLog("Error: " & ex.Message + vbCrLf)
        End Try
    End Sub


    Private Sub btO1OFF_Click(sender As Object, e As EventArgs) Handles btO1OFF.Click

        Dim command As Byte() = {&HFE, &H9, &H0, &H41, &H1, &H1, &H0, &H0, &H0, &H0, &H0, &H4A, &HFF}

        Try
            If tcp.Connected Then
                stream.Write(command, 0, command.Length)
                btnOutlet1ON.Enabled = True
            Else
                btnOutlet1ON.Enabled = False
                btnLogin.Enabled = True
                WriteToLog("Connection closed" & vbCrLf)
                btnOutlet1ON.Enabled = False
                btnLogin.Enabled = True
            End If
        Catch ex As Exception
            ' On a write error the buttons return to their pre-login state, so the user can log in
            ' again.
            WriteToLog("Error: " & ex.Message + vbCrLf)
            btnOutlet1ON.Enabled = False
            btnLogin.Enabled = True
            btO1OFF.Enabled = False
        End Try
    End Sub


End Class
