' Configures a networked device over Ethernet: it connects to an IP address, reads the device's
' identity and network settings, changes its node ID or IP address, and uploads compiled program
' files. Connect_Click first checks the address with a HOSTLINK "IR*" request over HTTP on port
' 9080. On success it calls RefreshIP, which opens the Modbus TCP connection on port 502, and
' enables Timer3, whose ticks poll registers through UpdatePumpStructure and ModbusRead2 and
' refresh the status labels. The ID, IP and upload handlers refuse to run until
' CurrentPumpData.PumpOnline is True. All methods share CurrentPumpData and the tcpCon/Stream and
' tcpConTLS/FileStream connection pairs.
Imports System.IO
Imports System.Text
Imports System.Net.Sockets
Imports System.Threading
Imports System.Net.NetworkInformation
Imports System.Net


Public Class FormMain
    ''' <summary>
    ''' Becomes True on the first timer tick that sees the device online and is never set back to
    ''' False here, so the label turns red only after the device has been online at least once.
    ''' </summary>
    Dim WasOnline As Boolean

    Private Sub FormMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "ACS/Supervisor Network Config Tool - Version " & VbSwRev
    End Sub

    ''' <summary>
    ''' Each Close has its own Try, so a connection that was never opened (still Nothing) or is
    ''' already closed cannot stop the others from being closed.
    ''' </summary>
    Private Sub FormMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        Try
            tcpCon.Close()
        Catch ex As Exception
        End Try
        Try
            Stream.Close()
        Catch ex As Exception
        End Try
        Try
            tcpConTLS.Close()
        Catch ex As Exception
        End Try
        Try
            FileStream.Close()
        Catch ex As Exception
        End Try
    End Sub


    'Refresh IP addresses after setting IP
    Public Sub RefreshIP()
        ' Reconnects Modbus from scratch. It clears the online, valid and fail-count state, closes
        ' the old Modbus stream, pings briefly, reconnects if the ping succeeds, and then warns if
        ' the target IP belongs to this PC.
        Dim HostName As String = Dns.GetHostName
        Dim AddLen As Integer = Dns.GetHostByName(HostName).AddressList.Length
        ' VB array bounds are inclusive, so this holds AddLen + 1 entries; the loops below fill
        ' and check only indices 0 to AddLen - 1.
        Dim strIPaddress(AddLen) As String
        Dim i As Int16
        Dim Ping As System.Net.NetworkInformation.Ping
        Dim Pinger As PingReply

        For i = 0 To AddLen - 1
            strIPaddress(i) = Dns.GetHostByName(HostName).AddressList(i).ToString
        Next

        Cursor = Cursors.WaitCursor
        ' These are reset before reconnecting so that stale data and old failure counts from the
        ' previous connection do not carry over into the new one.
        CurrentPumpData.PumpOnline = False
        CurrentPumpData.PumpDataValid = False
        CurrentPumpData.IOfailCount = 0

        Try
            tcpCon.Close()
        Catch ex As Exception
        End Try
        Try
            Stream.Close()
        Catch ex As Exception
        End Try

        Ping = New System.Net.NetworkInformation.Ping
        System.Windows.Forms.Application.DoEvents()
        ' The 10 ms timeout only suits a device that is already known to answer, since
        ' Connect_Click has already pinged it with longer timeouts; on failure the device is left
        ' offline with no message.
        Pinger = Ping.Send(CurrentPumpData.IPaddress, 10)
        If Pinger.Status = IPStatus.Success Then
            MakeTCPconnection()
        Else
            CurrentPumpData.PumpOnline = False
        End If

        ' This check runs after the connection attempt, so a conflicting address still gets a
        ' connection attempt before the user is warned.
        For i = 0 To AddLen - 1
            If strIPaddress(i) = CurrentPumpData.IPaddress Then
                MessageBox.Show("Host PC has claimed this IP address")
            End If
        Next

        Cursor = Cursors.Default
    End Sub

    'Establishes TCP connection if for tcpControl(0) that will be used for Modbus coms
    Public Sub MakeTCPconnection()
        ' A new TcpClient is made each time, because RefreshIP closes the previous one before
        ' calling here.
        tcpCon = New TcpClient

        Try
            tcpCon.SendTimeout = 1000
            tcpCon.ReceiveTimeout = 1000
            ' Port 502 is the standard Modbus TCP port. Any failure to connect, timeouts included,
            ' is reported as an address conflict, with the IP shown as the message box caption.
            tcpCon.Connect(CurrentPumpData.IPaddress, 502)
        Catch ex As Exception
            MessageBox.Show("IP Address Conflict", CurrentPumpData.IPaddress)
            CurrentPumpData.PumpOnline = False
            Exit Sub
        End Try

        Try
            Stream = tcpCon.GetStream()
        Catch ex As Exception
            MessageBox.Show("Can't create stream", CurrentPumpData.IPaddress)
            CurrentPumpData.PumpOnline = False
            Exit Sub
        End Try

        Try
            ' PumpOnline becomes True only when the stream can both read and write; every failure
            ' path above leaves it False instead.
            If Stream.CanWrite = True And Stream.CanRead = True Then
                CurrentPumpData.PumpOnline = True
            Else
                CurrentPumpData.PumpOnline = False
            End If
        Catch ex As Exception
            CurrentPumpData.PumpOnline = False
        End Try
    End Sub

    'Establishes TCP connection for tcpControl(1) used for file upload with TLS host
    Public Sub MakeTCPconnectionFileUpload()
        ' In VB a String compared with Nothing is also equal to "", so an empty address is refused
        ' here too.
        If (CurrentPumpData.IPaddress = Nothing) Then
            MsgBox("IP address offline; must establish connection first." + vbCrLf + "Press the Connect button above.")
        Else

            ' This constructor connects at once and sits outside the Try, so a refused or
            ' unreachable port throws to the caller; SendFileBtn_Click catches that.
            tcpConTLS = New TcpClient(CurrentPumpData.IPaddress, 9080)

            Try
                FileStream = tcpConTLS.GetStream()
            Catch ex As Exception
                MessageBox.Show("Can't create stream", CurrentPumpData.IPaddress)
                CurrentPumpData.PumpOnline = False
                Exit Sub
            End Try

            Try
                If FileStream.CanWrite = True And FileStream.CanRead = True Then
                    CurrentPumpData.PumpOnline = True
                Else
                    CurrentPumpData.PumpOnline = False
                End If
            Catch ex As Exception
                CurrentPumpData.PumpOnline = False
            End Try
        End If
    End Sub



    ' Modbus Read Function - TCP
    Public Function ModbusRead2(ByVal TransID As UInt16, ByVal Address As UInt16, ByVal NumWords As UInt16, ByVal Words As Integer()) As Boolean

        ' Sends one Modbus "read holding registers" request and copies NumWords big-endian words
        ' into Words, which must hold at least NumWords items. The function returns True only on
        ' success. Every early exit returns the Boolean default of False; only write or read
        ' exceptions also mark the device offline.
        Dim counter As Integer

        ' This exits without assigning a result, so the caller sees False.
        If CurrentPumpData.PumpOnline = False Then
            Exit Function
        End If

        'set up command
        Dim SendArray(11) As Byte
        ' The 12-byte request is a 7-byte MBAP header (transaction ID big-endian, protocol ID 0,
        ' length 6, unit ID 0) followed by function 3, the start offset and the word count.
        SendArray(0) = Math.Floor(TransID / 256)
        SendArray(1) = (TransID Mod 256)
        SendArray(2) = 0
        SendArray(3) = 0
        SendArray(4) = 0
        SendArray(5) = 6
        SendArray(6) = 0
        SendArray(7) = 3
        ' The register number is 1-based but the request offset is 0-based. Example: Address 1513
        ' becomes offset 1512 = 0x05E8, giving bytes 5 and 232.
        SendArray(8) = Math.Floor((Address - 1) / 256)
        SendArray(9) = ((Address - 1) Mod 256)
        SendArray(10) = Math.Floor(NumWords / 256)
        SendArray(11) = (NumWords Mod 256)

        'Send command
        Try
            Stream.Write(SendArray, 0, SendArray.Length)
        Catch ex As Exception
            CurrentPumpData.PumpOnline = False
            Exit Function
        End Try

        'Wait for response
        Stream.ReadTimeout = 500
        counter = 0
        ' A busy-wait bounded by iterations, not by time. If no data arrives within 100000 polls
        ' the function returns False and PumpOnline is left unchanged, so UpdatePumpStructure's
        ' fail counter decides when to go offline.
        Do
            If Stream.DataAvailable Then Exit Do
            counter += 1
            If counter > 100000 Then
                Exit Function
            End If
        Loop

        'Read Response
        Dim ReceivedBytes(tcpCon.Available) As Byte
        ' The array has Available + 1 elements, one more than the bytes read. The length check
        ' below allows for that extra element.
        Try
            Stream.Read(ReceivedBytes, 0, tcpCon.Available)
        Catch ex As Exception
            CurrentPumpData.PumpOnline = False
            Exit Function
        End Try

        'Convert Response
        Dim WordCount As Int16 = 0
        ' A valid reply is 9 header bytes (MBAP, function, byte count) plus 2 bytes per word, so
        ' data starts at index 9. With the extra element the array length is NumWords*2 + 10; for
        ' 3 words the reply is 15 bytes and the array is 16.
        Dim ByteCount As Int16 = 9 'start of read data

        'Return false if data invalid
        If (TransID <> 256 * ReceivedBytes(0) + ReceivedBytes(1)) Or (ReceivedBytes.Length <> NumWords * 2 + 10) Then
            Exit Function
        End If

        'Produce Return Data

        While WordCount < NumWords
            ' Each word is high byte first. Example: bytes 0x41 and 0x43 combine to 256*65 + 67 =
            ' 16707.
            Words(WordCount) = 256 * ReceivedBytes(ByteCount) + ReceivedBytes(ByteCount + 1)
            WordCount += 1
            ByteCount += 2
        End While
        ' Any successful read clears the consecutive-failure count that UpdatePumpStructure keeps.
        If CurrentPumpData.IOfailCount > 0 Then CurrentPumpData.IOfailCount = 0
        Return True

    End Function

    ' Updates pump Datastructure info.  Called by Timer3 when online
    Public Sub UpdatePumpStructure()

        ' Ten elements cover the largest read below, which is 9 words. Every call passes a
        ' transaction ID equal to the register address minus 1000 (for example 1947 uses 947), so
        ' each reply can be matched to its request.
        Dim data(9) As Integer 'array to read Modbus TCP data words into

        'Read First block of data
        If Not ModbusRead2(513, 1513, 3, data) Then GoTo fail

        CurrentPumpData.Hour = data(0)
        CurrentPumpData.Minute = data(1)
        CurrentPumpData.Second = data(2)

        CurrentPumpData.Year = data(0)
        CurrentPumpData.Month = data(1)
        CurrentPumpData.Day = data(2)
        CurrentPumpData.DateAndTime = CurrentPumpData.Month.ToString & "/" & CurrentPumpData.Day.ToString & "/" & CurrentPumpData.Year.ToString & "  " & CurrentPumpData.Hour.ToString & ":" & CurrentPumpData.Minute.ToString & ":" & CurrentPumpData.Second.ToString

        'read module id
        If Not ModbusRead2(947, 1947, 3, data) Then GoTo fail 'ACS registers: 947-949
        ' Each of the three registers holds one ASCII code. "ACS" is tried first; if it is not
        ' found, a second read looks for "SVR", and any other result counts as a failed update.
        If (data(0) = Asc("A") And data(1) = Asc("C") And data(2) = Asc("S")) Then
            CurrentPumpData.ID1 = data(0)
            CurrentPumpData.ID2 = data(1)
            CurrentPumpData.ID3 = data(2)
        ElseIf Not ModbusRead2(7, 1007, 3, data) Then 'Supervisor registers: 7-9
            GoTo fail
        ElseIf (data(0) = Asc("S") And data(1) = Asc("V") And data(2) = Asc("R")) Then
            CurrentPumpData.ID1 = data(0)
            CurrentPumpData.ID2 = data(1)
            CurrentPumpData.ID3 = data(2)
        Else
            GoTo fail
        End If



        'read IP for display
        If Not ModbusRead2(14, 1014, 9, data) Then GoTo fail
        ' One 9-word read fills the port, the four subnet mask octets and the four gateway octets,
        ' each highest octet first. SetIP_SVR later writes these values back.
        CurrentPumpData.Port = data(0)
        CurrentPumpData.SubnetMask3 = data(1)
        CurrentPumpData.SubnetMask2 = data(2)
        CurrentPumpData.SubnetMask1 = data(3)
        CurrentPumpData.SubnetMask0 = data(4)
        CurrentPumpData.Gateway3 = data(5)
        CurrentPumpData.Gateway2 = data(6)
        CurrentPumpData.Gateway1 = data(7)
        CurrentPumpData.Gateway0 = data(8)

        ' PumpDataValid is True only when all four reads and the identity check succeed in this
        ' same pass.
        CurrentPumpData.PumpDataValid = True
        If CurrentPumpData.IOfailCount > 0 Then CurrentPumpData.IOfailCount = 0
        Exit Sub

