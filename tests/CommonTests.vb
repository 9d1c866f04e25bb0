Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>Common's public helpers.</summary>
Public Class CommonTests

    <Fact>
    Public Sub IPv4ConversionsRoundTripAndRejectBadInput()
        Assert.Equal(New Byte() {10, 1, 2, 3}, Common.IPtoByte("10.1.2.3"))
        Assert.Equal("10.1.2.3", Common.ByteToIP(New Byte() {10, 1, 2, 3}))
        ' Each byte is weighted by a power of 256: 1×16777216 + 2×65536 + 3×256 + 4 = 16909060.
        Assert.Equal(16909060L, Common.StringToInt("1.2.3.4"))
        ' Four 255 bytes give the largest unsigned 32-bit value, which needs a Long to hold.
        Assert.Equal(4294967295L, Common.ByteToInt(New Byte() {255, 255, 255, 255}))
        Assert.Equal("1.2.3.4", Common.IntToString(16909060L))
        ' The default step is +1, and it carries across bytes: 255 + 1 overflows into the third
        ' byte.
        Assert.Equal("10.0.1.0", Common.Add("10.0.0.255"))
        Assert.Equal("10.0.0.250", Common.Add("10.0.1.4", -10))
        ' Three parts, or a part over 255, must throw, though the exception type is not fixed.
        Assert.ThrowsAny(Of Exception)(Function() Common.IPtoByte("10.1.2"))
        Assert.ThrowsAny(Of Exception)(Function() Common.IPtoByte("10.1.2.256"))
        Assert.Throws(Of OverflowException)(Function() Common.IntToString(4294967296L))
        Assert.Throws(Of OverflowException)(Function() Common.Add("0.0.0.0", -1))
    End Sub

    <Fact>
    Public Sub SubnetNetworkFirstAndLastAddresses()
        Assert.Equal("192.168.5.0", Common.ByteToIP(Common.SubnetNetwork("192.168.5.77")))
        Assert.Equal("192.168.5.1", Common.ByteToIP(Common.SubnetFirstIP("192.168.5.77")))
        Assert.Equal("192.168.5.254", Common.ByteToIP(Common.SubnetLastIP("192.168.5.77")))
        Assert.Equal("172.16.0.0", Common.ByteToIP(Common.SubnetNetwork("172.16.9.9", "255.255.0.0")))
        Assert.Equal("172.16.255.254", Common.ByteToIP(Common.SubnetLastIP("172.16.9.9", "255.255.0.0")))
        ' 200 AND 128 = 128, so the network is 10.0.0.128. The first host is .129, and the last is
        ' .254, below the .255 broadcast.
        Assert.Equal("10.0.0.129", Common.ByteToIP(Common.SubnetFirstIP("10.0.0.200", "255.255.255.128")))
        Assert.Equal("10.0.0.254", Common.ByteToIP(Common.SubnetLastIP("10.0.0.200", "255.255.255.128")))
    End Sub

    <Fact>
    Public Sub FormatMacGivesTheColonFormOfOneMac()
        ' The output is lower case with colons, whether the input is separated by dashes or
        ' spaces.
        Assert.Equal("00:1a:8c:01:79:93", Common.FormatMAC("00-1A-8C-01-79-93"))
        Assert.Equal("00:1a:8c:01:79:93", Common.FormatMAC("00 1A 8C 01 79 93"))
        ' Longer input keeps only the first twelve hex digits.
        Assert.Equal("00:1a:2b:3c:4d:5e", Common.FormatMAC("001a2b3c4d5e6f708192a3b4"))
        ' Fewer than twelve digits, here eight or eleven, give the question-mark placeholder,
        ' while Nothing gives an empty string.
        Assert.Equal("??:??:??:??:??:??", Common.FormatMAC("001a2b3c"))
        Assert.Equal("??:??:??:??:??:??", Common.FormatMAC("001a2b3c4d5"))
        Assert.Equal("", Common.FormatMAC(Nothing))
    End Sub

    <Fact>
    Public Sub InputFiltersPassDigitsHexAndControlKeys()
        Assert.True(Common.IsNumberInput("7"c))
        Assert.True(Common.IsNumberInput(ControlChars.Back))
        Assert.False(Common.IsNumberInput("a"c))
        Assert.False(Common.IsNumberInput(" "c))
        ' In ASCII, "/" and ":" sit directly on either side of the digits, so these check the
        ' edges of the accepted range.
        Assert.False(Common.IsNumberInput("/"c))
        Assert.False(Common.IsNumberInput(":"c))
        Assert.True(Common.IsHexInput("9"c))
        Assert.True(Common.IsHexInput("F"c))
        Assert.True(Common.IsHexInput("f"c))
        ' IsHexInput accepts a space, unlike IsNumberInput.
        Assert.True(Common.IsHexInput(" "c))
        Assert.True(Common.IsHexInput(ControlChars.Back))
        ' "g"/"G" fall just past "f"/"F", and "@" falls just before "A".
        Assert.False(Common.IsHexInput("g"c))
        Assert.False(Common.IsHexInput("G"c))
        Assert.False(Common.IsHexInput("@"c))
    End Sub

    <Fact>
    Public Sub GetPageReturnsThePageOrTheErrorBody()
        ' Binding to port 0 lets the system pick a free port. The probe is stopped so that
        ' HttpListener can take that port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim server As New HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        ' The thread answers exactly two requests, one for each GetPage call made while the server
        ' runs.
        Dim serving As New Thread(Sub()
                                      For i As Integer = 1 To 2
                                          Dim context As HttpListenerContext = server.GetContext()
                                          Dim found As Boolean = context.Request.Url.AbsolutePath = "/page"
                                          context.Response.StatusCode = If(found, 200, 404)
                                          Dim body() As Byte = Text.Encoding.ASCII.GetBytes(If(found, "RED page", "no such page"))
                                          context.Response.OutputStream.Write(body, 0, body.Length)
                                          context.Response.Close()
                                      Next
                                  End Sub)
        serving.IsBackground = True
        serving.Start()
        Try
            ' An address without a scheme is accepted as well.
            Assert.Equal("RED page", Common.GetPage("127.0.0.1:" & port & "/page"))
            ' A 404 response yields its body rather than an exception.
            Assert.Equal("no such page", Common.GetPage("http://127.0.0.1:" & port & "/missing"))
        Finally
            server.Stop()
        End Try
        ' With the listener stopped, GetPage returns this fixed text instead of throwing.
        Assert.Equal("Request Timed Out", Common.GetPage("http://127.0.0.1:" & port & "/page"))
    End Sub

    <Fact>
    Public Sub TextFilesAreSavedAndReadBack()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim name As String = Path.Combine(folder, "saved.txt")
        ' The save returns True on success.
        Assert.True(Common.SaveTextToFile("A3100X7" & vbTab & "00:1a:8c:01:00:06", name))
        Assert.Equal("A3100X7" & vbTab & "00:1a:8c:01:00:06", Common.GetFileContents(name))
        ' A missing file gives fixed text rather than an exception.
        Assert.Equal("File Not Found", Common.GetFileContents(Path.Combine(folder, "missing.txt")))
        ' A save into a folder that does not exist returns False instead of throwing.
        Assert.False(Common.SaveTextToFile("text", Path.Combine(folder, "no-folder", "saved.txt")))
    End Sub

    <Fact>
    Public Sub GetAllLocalIPGivesIPv4AddressesOnly()
        Dim addresses() As String = Common.GetAllLocalIP()
        Assert.NotEmpty(addresses)
        ' Every returned string must parse as an IPv4 address, and at least one must be present.
        Assert.All(addresses, Sub(a) Assert.Equal(AddressFamily.InterNetwork, IPAddress.Parse(a).AddressFamily))
    End Sub
End Class
