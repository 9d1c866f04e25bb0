Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The diagnostics panel and the connection-test window, with a listener on 127.0.0.1 port 3400
''' standing in for the provisioning server.
''' </summary>
Public Class DiagnosticsTests

    <Fact>
    Public Sub GoReportsTheConnectionToPort3400()
        UI.Run(Sub()
                   Dim main As FrmMain = MainWindow
                   ' Listeners on both loopbacks let "localhost" connect whether it resolves to
                   ' IPv4 or IPv6.
                   Dim server As New TcpListener(IPAddress.Loopback, 3400)
                   Dim server6 As New TcpListener(IPAddress.IPv6Loopback, 3400)
                   server.Start()
                   server6.Start()
                   Try
                       main.tbHost.Text = "localhost"
                       ' btnGo resolves tbHost, tries port 3400, and writes its report into
                       ' rtbRED.
                       main.btnGo.PerformClick()
                       Assert.Contains("Resolved host: localhost", main.rtbRED.Text)
                       Assert.Contains("Connected to RED service on host (port 3400)", main.rtbRED.Text)
                       ' A literal IPv6 address needs no name lookup.
                       main.tbHost.Text = "::1"
                       main.btnGo.PerformClick()
                       Assert.Contains("Connected to RED service on host (port 3400)", main.rtbRED.Text)

                       ' A name that does not resolve after a good one connects to nothing.
                       main.tbHost.Text = "no-such-host.invalid"
                       ' After the earlier success, DoesNotContain("Connected") can hold only if
                       ' each click replaces rtbRED's text rather than appending to it.
                       main.btnGo.PerformClick()
                       Assert.Contains("Unable to resolve hostname.", main.rtbRED.Text)
                       Assert.DoesNotContain("Connected", main.rtbRED.Text)
                   Finally
                       ' Stopping in Finally frees port 3400 even when an assertion fails, since
                       ' later tests bind the same port.
                       server.Stop()
                       server6.Stop()
                   End Try
                   main.tbHost.Text = "localhost"
                   main.btnGo.PerformClick()
                   ' With nothing listening, the same host now produces the connection failure
                   ' message.
                   Assert.Contains("Unable to Connect to RED service on host. (port 3400)", main.rtbRED.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ConnectionTestButtonOpensTheWindowThatConnects()
        UI.Run(Sub()
                   Dim main As FrmMain = MainWindow
                   main.btnTrace.PerformClick()
                   ' Single fails unless btnTrace opened exactly one connection-test window.
                   Dim trace As tcpTrace = Application.OpenForms.OfType(Of tcpTrace)().Single()
                   Dim server As New TcpListener(IPAddress.Loopback, 3400)
                   Dim server6 As New TcpListener(IPAddress.IPv6Loopback, 3400)
                   server.Start()
                   server6.Start()
                   Try
                       trace.tbHost.Text = "::1"
                       trace.btnTrace.PerformClick()
                       Assert.Contains("Connect to provisioning server successfully.", trace.rtbOut.Text)
                       trace.tbHost.Text = "localhost"
                       trace.btnTrace.PerformClick()
                   Finally
                       server.Stop()
                       server6.Stop()
                   End Try
                   ' These assertions read text that was written while the listeners were still
                   ' running.
                   Assert.Contains("Connected to host", trace.rtbOut.Text)
                   Assert.Contains("Connect to provisioning server successfully.", trace.rtbOut.Text)

                   ' Closed, the window opens anew.
                   trace.Close()
                   ' After the earlier window is closed, a click must create a new instance.
                   main.btnTrace.PerformClick()
                   Assert.NotSame(trace, Application.OpenForms.OfType(Of tcpTrace)().Single())
                   ' Closing it leaves no tcpTrace open, so a later Single lookup still finds
                   ' exactly one.
                   Application.OpenForms.OfType(Of tcpTrace)().Single().Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub CopyPutsTheDiagnosticsOnTheClipboard()
        UI.Run(Sub()
                   Dim main As FrmMain = MainWindow
                   main.rtbRED.Text = "Unable to resolve hostname."
                   main.btnCopy.PerformClick()
                   ' The clipboard needs the STA thread that UI starts, so this check runs inside
                   ' UI.Run.
                   Assert.Equal("Unable to resolve hostname.", Clipboard.GetText())
               End Sub)
    End Sub
End Class
