' Shows a networked outlet controller's outlets in a grid and switches the chosen outlets on or
' off in order, pausing between each. The constructor builds a host string from a settings array
' and calls SendRequest. SendRequest reads one configuration page to learn the model, then calls
' GetControls, which reads a second page into Outlet objects bound to the grid. The two button
' handlers copy each row's delay and order back into those objects, sort a copy by SeqOrder, and
' post one command per sequenced outlet through SendOutletCommand. HTTP credentials live in shared
' Globals fields that every request reads.
Imports System.Net
Imports System.IO
Imports System.Text

Partial Public Class Sequence
    Private _DHCP As Boolean
    Private _IPAddress As String
    Private _SubnetMask As String
    Private _Gateway As String
    Private _DNS1 As String

    Private _httpPort As String
    Private _modelNumber As String
    Private _domain As String
    ''' <summary>
    ''' Bound to DataGridView1 as its data source. GetControls replaces it, and the button handlers
    ''' change its items in place.
    ''' </summary>
    Private _outlets As List(Of Outlet) = New List(Of Outlet)
    Private _authenticationFailed As Boolean
    ''' <summary>
    ''' Five slots filled from the same fields that supply the outlets' delays. For the model group
    ''' with four outlets, only the first four slots are set.
    ''' </summary>
    Private _delays As Integer() = New Integer(4) {}
    Private _maxControls As Integer

    ''' <summary>
    ''' IPSettings needs at least eight entries: index 2 is "on" for DHCP, and 3 to 7 hold address,
    ''' mask, gateway, DNS and HTTP port; indexes 0 and 1 are not read here.
    ''' </summary>
    Sub New(ByVal IPSettings As String())
        ' This call is required by the designer
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Globals._httpUserName = ""
        ' Both are cleared, so the first request goes out with an empty user name and password.
        Globals._httpPassword = ""

        If (IPSettings(2) = "on") Then
            _DHCP = True
        Else
            _DHCP = False
        End If

        _IPAddress = IPSettings(3)
        _SubnetMask = IPSettings(4)
        _Gateway = IPSettings(5)
        _DNS1 = IPSettings(6)
        _httpPort = IPSettings(7)

        ' A port of 8080 gives "<address>:8080". A port of 80, zero, a negative value or a
        ' non-numeric string leaves the bare address.
        _domain = _IPAddress
        Dim port As Integer = 0
        If (Integer.TryParse(_httpPort, port)) Then
            If ((port > 0) And (port <> 80)) Then
                _domain += ":" & port
            End If
        End If

        ' SendRequest sets _modelNumber, which the Select below and GetControls both depend on.
        SendRequest()

        ' The first two model groups do nothing here, as does any other model. Only the third
        ' group gets the message and closes the form.
        Select Case _modelNumber
            Case "RLNK-SW715R", "RLNK-SW715R-NS"
            Case "RLNK-SW620R", "RLNK-SW620R-NS"
            Case "RLNK-MON115-NS", "RLNK-MON120-NS", "RLNK-SW215-NS", "RLNK-SW220-NS"
                MsgBox("This device cannot be sequenced.")
                Close()
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Checked in the Finally block of SendRequest; when True, the request runs again.
    ''' </summary>
    Public Property RetryAuthentication As Boolean
    Sub SendRequest()

        ' Both flags are reset at the start of every attempt, so a retry is not decided by the
        ' previous attempt's outcome.
        _authenticationFailed = False
        RetryAuthentication = False

        Dim request As HttpWebRequest = CType(WebRequest.Create("http://" & _domain & "/mobcfg.cgi"), HttpWebRequest)
        request.Method = "GET"
        request.Credentials = New NetworkCredential(Globals._httpUserName, Globals._httpPassword)
        request.PreAuthenticate = True



        Dim response As HttpWebResponse = Nothing
        Try


            response = CType(request.GetResponse(), HttpWebResponse)
            Console.WriteLine("Content length is {0}", response.ContentLength)
            Console.WriteLine("Content type is {0}", response.ContentType)

            Dim receiveStream As Stream = response.GetResponseStream()
            ' The body is decoded as UTF-7 and split on a single separator character into
            ' positional fields.
            Dim readStream As New StreamReader(receiveStream, System.Text.Encoding.UTF7)
            Dim pageSource As String = readStream.ReadToEnd()

            response.Close()
            readStream.Close()

            Dim lineParts() As String = pageSource.Split("ÿ"c)


            ' The model comes from field 5 only when there are at least eight fields. Otherwise
            ' _modelNumber keeps its earlier value, and on the first call GetControls then returns
            ' an empty list.
            If (lineParts.Length >= 8) Then
                _modelNumber = lineParts(5)
            End If

            DataGridView1.AutoGenerateColumns = False

            ' This must come after _modelNumber is set, because GetControls chooses its field
            ' layout by model.
            _outlets = GetControls()


            Dim outletSequenceComboBoxCol As DataGridViewComboBoxColumn = CType(DataGridView1.Columns("SequenceOrder"), DataGridViewComboBoxColumn)

            ' The combo box offers 0 for "Not Sequenced", then 1 to N. With five outlets the
            ' values are 0 through 5.
            Dim sequenceOptions As List(Of SequenceOption) = New List(Of SequenceOption)
            sequenceOptions.Add(New SequenceOption(0, "Not Sequenced"))


            For i As Integer = 1 To _outlets.Count
                sequenceOptions.Add(New SequenceOption(i, i.ToString))
            Next

            ' The value type comes from the first option's boxed Integer, so cell values compare
            ' as integers with Outlet.SeqOrder.
            outletSequenceComboBoxCol.ValueType = sequenceOptions.Item(0).value.GetType
            outletSequenceComboBoxCol.DataSource = sequenceOptions
            outletSequenceComboBoxCol.ValueMember = "value"
            outletSequenceComboBoxCol.DisplayMember = "displayText"
            DataGridView1.DataSource = _outlets

        Catch e As WebException
            ' A protocol error means the server answered with an HTTP error status, such as a
            ' refused login. Any other failure is rethrown to the caller.
            If (e.Status = WebExceptionStatus.ProtocolError) Then
                Dim dlg As Credentials = New Credentials()

                ' The dialog is handed this form so it can reach RetryAuthentication before it
                ' closes.
                dlg.SequenceForm = Me
                dlg.ShowDialog()

                ' Set only after the dialog closes. The Finally block closes the form on this flag
                ' unless a retry was requested.
                _authenticationFailed = True
            Else
                Throw e
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If response IsNot Nothing Then response.Close()
            ' A retry calls SendRequest again from inside Finally, which resets both flags and
            ' repeats the whole load.
            If (RetryAuthentication = True) Then
                SendRequest()
            ElseIf (_authenticationFailed = True) Then
                Me.Close()
            End If

        End Try
    End Sub
    'gets the status of the controls on the device
    Private Function GetControls() As List(Of Outlet)
        Dim request As HttpWebRequest = CType(WebRequest.Create("http://" & _domain & "/idxcfg.cgi"), HttpWebRequest)
        request.Method = "GET"
        request.Credentials = New NetworkCredential(Globals._httpUserName, Globals._httpPassword)
        request.PreAuthenticate = True
        Try
            Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)

            Dim receiveStream As Stream = response.GetResponseStream()
            Dim readStream As New StreamReader(receiveStream, System.Text.Encoding.UTF7)

            Dim pageSource As String = readStream.ReadToEnd()

            response.Close()
            readStream.Close()

            Dim lineParts() As String = pageSource.Split("ÿ"c)

            Dim outlets As List(Of Outlet) = New List(Of Outlet)

            Select Case _modelNumber
                Case "RLNK-SW715R", "RLNK-SW715R-NS"
                    ' Layout used here: names are at fields 2 to 6, delays at 7 to 11, and further
                    ' per-outlet values at 12 to 16. The first argument is the device outlet
                    ' number 3 to 7 and the last is a row number. At least 17 fields are needed,
                    ' and CInt throws on a non-numeric delay.
                    outlets.Add(New Outlet(3, lineParts(2), True, CInt(lineParts(7)), lineParts(12), 3))
                    outlets.Add(New Outlet(4, lineParts(3), True, CInt(lineParts(8)), lineParts(13), 4))
                    outlets.Add(New Outlet(5, lineParts(4), True, CInt(lineParts(9)), lineParts(14), 5))
                    outlets.Add(New Outlet(6, lineParts(5), True, CInt(lineParts(10)), lineParts(15), 6))
                    outlets.Add(New Outlet(7, lineParts(6), True, CInt(lineParts(11)), lineParts(16), 7))
                    _delays(0) = CInt(lineParts(7))
                    _delays(1) = CInt(lineParts(8))
                    _delays(2) = CInt(lineParts(9))
                    _delays(3) = CInt(lineParts(10))
                    _delays(4) = CInt(lineParts(11))
                    _maxControls = outlets.Count

                Case "RLNK-SW620R", "RLNK-SW620R-NS"
                    ' Device outlet 5, which uses fields 4, 9 and 14, is left out, and the last
                    ' argument is renumbered 3 to 6.
                    outlets.Add(New Outlet(3, lineParts(2), True, CInt(lineParts(7)), lineParts(12), 3))
                    outlets.Add(New Outlet(4, lineParts(3), True, CInt(lineParts(8)), lineParts(13), 4))
                    outlets.Add(New Outlet(6, lineParts(5), True, CInt(lineParts(10)), lineParts(15), 5))
                    outlets.Add(New Outlet(7, lineParts(6), True, CInt(lineParts(11)), lineParts(16), 6))
                    _delays(0) = CInt(lineParts(7))
                    _delays(1) = CInt(lineParts(8))
                    _delays(2) = CInt(lineParts(10))
                    _delays(3) = CInt(lineParts(11))
                    _maxControls = outlets.Count
                ' These models, and any unlisted model, produce an empty list.
                Case "RLNK-MON115-NS", "RLNK-MON120-NS"
                Case "RLNK-SW215-NS", "RLNK-SW220-NS"
                Case Else

            End Select

            Return outlets
        Catch e As WebException

            Throw e
        Catch ex As Exception
            Throw ex

        End Try
    End Function
    'sends the action to turn the outlets on and off
    Private Function SendOutletCommand(ByVal o As Outlet, ByVal command As String) As Boolean
        Dim request As HttpWebRequest = CType(WebRequest.Create("http://" & _domain & "/OutletSubmit.cgi"), HttpWebRequest)
        request.Method = "POST"
        request.Credentials = New NetworkCredential(Globals._httpUserName, Globals._httpPassword)
        request.PreAuthenticate = True
        Try


            Dim encoding As System.Text.ASCIIEncoding = New ASCIIEncoding() 'Use UTF8Encoding for XML and UTF8

            ' Outlet 4, command "ON" and delay 2 give "outlet=4&command=ON&OutletDelay=2". The
            ' values are integers and fixed words, so no URL encoding is applied.
            Dim postData As String = String.Format("outlet={0}&command={1}&OutletDelay={2}", o.OutletIndex, command, o.Delay)

            Dim byteData() As Byte = encoding.GetBytes(postData)
            request.ContentType = "application/x-www-form-urlencoded"

            Dim newStream As Stream = request.GetRequestStream()
            newStream.Write(byteData, 0, byteData.Length)
            newStream.Close()


            Dim response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
            Dim receiveStream As Stream = response.GetResponseStream()
            Dim readStream As New StreamReader(receiveStream, System.Text.Encoding.UTF7)

            ' The reply body is read and discarded. The function returns True whenever no
            ' exception is thrown.
            readStream.ReadToEnd()

            response.Close()
            readStream.Close()
            Return True

        Catch e As WebException

            Throw e
        Catch ex As Exception
            Throw ex

        End Try
    End Function

    Private Sub btnSequence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSequence.Click
        Me.Cursor = Cursors.WaitCursor
        btnSequence.Enabled = False
        btnSequenceOff.Enabled = False
        Dim count As Integer = 0
        For Each row As DataGridViewRow In DataGridView1.Rows
            ' Each row is matched to its Outlet by OutletIndex. count ends as the number of rows
            ' with an order above zero.
            Dim thisIndex As Integer = CInt(row.Cells(DataGridView1.Columns("OutletIndex").Index).Value)
            Dim thisDelay As Integer = CInt(row.Cells(DataGridView1.Columns("Delay").Index).Value)
            Dim thisOrder As Integer = CInt(row.Cells(DataGridView1.Columns("SequenceOrder").Index).Value)

            For Each o As Outlet In _outlets
                If (o.OutletIndex = thisIndex) Then
                    o.Delay = thisDelay
                    o.SeqOrder = thisOrder

                    If (thisOrder > 0) Then
                        count += 1
                    End If
                End If
            Next


        Next
        ' Repaints the form before the loop below blocks the UI thread.
        Me.Refresh()

        ' The copy is sorted so that the grid's bound list keeps its row order.
        Dim sortedOutlets As List(Of Outlet) = New List(Of Outlet)
        For Each o As Outlet In _outlets
            sortedOutlets.Add(o)
        Next

        ' Sorts ascending by SeqOrder. Unsequenced outlets (order 0) come first and are skipped by
        ' the loop.
        Sorting(Of Outlet).SortList(sortedOutlets, "SeqOrder")

        Dim finalCount As Integer = 0
        Try
            For Each o As Outlet In sortedOutlets
                If (o.SeqOrder > 0) Then
                    finalCount += 1
                    If (SendOutletCommand(o, "ON")) Then
                        ' Delay is in seconds, and there is no pause after the last sequenced
                        ' outlet. With orders 1, 2, 3 and delays 2, 5, 1, the loop sleeps 2 s,
                        ' then 5 s, then sends the third command and stops.
                        If (finalCount < count) Then
                            Threading.Thread.Sleep(o.Delay * 1000)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The first failed post ends the loop, so later outlets are not switched. The buttons
            ' are re-enabled either way.
            MsgBox(ex.Message)
        End Try
        btnSequence.Enabled = True
        btnSequenceOff.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnSequenceOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSequenceOff.Click
        Dim count As Integer = 0
        Me.Cursor = Cursors.WaitCursor
        btnSequence.Enabled = False
        btnSequenceOff.Enabled = False
        For Each row As DataGridViewRow In DataGridView1.Rows
            Dim thisIndex As Integer = CInt(row.Cells(DataGridView1.Columns("OutletIndex").Index).Value)
            Dim thisDelay As Integer = CInt(row.Cells(DataGridView1.Columns("Delay").Index).Value)
            Dim thisOrder As Integer = CInt(row.Cells(DataGridView1.Columns("SequenceOrder").Index).Value)

            For Each o As Outlet In _outlets
                If (o.OutletIndex = thisIndex) Then
                    o.Delay = thisDelay
                    o.SeqOrder = thisOrder

                    If (thisOrder > 0) Then
                        count += 1
                    End If
                End If
            Next
        Next
        Me.Refresh()


        Dim sortedOutlets As List(Of Outlet) = New List(Of Outlet)
        For Each o As Outlet In _outlets
            sortedOutlets.Add(o)
        Next

        ' Descending order switches the highest-numbered outlet off first, and each outlet's own
        ' delay follows its command.
        Sorting(Of Outlet).SortList(sortedOutlets, "SeqOrder desc")

        Dim finalCount As Integer = 0
        Try
            For Each o As Outlet In sortedOutlets
                If (o.SeqOrder > 0) Then
                    finalCount += 1
                    If (SendOutletCommand(o, "OFF")) Then
                        If (finalCount < count) Then
                            ' The same rule as switching on: no pause after the last outlet. Here
                            ' the last outlet is the one with order 1.
                            Threading.Thread.Sleep(o.Delay * 1000)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        btnSequence.Enabled = True
        btnSequenceOff.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' One choice in the SequenceOrder combo box. value holds the boxed Integer order and
    ''' displayText the label shown.
    ''' </summary>
    Private Class SequenceOption
        Public Property value As Object
        Public Property displayText As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal value As Object, ByVal displayText As String)
            Me.value = value
            Me.displayText = displayText
        End Sub
    End Class

    Public Class Sorting(Of ItemType)
        ''' <summary>
        ''' A null or empty expression leaves the list unchanged. Otherwise the expression is passed
        ''' to DynamicComparer, in the form the handlers use: a property name, optionally followed
        ''' by "desc".
        ''' </summary>
        Public Shared Sub SortList(ByRef source As List(Of ItemType), ByVal SortExpression As String)
            If Not String.IsNullOrEmpty(SortExpression) Then
                Dim comparer As DynamicComparer.DynamicComparer(Of ItemType) = New DynamicComparer.DynamicComparer(Of ItemType)(SortExpression)
                source.Sort(comparer)
            End If
        End Sub
    End Class

End Class
