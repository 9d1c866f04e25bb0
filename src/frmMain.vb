' Passively detects network devices by listening for DHCP traffic and listing each recognised one
' as a DetectedDevice control on the form. Two background workers run Listen on UDP ports 67 and
' 68, pull the MAC and offered IP out of each packet, and pass them to the UI thread through
' ReportProgress, which leads to AddDevice. AddDevice filters by MAC prefix and model code, and
' AddMAC adds new MACs or updates the IP of known ones. Settings, command-line switches and marker
' files decide which devices are accepted and whether the connectivity diagnostics run. A one-shot
' timer can add a device found by ARP lookup.
Imports System.Net.Sockets

Public Class FrmMain
    ''' <summary>
    ''' One lease as text: the client's MAC and the IP address read from the same packet.
    ''' </summary>
    Public Structure DHCP
        Public MAC As String
        Public IP As String
    End Structure

    ''' <summary>
    ''' Shared by both listener threads; each Receive call overwrites it with the sender's endpoint.
    ''' </summary>
    Private Shared receivePoint As System.Net.IPEndPoint
    ''' <summary>
    ''' Lower-cased MACs already on screen; AddMAC and RemoveDevice keep it in step with the panel's
    ''' controls.
    ''' </summary>
    Private MACS As New List(Of String)
    ''' <summary>
    ''' When True, AddDevice accepts the extra model codes as well as 01 and 02; loaded from
    ''' settings in FrmMain_Load.
    ''' </summary>
    Private AllAsgs As Boolean = False
    Private FactoryMode As Boolean = False
    ''' <summary>
    ''' Created lazily by btnTrace_Click and created again when Show fails.
    ''' </summary>
    Private traceWindow As tcpTrace = Nothing

    ''' <summary>
    ''' Set by btnGo_Click; Connect reads its first address, so it must be resolved before Connect
    ''' is called.
    ''' </summary>
    Private red As System.Net.IPHostEntry = Nothing

    ''' <summary>
    ''' Runs on a worker thread and loops until a receive fails; a failed bind is reported in a
    ''' message box instead.
    ''' </summary>
    Public Sub Listen(Optional ByVal Port As Integer = 67)
        Dim d As New DHCP
        Try
            Dim client As New UdpClient(Port)
            ' Any address with port 0 lets Receive accept datagrams from any sender.
            receivePoint = New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)
            Try
                Do While True
                    ' Blocks until a datagram arrives; an exception here leaves the loop and ends
                    ' the worker without a message.
                    Dim rec As Byte() = client.Receive(receivePoint) '<-- listen to any IP and port

                    ' Under the DHCP/BOOTP header layout, offset 28 is the client hardware address
                    ' and offset 16 is the address offered to the client.
                    d.MAC = Common.GetPart(rec, 28, 6, True)
                    d.IP = Common.GetPart(rec, 16, 4, False)
                    ' The structure is boxed into UserState as a copy, so reusing d on the next
                    ' pass doesn't change a report already queued for the UI thread.
                    bwListen67.ReportProgress(0, d)
                Loop
            Catch ex As Exception
                Exit Sub
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try


    End Sub
    Private Sub bwListen67_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwListen67.DoWork
        Listen(67)
    End Sub

    Private Sub bwListen68_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwListen68.DoWork

        Listen(68)

    End Sub

    ''' <summary>
    ''' Matches case-insensitively, removes and disposes every matching control, then forgets the
    ''' MAC so a later lease for it is listed again.
    ''' </summary>
    Public Sub RemoveDevice(ByVal MAC As String)
        Try
            Dim d As DetectedDevice
            For Each d In pnlDetectedReds.Controls
                If d.MAC.ToLower = MAC.ToLower Then
                    pnlDetectedReds.Controls.Remove(d)
                    d.Dispose()
                End If
            Next
            MACS.Remove(MAC.ToLower)

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Only MACs starting with the fixed vendor prefix pass the first check; it is case-sensitive,
    ''' so only upper-case hex text matches. Characters 9 and 10 are the fourth octet, which is used
    ''' as the model code: for "..:..:..:17:..:.." the code is "17", which is added only while
    ''' AllAsgs is True. Codes 01 and 02 are always added, and any code not listed is ignored
    ''' silently.
    ''' </summary>
    Public Sub AddDevice(ByVal dhcp As DHCP)
        Dim mac As String = dhcp.MAC
        If mac.StartsWith("00:1A:8C") Then
            Dim device As String
            Dim hardwareId As String = mac.Substring(9, 2)
            Select Case hardwareId
                Case "01", "02"
                    device = "RED 10"
                    AddMAC(dhcp, device)
                Case Else
                    If AllAsgs Then
                        Select Case hardwareId

                            Case "10", "11", "12", "13", "14"
                                device = "ASG 120"
                                AddMAC(dhcp, device)
                            Case "15", "16"
                                device = "ASG 220"
                                AddMAC(dhcp, device)
                            Case "17"
                                device = "ASG 320"
                                AddMAC(dhcp, device)
                            Case "18"
                                device = "ASG 425"
                                AddMAC(dhcp, device)
                            Case "19"
                                device = "ASG 525"
                                AddMAC(dhcp, device)
                            Case "20"
                                device = "ASG 625"
                                AddMAC(dhcp, device)
                            Case "21"
                                device = "AXG 1000"
                                AddMAC(dhcp, device)
                            Case "22"
                                device = "AWG 2000"
                                AddMAC(dhcp, device)

                            Case "23"
                                device = "AWG 3000"
                                AddMAC(dhcp, device)
                            Case "24"
                                device = "AWG 4000"
                                AddMAC(dhcp, device)


                            Case "F0"
                                device = "Privonor Cluster"
                                AddMAC(dhcp, device)
                        End Select

                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' The control is set up while hidden and shown only after it has been docked and moved to
    ''' index 0 of the panel, which is the control FrmMain_GotFocus focuses.
    ''' </summary>
    Private Sub AddDetectedDevice(ByVal lease As DHCP, Optional ByVal Device As String = "")
        Dim d As New DetectedDevice
        d.Visible = False
        d.MAC = lease.MAC
        d.IP = lease.IP
        d.Device = Device
        d.FactoryMode = FactoryMode
        pnlDetectedReds.Controls.Add(d)
        d.Dock = DockStyle.Top
        d.BringToFront()
        d.Visible = True
        ' Focus goes to the carton box when the control has it enabled, and otherwise to the
        ' device box.
        If d.tbCarton.Enabled Then
            d.tbCarton.Focus()
        Else
            d.tbDevice.Focus()
        End If
    End Sub
    ''' <summary>
    ''' A new MAC is recorded in lower case and gets a new control. A repeated MAC only refreshes
    ''' the IP of its control, and a zero address never replaces a known one. The loop also shows
    ''' any control that is hidden.
    ''' </summary>
    Private Sub AddMAC(ByVal lease As DHCP, Optional ByVal Device As String = "")
        Dim mac As String = lease.MAC
        If Not MACS.Contains(mac.ToLower) Then
            MACS.Add(mac.ToLower)

            AddDetectedDevice(lease, Device)
        Else
            Try


                Dim d As DetectedDevice
                For Each d In pnlDetectedReds.Controls

                    If Not d.Visible Then
                        d.Visible = True
                    End If
                    If d.MAC.ToLower = mac.ToLower Then
                        If lease.IP <> "0.0.0.0" Then
                            d.IP = lease.IP
                        End If
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Both workers report here on the UI thread, so AddDevice and the controls it creates are
    ''' never touched from a listener thread.
    ''' </summary>
    Private Sub Listen_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwListen67.ProgressChanged, bwListen68.ProgressChanged
        Dim d As DHCP
        If e.UserState Is Nothing Then
            d = New DHCP
        Else
            d = CType(e.UserState, DHCP)
        End If
        AddDevice(d)
    End Sub

    Private Sub FrmMain_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If pnlDetectedReds.Controls.Count > 0 Then
            pnlDetectedReds.Controls(0).Focus()
        End If
    End Sub

    ''' <summary>
    ''' The listeners start before the settings are read. Saved settings are converted from their
    ''' stored text to Boolean, with the current field value as the default.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bwListen67.RunWorkerAsync()
        bwListen68.RunWorkerAsync()

        Common.MonarchMode = CType(GetSetting("RedAlert", "Royalty", "MonarchMode", Common.MonarchMode), Boolean)
        AllAsgs = CType(GetSetting("RedAlert", "Detect", "AllAppliances", AllAsgs), Boolean)
        FactoryMode = CType(GetSetting("RedAlert", "Factory", "FactoryMode", FactoryMode), Boolean)

        ' The menu check marks show only the saved settings; the switches and files below can turn
        ' a mode on afterwards without changing them.
        DetectAllASGsToolStripMenuItem.Checked = AllAsgs
        MonarchModeToolStripMenuItem.Checked = Common.MonarchMode


        LabelScanModeToolStripMenuItem.Checked = FactoryMode


        ' Switches are substring matches on the whole command line. Like the marker files, they
        ' can only turn modes on, and nothing they set is saved.
        If Command.ToLower.Contains("-allasg") Then
            AllAsgs = True
        End If
        If Command.ToLower.Contains("-godmode") Then
            Common.MonarchMode = True

            OptionsToolStripMenuItem.Visible = True
        End If
        If Command.ToLower.Contains("-factory") Then
            FactoryMode = True
        End If

        ' Marker files are looked up relative to the current working directory.
        If System.IO.File.Exists(".\factory") Then
            FactoryMode = True
        End If
        If System.IO.File.Exists(".\godmode") Then
            Common.MonarchMode = True
            OptionsToolStripMenuItem.Visible = True
        End If

        If System.IO.File.Exists(".\all") Then
            AllAsgs = True
        End If

        If System.IO.File.Exists(".\sporter") Then
            Timer1.Enabled = True
        End If

        ToolTip1.SetToolTip(pbLogo, "This application can be used to detect the MAC address of Privonor RED devices." & vbNewLine & _
                       "It does this by listening for DHCP requests made by the device, after it powers on." & vbNewLine & _
                       "If your RED has previously been configured with a static IP, " & vbNewLine & _
                       "it may be necessary to connect to its WAN port directly, using a crossover cable. " & vbNewLine & _
                       "When it fails to contact its parent ASG using its current address settings, " & vbNewLine & _
                       "it will eventually fall back to using DHCP.")

        ' Outside factory mode, the connectivity test runs on the UI thread during Load, so DNS
        ' and TCP waits delay the form's first display.
        If FactoryMode Then
            pnlDiagnostics.Visible = False


        Else
            TestProvisioningServerAccess()

        End If
    End Sub

    ''' <summary>
    ''' Clears the output box and reports each step in green or red. The internet and port 3400
    ''' checks run only when the fixed provisioning host resolves, and both use the first address it
    ''' returns.
    ''' </summary>
    Private Sub TestProvisioningServerAccess()
        Dim theHost As System.Net.IPHostEntry = Nothing

        rtbRED.Text = ""


        Try
            theHost = System.Net.Dns.GetHostEntry("red.provisioning.example")
            rtbRED.SelectionColor = Color.Green
            rtbRED.AppendText("Resolved red.provisioning.example to: " & theHost.HostName & " (" & theHost.AddressList(0).ToString & ")" & vbNewLine)
        Catch ex As Exception
            rtbRED.SelectionColor = Color.Red
            rtbRED.AppendText("Unable to locate RED provisioning server." & vbNewLine)
        End Try

        If theHost IsNot Nothing Then
            Try

                Using t As New System.Net.Sockets.TcpClient()
                    t.Connect("www.google.com", 443)
                    If t.Connected Then
                        rtbRED.SelectionColor = Color.Green
                        rtbRED.AppendText("Connected to Internet." & vbNewLine)
                        t.Close()
                    End If
                End Using
            Catch ex As Exception
                rtbRED.SelectionColor = Color.Red
                rtbRED.AppendText("UNABLE TO CONNECT TO THE INTERNET" & vbNewLine)

            End Try
            Try

                Using t As New System.Net.Sockets.TcpClient(theHost.AddressList(0).AddressFamily)
                    t.Connect(theHost.AddressList(0), 3400)
                    If t.Connected Then
                        rtbRED.SelectionColor = Color.Green
                        rtbRED.AppendText("Connected to provisioning server (port 3400)." & vbNewLine)
                        t.Close()
                    End If
                End Using
            Catch ex As Exception
                rtbRED.SelectionColor = Color.Red
                rtbRED.AppendText("UNABLE TO CONNECT TO PROVISIONING SERVER" & vbNewLine)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The host to query is the first dotted-quad found in the marker file, with a fixed address as
    ''' the fallback. Each returned entry that looks like an IPv4 address or a dash-separated MAC is
    ''' kept, and a later match overwrites an earlier one.
    ''' </summary>
    Private Sub AddMyRed()
        If System.IO.File.Exists(".\sporter") Then
            Dim a As New ArpScan
            Dim sError As String = ""
            Dim s As String = Common.GetFileContents(".\sporter", sError)
            Dim host As String
            If System.Text.RegularExpressions.Regex.Match(s, "\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}").Success Then
                host = System.Text.RegularExpressions.Regex.Match(s, "\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}").Value
            Else
                host = "10.129.0.109"
            End If
            Common.WriteToLog("test ARP scanning " & host)
            Dim arr() As String = a.ResolveMac(host)

            Dim found As New DHCP
            found.IP = ""
            found.MAC = ""
            For Each s2 As String In arr
                If s2 IsNot Nothing Then
                    If System.Text.RegularExpressions.Regex.Match(s2, "\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}").Success Then
                        found.IP = s2
                        Common.WriteToLog("ARP SCAN Found IP: " & found.IP)
                    ElseIf System.Text.RegularExpressions.Regex.Match(s2, "[0-9a-fA-F]{2}-[0-9a-fA-F]{2}-[0-9a-fA-F]{2}-[0-9a-fA-F]{2}-[0-9a-fA-F]{2}-[0-9a-fA-F]{2}").Success Then
                        ' Dashes become colons so that AddDevice's prefix check and its
                        ' Substring(9, 2) see the same format as the listener's MACs.
                        found.MAC = s2.Replace("-", ":")
                        Common.WriteToLog("ARP SCAN Found MAC: " & found.MAC)
                    End If
                End If

            Next
            ' With no MAC found nothing is added, even if an IP was found.
            If found.MAC.Length > 0 Then
                AddDevice(found)
            End If
        Else
            Common.WriteToLog("could not load arp scan file.")
        End If
    End Sub

    ''' <summary>
    ''' Enabled only when the marker file exists at load; disabling it after the first tick makes
    ''' the ARP lookup run once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        AddMyRed()
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Each of these menu handlers flips its mode, updates the check mark and saves the new value
    ''' straight away.
    ''' </summary>
    Private Sub DetectAllASGsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetectAllASGsToolStripMenuItem.Click
        AllAsgs = Not AllAsgs
        DetectAllASGsToolStripMenuItem.Checked = AllAsgs

        SaveSetting("RedAlert", "Detect", "AllAppliances", AllAsgs)
    End Sub

    Private Sub MonarchModeToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonarchModeToolStripMenuItem.Click
        Common.MonarchMode = Not Common.MonarchMode
        MonarchModeToolStripMenuItem.Checked = Common.MonarchMode
        SaveSetting("RedAlert", "Royalty", "MonarchMode", Common.MonarchMode)

    End Sub

    Private Sub LabelScanModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelScanModeToolStripMenuItem.Click
        FactoryMode = Not FactoryMode
        LabelScanModeToolStripMenuItem.Checked = FactoryMode
        SaveSetting("RedAlert", "Factory", "FactoryMode", FactoryMode)
    End Sub

    Private Sub LaunchActiveScanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LaunchActiveScanToolStripMenuItem.Click
        Dim a As New ArpPing
        a.Show()
    End Sub

    Private Sub MonarchModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Common.MonarchMode = Not Common.MonarchMode
        SaveSetting("RedAlert", "Royalty", "MonarchMode", Common.MonarchMode)
    End Sub

    Private Sub AboutToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem1.Click
        MsgBox("This application can be used to detect the MAC address of Privonor RED devices. It does this by listening for DHCP requests made by the device, after it powers on. If your RED has previously been configured with a static IP, it may be necessary to connect to its WAN port directly, using a crossover cable. When it fails to contact its parent ASG using its current address settings, it will eventually fall back to using DHCP." & vbNewLine & "Written by Sam Porter (sporter@mail.example)" & vbNewLine & "Version " & Application.ProductVersion, MsgBoxStyle.Information, "About RedAlert")
    End Sub

    ''' <summary>
    ''' Show throws on the first click, while the field is still Nothing, and after the window has
    ''' been closed and disposed; either way a new window is created.
    ''' </summary>
    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click
        Try
            traceWindow.Show()
        Catch ex As Exception
            traceWindow = New tcpTrace
            traceWindow.Show()
        End Try
    End Sub

    ''' <summary>
    ''' Injects a lease with the vendor prefix and model code 01, so the whole AddDevice to
    ''' AddDetectedDevice path can be exercised without network traffic.
    ''' </summary>
    Private Sub DebugToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugToolStripMenuItem.Click
        Dim d As New DHCP
        d.IP = "192.168.0.1"
        d.MAC = "00:1A:8C:01:79:93"
        AddDevice(d)
    End Sub

    ''' <summary>
    ''' The panel is disabled while the checks run on the UI thread. TestProvisioningServerAccess
    ''' clears the box first, so the host results are appended below its output. DoEvents lets the
    ''' box repaint between the slow steps.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        pnlTrace.Enabled = False
        Try

            TestProvisioningServerAccess()
            red = System.Net.Dns.GetHostEntry(tbHost.Text)
            rtbRED.SelectionColor = Color.Green
            rtbRED.AppendText("Resolved host: " & red.HostName & " (" & red.AddressList(0).ToString & ")" & vbNewLine)

        Catch ex As Exception
            red = Nothing
            rtbRED.SelectionColor = Color.Red
            rtbRED.AppendText("Unable to resolve hostname." & vbNewLine)
        End Try
        Application.DoEvents()
        If red IsNot Nothing Then
            Dim ttl As Integer = 255

            ' The ttl of 255 fits the Byte parameter of Connect.
            If Connect(tbHost.Text, ttl) Then
                rtbRED.SelectionColor = Color.Green
                rtbRED.AppendText("Connected to RED service on host (port 3400)" & vbNewLine)
            Else
                rtbRED.SelectionColor = Color.Red
                rtbRED.AppendText("Unable to Connect to RED service on host. (port 3400)" & vbNewLine)
            End If
            Application.DoEvents()
        End If
        pnlTrace.Enabled = True
    End Sub
    ''' <summary>
    ''' Connects by TCP to red's first address, so btnGo_Click must have resolved red first. The 10
    ''' ms timeouts apply to send and receive, not to the connect itself. The socket is disposed on
    ''' return. Error code 10060 is passed over silently, any other failure is written to the box,
    ''' and every failure returns False.
    ''' </summary>
    Private Function Connect(ByVal host As String, ByVal ttl As Byte, Optional ByVal port As Integer = 3400) As Boolean
        Try

            Using socketForServer As New Socket(red.AddressList(0).AddressFamily, SocketType.Stream, ProtocolType.Tcp)
                socketForServer.Ttl = ttl
                socketForServer.ReceiveTimeout = 10
                socketForServer.SendTimeout = 10

                socketForServer.Connect(red.AddressList(0), port)
                Return socketForServer.Connected
            End Using
        Catch e As SocketException
            Select Case e.ErrorCode
                Case 10060

                Case Else
                    rtbRED.AppendText("Socket Exception " & e.ErrorCode & ": " & e.Message & vbNewLine)

            End Select
        Catch w As Exception
            rtbRED.AppendText("Exception: " & w.Message & vbNewLine)
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Both plain text and RTF go on the clipboard, so the pasting program can pick either format
    ''' and the colours survive where RTF is accepted.
    ''' </summary>
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        Dim c As New DataObject()
        c.SetText(rtbRED.Text)
        c.SetData(DataFormats.Rtf, rtbRED.Rtf)
        Clipboard.SetDataObject(c)
    End Sub

End Class