' Failures are counted across ticks. The 6th consecutive failure (count 6 > 5) marks the device
' offline and resets the count. Any success, here or in ModbusRead2, sets the count back to zero.
fail: ' record that a read failed and update online status
        CurrentPumpData.PumpDataValid = False
        CurrentPumpData.IOfailCount = CurrentPumpData.IOfailCount + 1
        If CurrentPumpData.IOfailCount > 5 Then
            CurrentPumpData.PumpOnline = False
            CurrentPumpData.IOfailCount = 0
        End If
    End Sub

    ''' <summary>
    ''' Builds the target IP from the four numeric controls, refuses an address owned by this PC,
    ''' pings it up to six times, and then sends the HOSTLINK "IR*" query. A reply starting with
    ''' "IR" supplies the node ID, starts polling and opens the Modbus connection through RefreshIP.
    ''' </summary>
    Private Sub Connect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Connect.Click

        'IP address checking variables
        Dim HostName As String = Dns.GetHostName
        Dim AddLen As Integer = Dns.GetHostByName(HostName).AddressList.Length
        Dim strIPaddress(AddLen) As String
        Dim i As Int16
        Dim xmlhttp As Object
        Dim Accessurl As String
        Dim responseData As String
        Dim responseText As String = Nothing
        Dim ping As New System.Net.NetworkInformation.Ping
        Dim Pinger As PingReply
        Dim conncount As Int16


        For i = 0 To AddLen - 1
            strIPaddress(i) = Dns.GetHostByName(HostName).AddressList(i).ToString
        Next

        Cursor = Cursors.WaitCursor

        'IP address checking
        conncount = 0
        CurrentPumpData.IPaddress = IPbyte3.Value.ToString & "." & IPbyte2.Value.ToString & "." & IPbyte1.Value.ToString & "." & IPbyte0.Value.ToString

        For i = 0 To AddLen - 1
            If strIPaddress(i) = CurrentPumpData.IPaddress Then
                MessageBox.Show("Host PC has claimed this IP address")
                GoTo skip
            End If
        Next

        'Try to establish http connection
        On Error Resume Next 'Try to establish http connection

        ' Errors are suppressed only while the COM object is created, so that a missing ProgID
        ' falls through to the older one. If both fail, xmlhttp stays Nothing and the check below
        ' exits.
        xmlhttp = CreateObject("MSXML2.XMLHTTP")
        If Err.Number <> 0 Then
            xmlhttp = CreateObject("MSXML.XMLHTTPRequest")
            MsgBox("Error 0 has occured while creating a MSXML.XMLHTTPRequest object")
        End If
        On Error GoTo 0

        If xmlhttp Is Nothing Then
            MsgBox("For some reason I wasn't able to make a MSXML2.XMLHTTP object")
            Exit Sub
        End If

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/IR*"

        System.Windows.Forms.Application.DoEvents()

        ' One initial ping plus up to five retries, each with a 2.5 s timeout; the loop stops at
        ' the first success.
        Pinger = ping.Send(CurrentPumpData.IPaddress, 2500)

        Do Until Pinger.Status = IPStatus.Success Or conncount >= 5
            Pinger = ping.Send(CurrentPumpData.IPaddress, 2500)
            conncount = conncount + 1
        Loop

        If Pinger.Status = IPStatus.Success Then
            ' The request is synchronous (async = False), so Send returns only after the reply
            ' arrives.
            ' A failed request, such as a closed port 9080, leaves responseText Nothing.
            On Error Resume Next
            Call xmlhttp.Open("GET", Accessurl, False)
            responseData = xmlhttp.Send
            responseText = xmlhttp.responseText
            On Error GoTo 0
            If responseText IsNot Nothing AndAlso responseText.StartsWith("IR") Then
                'Connection success: enable pump timer and display information  
                Timer3.Enabled = True
                ' CR and LF are removed, then any I, R or * is trimmed from both ends. Example:
                ' "IR0A*" + CRLF becomes "0A", which Timer3_Tick later parses as hex.
                CurrentPumpData.Node = responseText.Replace(vbCr, "").Replace(vbLf, "").Trim(New Char() {"I"c, "R"c, "*"c})
                RefreshIP()
            Else
                MsgBox("ACS/Supervisor not detected", MsgBoxStyle.OkOnly)
                GoTo skip
            End If
        Else
            CurrentPumpData.PumpOnline = False
        End If

        'Connection Failed
        If CurrentPumpData.PumpOnline = False Then
            ' This is reached when the ping failed, or when RefreshIP could not open the Modbus
            ' connection.
            MsgBox("Connection to " & CurrentPumpData.IPaddress & " failed", MsgBoxStyle.OkOnly)
        End If
skip:
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so each tick blocks the form for the duration of
    ''' UpdatePumpStructure's Modbus reads.
    ''' </summary>
    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick

        'Update Information
        UpdatePumpStructure()

        'Update online status - turns green when first connected, then can disconnect and will still look online, will go red if physically disconnect from ACS
        If (CurrentPumpData.PumpOnline = False And WasOnline = True) Then
            ' This repeats on every tick while the device stays offline, because WasOnline is
            ' never cleared.
            OnlineStatus.Text = "Offline"
            OnlineStatus.BackColor = Color.Red
            tcpCon.Close()
            Stream.Close()

        ElseIf CurrentPumpData.PumpOnline = True Then
            WasOnline = True
            OnlineStatus.Text = "Online"
            OnlineStatus.BackColor = Color.LimeGreen
        End If

        If (CurrentPumpData.ID1 = Asc("A") And CurrentPumpData.ID2 = Asc("C") And CurrentPumpData.ID3 = Asc("S")) Then
            ModuleType.Text = "ACS Module Connected"
        ElseIf (CurrentPumpData.ID1 = Asc("S") And CurrentPumpData.ID2 = Asc("V") And CurrentPumpData.ID3 = Asc("R")) Then
            ModuleType.Text = "Supervisor Module Connected"
        Else
            ModuleType.Text = "Unknown Device Connected"
        End If

        ' The node string from Connect_Click is read as hexadecimal. Example: "0A" is shown as 10.
        NodeVal.Text = Convert.ToInt32(CurrentPumpData.Node, 16).ToString

    End Sub

    ''' <summary>
    ''' Sends the HOSTLINK "IW" command with the new node ID as two hex digits. Success is reported
    ''' only when the reply starts with "IW"; any other reply gives no message.
    ''' </summary>
    Private Sub setIDbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setIDbtn.Click

        Dim NewID As String
        Dim xmlhttp As Object
        Dim Accessurl As String
        Dim responseData As String
        Dim responseText As String


        'Check online
        If CurrentPumpData.PumpOnline = False Then
            MsgBox("IP address offline; must establish connection first." + vbCrLf + "Press the Connect button above.")
            Exit Sub
        End If

        'Add 0 to beginning
        If NewNodeVal.Value < 16 Then
            ' Hex gives no leading zero, so values below 16 are padded. Example: 10 gives "0A",
            ' and 200 gives "C8".
            NewID = "0" + Hex(NewNodeVal.Value)
        Else
            NewID = Hex(NewNodeVal.Value)
        End If

        'Try to establish http connection
        On Error Resume Next 'Try to establish http connection

        xmlhttp = CreateObject("MSXML2.XMLHTTP")
        If Err.Number <> 0 Then
            xmlhttp = CreateObject("MSXML.XMLHTTPRequest")
            MsgBox("Error 0 has occured while creating a MSXML.XMLHTTPRequest object")
        End If
        On Error GoTo 0

        If xmlhttp Is Nothing Then
            MsgBox("For some reason I wasn't able to make a MSXML2.XMLHTTP object")
            Exit Sub
        End If

        ' The node ID is set through HTTP on port 9080, not through the Modbus connection.
        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/IW" & NewID & "*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText
        If responseText.StartsWith("IW") Then
            MsgBox("Set Device ID Successful, ACS module must be power cycled to take effect.", MsgBoxStyle.OkOnly)
        End If


    End Sub

    ''' <summary>
    ''' Encodes each new octet as four hex digits and passes them to the routine for the detected
    ''' module. Any device not identified as "ACS", unknown devices included, takes the Supervisor
    ''' path.
    ''' </summary>
    Private Sub setIPbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles setIPbtn.Click

        Dim NewIP0, NewIP1, NewIP2, NewIP3 As String

        If CurrentPumpData.PumpOnline = False Then
            MsgBox("IP address offline; must establish connection first." + vbCrLf + "Press the Connect button above.")
            Exit Sub
        End If

        ' Example: 10 gives "000A", and 192 gives "00C0". Values up to 255 always yield four
        ' digits.
        If NewIPbyte3.Value < 16 Then
            NewIP3 = "000" + Hex(NewIPbyte3.Value)
        Else
            NewIP3 = "00" + Hex(NewIPbyte3.Value)
        End If

        If NewIPbyte2.Value < 16 Then
            NewIP2 = "000" + Hex(NewIPbyte2.Value)
        Else
            NewIP2 = "00" + Hex(NewIPbyte2.Value)
        End If

        If NewIPbyte1.Value < 16 Then
            NewIP1 = "000" + Hex(NewIPbyte1.Value)
        Else
            NewIP1 = "00" + Hex(NewIPbyte1.Value)
        End If

        If NewIPbyte0.Value < 16 Then
            NewIP0 = "000" + Hex(NewIPbyte0.Value)
        Else
            NewIP0 = "00" + Hex(NewIPbyte0.Value)
        End If

        'Acs Module or supervisor module
        If CurrentPumpData.ID1 = Asc("A") And CurrentPumpData.ID2 = Asc("C") And CurrentPumpData.ID3 = Asc("S") Then
            SetIP_ACS(NewIP0, NewIP1, NewIP2, NewIP3)
        Else
            SetIP_SVR(NewIP0, NewIP1, NewIP2, NewIP3)
        End If


    End Sub

    ''' <summary>
    ''' Lets the user pick the file for SendFileBtn_Click and stores its full path in the FileName
    ''' text box.
    ''' </summary>
    Private Sub FileUploadBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileUploadBtn.Click


        'Open file dialog box to select a co5 file to upload
        Dim OpenFileDialog1 = New OpenFileDialog()
        OpenFileDialog1.Title = "Open File Dialog"

        If FileName.Text <> "FileName" Then
            ' After a first pick, the stored full file path is used as the starting location;
            ' "FileName" is the placeholder text before any pick.
            OpenFileDialog1.InitialDirectory = FileName.Text
        Else
            OpenFileDialog1.InitialDirectory = "C:\"
        End If
        OpenFileDialog1.Filter = "All files (*.*)|*.*|All files (*.*)|*.*"
        ' FilterIndex is 1-based, so 2 selects the second filter entry.
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.RestoreDirectory = False 'set to false, initial directory set above is overridden if this is true

        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FileName.Text = OpenFileDialog1.FileName
        End If

    End Sub

    ''' <summary>
    ''' Streams a compiled program line by line over a raw TCP connection on port 9080. The first
    ''' line must be "TL5 Compiled Code", which opens the connection and sends the handshake. Each
    ''' line starting "01:" to "06:" is turned into a framed command and sent, and every send waits
    ''' for one reply. The upload ends with "CS" and then "Quit", after which both connections are
    ''' closed.
    ''' </summary>
    Private Sub SendFileBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendFileBtn.Click
        Dim filePath As String
        Dim buffer() As Byte
        Dim bytesRead As Integer
        Dim response As String
        Dim fullLine As String = Nothing
        Dim cmd As String = Nothing
        Dim data As String
        Dim TL5cmd As String = Nothing
        Dim TL5flag = False
        Dim goodLines = 0
        Dim ProgBarCount = 0


        If CurrentPumpData.PumpOnline = False Then
            MsgBox("IP address offline; must establish connection first." + vbCrLf + "Press the Connect button above.")
            Exit Sub
        End If


        'File name given
        filePath = FileName.Text

        'Open input file and read and as long as characters
        If System.IO.File.Exists(filePath) = True Then
            Dim objReader As New System.IO.StreamReader(filePath)
            'loop through file line by line
            Do While objReader.Peek() <> -1

                'Convert line to appropriate CMD
                fullLine = objReader.ReadLine()
                ' Only an exact match counts as the header. Until it is seen TL5flag stays False,
                ' and the ElseIf below rejects the file.
                If (fullLine = "TL5 Compiled Code") Then 'start TL5 code with a connection to HT op
                    TL5flag = True
                    Try
                        MakeTCPconnectionFileUpload()
                    Catch ex As Exception
                        MsgBox("Connection to " & CurrentPumpData.IPaddress & " failed")
                        objReader.Close()
                        Exit Sub
                    End Try
                    'Send Connection command
                    buffer = System.Text.Encoding.ASCII.GetBytes("GET /TLcomm" + vbCrLf + vbCrLf + vbCrLf)
                    ' The handshake is an HTTP-style request line followed by three CRLF pairs;
                    ' one reply is read before any program line is sent.
                    FileStream.Write(buffer, 0, buffer.Length)
                    ' New Byte(256) has 257 elements, so each reply read takes at most 257 bytes.
                    buffer = New Byte((16) * 16) {}
                    response = String.Empty
                    bytesRead = FileStream.Read(buffer, 0, buffer.Length)
                    response = System.Text.Encoding.ASCII.GetString(buffer, 0, bytesRead)
                ElseIf TL5flag = False Then
                    MsgBox("Wrong file type! Expecting .CO5")
                    objReader.Close()
                    Exit Sub
                ElseIf fullLine.StartsWith("01:") Then
                    ' The two-digit prefix picks the command; the text after the three-character
                    ' prefix becomes its data.
                    cmd = "CZ"
                ElseIf fullLine.StartsWith("02:") Then
                    cmd = "CF"
                ElseIf fullLine.StartsWith("03:") Then
                    cmd = "Wm"
                ElseIf fullLine.StartsWith("04:") Then
                    cmd = "Wu"
                ElseIf fullLine.StartsWith("05:") Then
                    cmd = "CT"
                ElseIf fullLine.StartsWith("06:") Then
                    cmd = "WF"
                ElseIf (fullLine.StartsWith("CHECKSUM")) Then 'Skip sending the header line
                    GoTo nextLine
                ElseIf (fullLine.StartsWith("FIRMWARE")) Then 'Skip sending the header line
                    GoTo nextLine
                Else
                    ' A line with no known prefix ends the upload: nothing more is sent, CS included.
                    MsgBox("File format error")
                    objReader.Close()
                    FileStream.Close()
                    tcpConTLS.Close()
                    FileSendProgress.Value = 0
                    Exit Sub
                End If

                'load data string
                data = fullLine.Substring(3)
                ' The header line also reaches this point with cmd still Nothing, so it is framed
                ' as well, but the goodLines check below keeps it from being sent.
                TL5cmd = cmd + data

                TL5cmd = appendFCS(CurrentPumpData.Node, TL5cmd) + vbCrLf
                'convert to bytes and send line and get response and reset buffer
                buffer = System.Text.Encoding.ASCII.GetBytes(TL5cmd)

                ' goodLines is 0 only for the header line, so this skips just that line. Each
                ' later line is written and then waits for one reply, keeping the sender in step
                ' with the device.
                If goodLines > 0 Then
                    FileStream.Write(buffer, 0, buffer.Length)
                    buffer = New Byte((16) * 16) {}
                    response = String.Empty
                    bytesRead = FileStream.Read(buffer, 0, buffer.Length)
                    response = System.Text.Encoding.ASCII.GetString(buffer, 0, bytesRead)
                End If

nextLine:
                ' CHECKSUM and FIRMWARE lines jump here, so they are counted and advance the
                ' progress bar even though nothing is sent for them.
                If TL5flag Then
                    goodLines += 1
                    ProgBarCount += 1
                    ' The bar steps once per 22 lines counted.
                    If ProgBarCount = 22 Then
                        ProgBarCount = 0
                        FileSendProgress.PerformStep() 'smallest byte count when loading program is 22
                    End If
                End If
                fullLine = fullLine + vbCrLf
            Loop
            ' goodLines > 1 means at least one line came after the header; only then is the
            ' closing "CS" frame sent.
            If TL5flag And goodLines > 1 Then
                TL5cmd = "CS"
                TL5cmd = appendFCS(CurrentPumpData.Node, TL5cmd) + vbCrLf
                'convert to bytes and send line and get response and reset buffer
                buffer = System.Text.Encoding.ASCII.GetBytes(TL5cmd)
                FileStream.Write(buffer, 0, buffer.Length)
                buffer = New Byte((16) * 16) {}
                response = String.Empty
                bytesRead = FileStream.Read(buffer, 0, buffer.Length)
                response = System.Text.Encoding.ASCII.GetString(buffer, 0, bytesRead)
            End If
            ' "Quit" ends the session, and its reply is read before the streams are closed.
            buffer = System.Text.Encoding.ASCII.GetBytes("Quit" + vbCrLf)
            FileStream.Write(buffer, 0, buffer.Length)
            buffer = New Byte((16) * 16) {}
            response = String.Empty
            bytesRead = FileStream.Read(buffer, 0, buffer.Length)
            response = System.Text.Encoding.ASCII.GetString(buffer, 0, bytesRead)

            objReader.Close()    'close
            FileStream.Close()
            tcpConTLS.Close()
            FileSendProgress.Value = 0

            'TL5 file upload successful-- power cycling needed:
            MsgBox("File upload successful!. Power cycle ACS module to take effect!")

        Else
            MsgBox("File Does Not Exist!")
        End If


    End Sub


    ' Used by Send Command Function and Sentence Builder Function
    Public Function appendFCS(ByRef ID As String, ByRef cmd As String) As String

        'Add ID and '@' symbol to beginning of cmd string
        cmd = "@" + ID + cmd

        'Convert computed fcs string to ASCII from hex
        Dim tmpFCS As String = Hex(computeFCS(cmd))

        'If computed fcs sting is only 1 digit add a '0' to the beginning
        If Len(tmpFCS) = 1 Then
            tmpFCS = "0" + tmpFCS
        End If

        'Add '*' to end of cmd string
        cmd = cmd + tmpFCS + "*"

        ' Returns "@" + ID + command + two uppercase hex digits of the XOR checksum + "*".
        ' Example: ID "01" and "CS" give "@01CS", whose XOR is 0x51, so the result is "@01CS51*".
        ' Because cmd is ByRef, the caller's variable is also replaced with the framed string.
        Return cmd

    End Function

    'Used by Append FCS Function
    Public Function computeFCS(ByRef cmd As String) As Integer

        ' XORs every character's code, the first included, over the whole string. The caller
        ' always passes at least "@", so the string is never empty here. ASCII codes are below
        ' 128, so the result fits in two hex digits, and appendFCS pads one-digit results with a
        ' zero.
        Dim FCSvalue As Int16
        Dim i As Int16
        Dim strlen As Int16

        'determine length of string
        strlen = Len(cmd)

        'determine firest value
        FCSvalue = Asc(Mid(cmd, 1, 1))

        'x-or each of the rest of the characters to get the FCS value
        For i = 2 To strlen
            ' Mid is 1-based, so the loop runs from the second character to the last.
            FCSvalue = FCSvalue Xor Asc(Mid(cmd, i, 1))
        Next i

        computeFCS = FCSvalue
    End Function
    ''' <summary>
    ''' Writes the four new octets and then a fixed series of values through HOSTLINK "WVD"
    ''' requests, each ending in "*". Requests are synchronous and run in the fixed order shown.
    ''' Only the final reply decides whether success is reported; earlier replies are overwritten
    ''' without being checked.
    ''' </summary>
    Function SetIP_ACS(ByVal byte0 As String, ByVal byte1 As String, ByVal byte2 As String, ByVal byte3 As String)
        Dim xmlhttp As Object
        Dim Accessurl As String
        Dim responseData As String
        Dim responseText As String

        On Error Resume Next 'Try to establish http connection

        xmlhttp = CreateObject("MSXML2.XMLHTTP")
        If Err.Number <> 0 Then
            xmlhttp = CreateObject("MSXML.XMLHTTPRequest")
            MsgBox("Error 0 has occured while creating a MSXML.XMLHTTPRequest object")
        End If
        On Error GoTo 0

        If xmlhttp Is Nothing Then
            MsgBox("For some reason I wasn't able to make a MSXML2.XMLHTTP object")
            Exit Function
        End If

        ' Octets are sent most significant first: byte3 goes in the first request and byte0 in the
        ' fourth.
        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD033F" & byte3 & "*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0340" & byte2 & "*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0341" & byte1 & "*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0342" & byte0 & "*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        ' The four requests from here on send fixed values that do not depend on user input.
        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD03430001*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD03440002*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD03450003*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText


        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD03460004*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText


        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD033B0062*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText
        ' Only this last reply is tested, and success is reported only when it starts with "WVD".
        If responseText.StartsWith("WVD") Then
            MsgBox("Set IP Address Successful, ACS module must be power cycled to take effect.", MsgBoxStyle.OkOnly)
        End If

    End Function
    Function SetIP_SVR(ByVal byte0 As String, ByVal byte1 As String, ByVal byte2 As String, ByVal byte3 As String)
        Dim xmlhttp As Object
        Dim Accessurl As String
        Dim responseData As String
        Dim responseText As String

        On Error Resume Next 'Try to establish http connection

        xmlhttp = CreateObject("MSXML2.XMLHTTP")
        If Err.Number <> 0 Then
            xmlhttp = CreateObject("MSXML.XMLHTTPRequest")
            MsgBox("Error 0 has occured while creating a MSXML.XMLHTTPRequest object")
        End If
        On Error GoTo 0

        If xmlhttp Is Nothing Then
            MsgBox("For some reason I wasn't able to make a MSXML2.XMLHTTP object")
            Exit Function
        End If

        ' Octets are written most significant first, starting with byte3.
        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000A" & byte3 & "/*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000B" & byte2 & "/*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000C" & byte1 & "/*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000D" & byte0 & "/*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        ' ToString("D4") gives a decimal string, which Hex converts back to a number and prints in
        ' hex. Zeros are then added to reach four digits. Example: port 502 becomes "0502", then
        ' "1F6", which takes the < 4096 branch and is sent as "01F6".
        If CurrentPumpData.Port < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000E000" & Hex(CurrentPumpData.Port.ToString("D4")) & "/*"
        ElseIf CurrentPumpData.Port < 256 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000E00" & Hex(CurrentPumpData.Port.ToString("D4")) & "/*"
        ElseIf CurrentPumpData.Port < 4096 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000E0" & Hex(CurrentPumpData.Port.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000E" & Hex(CurrentPumpData.Port.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        ' Each mask and gateway octet is padded to four hex digits, which assumes a value of 255
        ' or less. Example: 255 gives "00FF", and 0 gives "0000".
        If CurrentPumpData.SubnetMask3 < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000F000" & Hex(CurrentPumpData.SubnetMask3.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD000F00" & Hex(CurrentPumpData.SubnetMask3.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        If CurrentPumpData.SubnetMask2 < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0010000" & Hex(CurrentPumpData.SubnetMask2.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD001000" & Hex(CurrentPumpData.SubnetMask2.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        If CurrentPumpData.SubnetMask1 < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0011000" & Hex(CurrentPumpData.SubnetMask1.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD001100" & Hex(CurrentPumpData.SubnetMask1.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        If CurrentPumpData.SubnetMask0 < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0012000" & Hex(CurrentPumpData.SubnetMask0.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD001200" & Hex(CurrentPumpData.SubnetMask0.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        If CurrentPumpData.Gateway3 < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0013000" & Hex(CurrentPumpData.Gateway3.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD001300" & Hex(CurrentPumpData.Gateway3.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        If CurrentPumpData.Gateway2 < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0014000" & Hex(CurrentPumpData.Gateway2.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD001400" & Hex(CurrentPumpData.Gateway2.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        If CurrentPumpData.Gateway1 < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0015000" & Hex(CurrentPumpData.Gateway1.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD001500" & Hex(CurrentPumpData.Gateway1.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        If CurrentPumpData.Gateway0 < 16 Then
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD0016000" & Hex(CurrentPumpData.Gateway0.ToString("D4")) & "/*"
        Else
            Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD001600" & Hex(CurrentPumpData.Gateway0.ToString("D4")) & "/*"
        End If

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        ' This final write sends a fixed value after all the network settings have been written.
        Accessurl = "http://" & CurrentPumpData.IPaddress & ":9080/HOSTLINK/WVD00320001/*"

        Call xmlhttp.Open("GET", Accessurl, False)
        responseData = xmlhttp.Send
        responseText = xmlhttp.responseText

        ' Success is reported only when this last reply starts with "WVD".
        If responseText.StartsWith("WVD") Then
            MsgBox("Set IP Address Successful", MsgBoxStyle.OkOnly)
        End If
   End Function
End Class
