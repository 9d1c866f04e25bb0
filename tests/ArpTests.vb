''' <summary>
''' A test host of the project's own: a network namespace behind a veth pair whose far side has a
''' RED's MAC. Made as root with iproute2 and removed after the tests.
''' </summary>
Public Class TestHost
    Implements IDisposable

    Public Const Address As String = "198.51.100.2"
    ''' <summary>On the same link, with nothing behind it.</summary>
    Public Const Silent As String = "198.51.100.3"
    ''' <summary>
    ''' This is the colon form that rows show. ResolveMac reports the same MAC in upper-case dashed
    ''' form, "00-1A-8C-01-79-93".
    ''' </summary>
    Public Const MAC As String = "00:1A:8C:01:79:93"

    ''' <summary>
    ''' Dispose runs first so that links or a namespace left by an earlier run are removed before
    ''' they are made again. Ip never reads the exit code, so deleting ones that are absent passes
    ''' quietly.
    ''' </summary>
    Public Sub New()
        Dispose()
        Ip("netns add redalert-test")
        ' The peer end is created directly inside the namespace, so the namespace must already
        ' exist.
        Ip("link add redalert0 type veth peer name redalert1 netns redalert-test")
        Ip("addr add 198.51.100.1/24 dev redalert0")
        Ip("link set redalert0 up")
        Ip("-n redalert-test link set redalert1 address " & MAC)
        Ip("-n redalert-test addr add " & Address & "/24 dev redalert1")
        Ip("-n redalert-test link set redalert1 up")
    End Sub

    ''' <summary>
    ''' Runs the ip tool and waits for it to exit. Its error output is redirected, so it does not
    ''' reach the test console.
    ''' </summary>
    Private Shared Sub Ip(ByVal arguments As String)
        Dim start As New ProcessStartInfo("ip", arguments)
        start.UseShellExecute = False
        start.RedirectStandardError = True
        Process.Start(start).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deleting one end of a veth pair also removes its peer, so only the namespace is left to
        ' delete.
        Ip("link del redalert0")
        Ip("netns del redalert-test")
    End Sub
End Class

''' <summary>Finding a RED's MAC by ARP: ArpScan, the `sporter` scan and Find RED by IP.</summary>
Public Class ArpTests
    Implements IClassFixture(Of TestHost)

    <Fact>
    Public Sub ResolveMacGivesTheMacOrTheErrorText()
        Dim scan As New ArpScan
        ' Index 2 of the result holds the resolved MAC in dashed form, the form that ArpPing's
        ' pattern accepts.
        Assert.Equal("00-1A-8C-01-79-93", scan.ResolveMac(TestHost.Address)(2))
        Dim silent As String = scan.ResolveMac(TestHost.Silent)(2)
        ' No host answers for Silent, so index 2 carries the text that LastDllErrorInfo gives for
        ' 67 instead of a MAC.
        Assert.NotEmpty(silent)
        Assert.Equal(scan.LastDllErrorInfo(67), silent)
        ' An unparsable address gives the all-zero colon form, which fails ArpPing's dashed
        ' pattern, so no row is added.
        Assert.Equal("00:00:00:00:00:00", scan.ResolveMac("not an address")(2))
    End Sub

    <Fact>
    Public Sub SporterFileAddsTheRedFoundByArp()
        UI.Run(Sub()
                   ' The "sporter" file names the test host's address. The wait allows 20 seconds
                   ' rather than the default 10 for the scan to find it.
                   Dim form As FrmMain = LoadedWithFiles("sporter", "RED at " & TestHost.Address & vbLf)
                   Assert.True(WaitFor(Function() Rows(form, TestHost.MAC).Count = 1, 20))
                   Dim row As DetectedDevice = Rows(form, TestHost.MAC)(0)
                   Assert.Equal("RED 10", row.Device)
                   Assert.Equal(TestHost.Address, row.IP)
                   ' Log reads only the Scan-*.log files in the fresh working folder, so this line
                   ' must come from this run.
                   Assert.Contains("ARP SCAN Found MAC: " & TestHost.MAC, Log())
                   form.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FindRedByIpAddsTheRowToTheMainWindow()
        UI.Run(Sub()
                   Dim main As FrmMain = MainWindow
                   main.LaunchActiveScanToolStripMenuItem.PerformClick()
                   ' Single fails unless the menu item left exactly one finder window open.
                   Dim finder As ArpPing = Application.OpenForms.OfType(Of ArpPing)().Single()
                   finder.tbIP.Text = "not an address"
                   finder.btnFind.PerformClick()
                   Assert.Contains("00:00:00:00:00:00", finder.rtbOut.Text)

                   finder.tbIP.Text = TestHost.Address
                   finder.btnFind.PerformClick()
                   Assert.Contains("00-1A-8C-01-79-93", finder.rtbOut.Text)
                   ' ArpPing turns the dashes into colons, so the row's MAC equals TestHost.MAC.
                   ' Single also proves the earlier failed lookup added nothing.
                   Dim row As DetectedDevice = Assert.Single(Rows(main, TestHost.MAC))
                   Assert.Equal("RED 10", row.Device)
                   Assert.Equal(TestHost.Address, row.IP)
                   finder.Close()
               End Sub)
    End Sub
End Class
