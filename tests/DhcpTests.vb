Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

''' <summary>Detection by DHCP in the main window, its rows, and label scan mode.</summary>
Public Class DhcpTests

    ''' <summary>A DHCP message as it is sent on the wire, with the client MAC and "your" address.</summary>
    Private Shared Sub Send(ByVal port As Integer, ByVal mac As String, Optional ByVal yourIP As String = "0.0.0.0")
        Dim packet(243) As Byte
        packet(0) = 1 ' op
        packet(1) = 1 ' htype: Ethernet
        packet(2) = 6 ' hlen
        IPAddress.Parse(yourIP).GetAddressBytes().CopyTo(packet, 16)
        For i As Integer = 0 To 5
            packet(28 + i) = Convert.ToByte(mac.Substring(i * 3, 2), 16)
        Next
        Dim options() As Byte = {99, 130, 83, 99, 53, 1, 1, 255} ' magic cookie, DHCPDISCOVER, end
        options.CopyTo(packet, 236)
        Using sender As New UdpClient()
            sender.Send(packet, packet.Length, "127.0.0.1", port)
        End Using
    End Sub

    <Fact>
    Public Sub DhcpPacketsOnPorts67And68ShowRedRows()
        UI.Run(Sub()
                   Dim main As FrmMain = LoadedWithFiles()
                   ' The listeners bind as the window loads; a client repeats its request until heard.
                   Assert.True(WaitFor(Function()
                                           Send(67, "00:1A:8C:01:00:03")
                                           Return Rows(main, "00:1A:8C:01:00:03").Count = 1
                                       End Function))
                   Dim row As DetectedDevice = Rows(main, "00:1A:8C:01:00:03")(0)
                   Assert.Equal("RED 10", row.Device)
                   Assert.Equal("0.0.0.0", row.IP)

                   ' A server's offer to the same MAC gives the row its address.
                   Assert.True(WaitFor(Function()
                                           Send(68, "00:1A:8C:01:00:03", "10.1.2.3")
                                           Return row.IP = "10.1.2.3"
                                       End Function))
                   Assert.Single(Rows(main, "00:1A:8C:01:00:03"))

                   ' Port 67 is still heard once both listeners run; what is not a RED gives no row.
                   Send(67, "00:1B:21:01:00:01")
                   Send(67, "00:1A:8C:10:00:02") ' an ASG, without AllAsgs
                   Send(67, "00:1A:8C:02:00:04")
                   Assert.True(WaitFor(Function() Rows(main, "00:1A:8C:02:00:04").Count = 1))
                   Assert.Empty(Rows(main, "00:1B:21:01:00:01"))
                   Assert.Empty(Rows(main, "00:1A:8C:10:00:02"))
                   main.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub RemoveButtonTakesTheRowAwayAndTheMacCanComeBack()
        UI.Run(Sub()
                   Dim main As FrmMain = MainWindow
                   main.AddDevice(Lease("00:1A:8C:01:00:05"))
                   Assert.Single(Rows(main, "00:1A:8C:01:00:05")).btnRemove.PerformClick()
                   Assert.Empty(Rows(main, "00:1A:8C:01:00:05"))
                   main.AddDevice(Lease("00:1A:8C:01:00:05", "10.1.2.5"))
                   Assert.Equal("10.1.2.5", Assert.Single(Rows(main, "00:1A:8C:01:00:05")).IP)
               End Sub)
    End Sub

    <Fact>
    Public Sub LabelScanComparesTheCartonLabelWithTheFactoryFile()
        UI.Run(Sub()
                   Dim form As FrmMain = LoadedWithFiles("factory", "A3100X7" & vbTab & "00:1a:8c:01:00:06" & vbLf)
                   Assert.False(form.pnlDiagnostics.Visible)
                   form.AddDevice(Lease("00:1A:8C:01:00:06", "10.1.2.6"))
                   Dim row As DetectedDevice = Assert.Single(Rows(form, "00:1A:8C:01:00:06"))
                   Assert.True(row.tbCarton.Enabled)

                   Scan(row, " a3100x7 ")
                   Assert.Equal("Label matches", row.lblResult.Text)
                   Assert.Contains("MAC: 00:1A:8C:01:00:06 IP: 10.1.2.6 Label: a3100x7 ID: A3100X7 Match: True", Log())

                   Scan(row, "A3100Y9")
                   Assert.Equal("WRONG LABEL", row.lblResult.Text)
                   Assert.Contains("Label: A3100Y9 ID: A3100X7 Match: False", Log())

                   Dim logged As String = Log()
                   Scan(row, "")
                   Assert.Equal(logged, Log())
                   form.Close()
               End Sub)
    End Sub

    ''' <summary>Types a label into the carton field and ends it with Enter, as a scanner does.</summary>
    Private Shared Sub Scan(ByVal row As DetectedDevice, ByVal label As String)
        row.tbCarton.Text = label
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(row.tbCarton, New Object() {New KeyEventArgs(Keys.Enter)})
    End Sub
End Class
