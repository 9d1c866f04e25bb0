' Provides the program's shared helpers: MAC text formatting, an ID lookup against a local file,
' an HTTP page fetch, keystroke filters, IPv4 conversions, subnet bounds, and text file and log
' I/O. IPv4 addresses move between dotted strings, four-byte arrays and Long values, with IPtoByte
' as the entry point for most conversions. Add and the subnet functions build on those
' conversions. LookupID depends on GetFileContents and WriteToLog and keeps the lookup file's text
' in the module-level IDs field between calls.
Imports System
Imports System.Threading
Imports System.Net
Imports System.Net.Dns
Imports System.Text.RegularExpressions
Imports System.Net.Sockets
Imports System.Net.NetworkInformation


Public Module Common
    Public MonarchMode As Boolean = False

#Region "Strings & IP Addresses"

    ''' <summary>
    ''' Convert hex MAC string to xx:xx:xx:xx:xx:xx
    ''' </summary>
    ''' <param name="Mac">Hex characters only, spaces will be stripped, multiple MACS will return first mac</param>
    Public Function FormatMAC(ByVal MAC As String) As String
        ' Null or empty input returns an empty string, not the "??" placeholder that other short
        ' input gets.
        If MAC Is Nothing Then Return ""
        If MAC.Length = 0 Then Return ""
        ' Separators are stripped so that "AA-BB-CC-DD-EE-FF" and "aa:bb:cc:dd:ee:ff" both reduce
        ' to the same 12 lowercase hex characters.
        MAC = MAC.Replace("-", "").Replace(":", "").Replace(" ", "").ToLower

        Dim Returnstring As String = ""
        ' The loop stops at Length-2, so an odd trailing character is dropped; 12 characters give
        ' pairs at 0,2,…,10 and a 17-character result.
        For s As Integer = 0 To MAC.Length - 2 Step 2
            If Returnstring.Length = 0 Then
                Returnstring = MAC.Substring(s, 2)
            Else
                Returnstring += ":" & MAC.Substring(s, 2)
            End If
        Next
        ' Input holding several MACs produces more than 17 characters, so only the first MAC is
        ' kept; fewer than six pairs yield the placeholder.
        If Returnstring.Length > 17 Then Return Left(Returnstring, 17)
        If Returnstring.Length < 17 Then Return "??:??:??:??:??:??"
        Return Returnstring
    End Function


    ''' <summary>
    ''' Caches the lookup file's text for later calls; it is reloaded only while it is still empty.
    ''' </summary>
    Dim IDs As String = ""
    ''' <summary>
    ''' This is a pattern prefix; LookupID appends the MAC as given and a closing parenthesis, so
    ''' the file must hold the MAC in the same form, preceded by a tab.
    ''' </summary>
    Dim IDMatch As String = "(?<ID>A3\d00\w+?)\t(?<MAC>"

    Public Function LookupID(ByVal MAC As String) As String
        MAC = MAC.ToLower.Trim
        Dim err As String = ""
        ' The existence check and the read both use the relative name, so the file is resolved
        ' against the current directory.
        If System.IO.File.Exists("factory") = True Then
            If IDs.Length = 0 Then
                IDs = GetFileContents(".\factory", err)
            End If
            ' GetFileContents returns message text rather than an empty string when reading fails,
            ' and that text is cached; this branch logs only when the file itself is empty.
            If IDs.Length > 0 Then
                Dim MatchString As String = IDMatch & MAC.Trim & ")"
                Dim wantedID As Match = Regex.Match(IDs, MatchString, RegexOptions.IgnoreCase)
                If wantedID.Success = True Then Return wantedID.Groups("ID").Value
            Else
                WriteToLog("LookupID error: " & err)
            End If
            Return ""
        Else
            Return ""
        End If
    End Function

    Public Function GetPage(ByVal URL As String, Optional ByVal secure As Boolean = False, Optional ByVal Username As String = "", Optional ByVal Password As String = "") As String
        If URL.ToLower.StartsWith("http://") Then
            If secure = True Then URL = URL.ToLower.Replace("http://", "https://")
        ElseIf URL.ToLower.StartsWith("https://") Then
            secure = True
        Else
            If secure Then
                URL = "https://" & URL
            Else
                URL = "http://" & URL
            End If
        End If
        Try
            Dim myRequest As WebRequest
            Dim ResponseStream As System.IO.Stream
            Dim Reader As System.IO.StreamReader
            Dim myResponse As WebResponse
            Dim FinalPage As String
            myRequest = WebRequest.Create(URL)
            If Len(Username) > 0 Then
                myRequest.Credentials = New NetworkCredential(Username, Password)
            End If
            myRequest.Proxy = WebRequest.DefaultWebProxy

            ' Five seconds, in milliseconds, for the request to get a response.
            myRequest.Timeout = 5000
            myResponse = myRequest.GetResponse()
            ResponseStream = myResponse.GetResponseStream()
            ' The body is decoded as ASCII, so non-ASCII bytes do not come through intact.
            Reader = New System.IO.StreamReader(ResponseStream, System.Text.Encoding.ASCII)
            FinalPage = Reader.ReadToEnd
            Reader.Close()
            Return FinalPage
        Catch wex As System.Net.WebException
            Try
                Dim ResponseStream As System.IO.Stream
                Dim Reader As System.IO.StreamReader
                ResponseStream = wex.Response.GetResponseStream()
                Reader = New System.IO.StreamReader(ResponseStream, System.Text.Encoding.ASCII)
                Dim ErrorPage As String = Reader.ReadToEnd
                Reader.Close()
                Return ErrorPage
            Catch nrex As NullReferenceException
                ' A WebException with no response, such as a timeout, has a null Response, which
                ' lands here.
                Return "Request Timed Out"
            Catch ex As Exception
                Return ex.Message
            End Try
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function IsNumberInput(ByVal Chr As Char) As Boolean
        'Is a number only, so ignore
        Dim Ascii As Integer = Asc(Chr)
        ' Rejects codes 0x20–0x2F and 0x3A–0xFF, so digits and control keys pass: '5' (0x35) and
        ' backspace (0x08) return True, 'a' (0x61) returns False.
        If (Ascii >= &H20 AND Ascii <= &H2F) OrElse (Ascii >= &H3A AND Ascii <= &HFF) Then Return False
        'Is a number or character, deal with it
        Return True
    End Function
    ''' <summary>
    ''' Accepts digits, A–F, a–f, control keys and space (0x20, outside the rejected ranges); 'g'
    ''' (0x67) returns False.
    ''' </summary>
    Public Function IsHexInput(ByVal Chr As Char) As Boolean
        'Is a hex number only, so ignore
        Dim Ascii As Integer = Asc(Chr)
        'Not in number range, or Character-Number-Character range
        If (Ascii >= &H21 AND Ascii <= &H2F) OrElse (Ascii >= &H3A AND Ascii <= &H40) OrElse _
        (Ascii >= &H47 AND Ascii <= &H60) OrElse (Ascii >= &H67 AND Ascii <= &HFF) Then Return False

        'Is in the hex number range, so return true
        Return True
    End Function

    Public Function IPtoByte(ByVal IP As String) As Byte()
        ' Needs at least four dot-separated parts, each 0–255; CByte throws on anything else, and
        ' any extra parts are ignored.
        Dim NumArray() As String = IP.Split("."c)
        Dim IPByte As Byte() = New Byte(3) {}
        IPByte(0) = CByte(NumArray(0))
        IPByte(1) = CByte(NumArray(1))
        IPByte(2) = CByte(NumArray(2))
        IPByte(3) = CByte(NumArray(3))
        Return IPByte
    End Function

    Public Function ByteToIP(ByVal ip() As Byte) As String
        Return ip(0) & "." & ip(1) & "." & ip(2) & "." & ip(3)
    End Function

    Public Function StringToInt(ByVal IP As String) As Long
        Dim ByT() As Byte = IPtoByte(IP)
        Return CLng(ByT(3)) + CLng(ByT(2)) * 256 + CLng(ByT(1)) * 65536 + CLng(ByT(0)) * 16777216
    End Function

    Public Function ByteToInt(ByVal IP As Byte()) As Long
        Return CLng(IP(3)) + CLng(IP(2)) * 256 + CLng(IP(1)) * 65536 + CLng(IP(0)) * 16777216
    End Function

    ''' <summary>
    ''' Inverse of StringToInt; values outside 0 to 4294967295 make a CByte conversion throw.
    ''' </summary>
    Public Function IntToString(ByVal IP As Long) As String
        Dim ByT() As Byte = New Byte(3) {}
        ByT(0) = CByte(IP \ 16777216)
        IP -= CLng(ByT(0)) * 16777216
        ByT(1) = CByte(IP \ 65536)
        IP -= CLng(ByT(1)) * 65536
        ByT(2) = CByte(IP \ 256)
        IP -= CLng(ByT(2)) * 256
        ByT(3) = CByte(IP)
        Return ByteToIP(ByT)
    End Function

#End Region

#Region "Subnet Stuff"
    Public Structure TestRange
        Public start As Long
        Public finish As Long
    End Structure

    Public Function SubnetFirstIP(ByVal IP As String, Optional ByVal Mask As String = "255.255.255.0") As Byte()
        Dim ByIP As Byte() = IPtoByte(IP)
        Dim ByMask As Byte() = IPtoByte(Mask)
        Dim BySub As Byte() = New Byte(3) {}

        BySub(0) = ByIP(0) And ByMask(0)
        BySub(1) = ByIP(1) And ByMask(1)
        BySub(2) = ByIP(2) And ByMask(2)
        BySub(3) = ByIP(3) And ByMask(3)
        BySub(3) += 1
        Return BySub
    End Function

    Public Function SubnetNetwork(ByVal IP As String, Optional ByVal Mask As String = "255.255.255.0") As Byte()
        Dim ByIP As Byte() = IPtoByte(IP)
        Dim ByMask As Byte() = IPtoByte(Mask)
        Dim BySub As Byte() = New Byte(3) {}

        BySub(0) = ByIP(0) And ByMask(0)
        BySub(1) = ByIP(1) And ByMask(1)
        BySub(2) = ByIP(2) And ByMask(2)
        BySub(3) = ByIP(3) And ByMask(3)
        Return BySub
    End Function

    Public Function SubnetLastIP(ByVal IP As String, Optional ByVal Mask As String = "255.255.255.0") As Byte()
        Dim ByIP As Byte() = SubnetNetwork(IP, Mask)
        Dim ByMask As Byte() = IPtoByte(Mask)
        Dim ByBcast As Byte() = New Byte(3) {}

        ' Inverting the mask gives the host bits; ORing them into the network address yields the
        ' broadcast address.
        ByBcast(0) = Not (ByMask(0))
        ByBcast(1) = Not (ByMask(1))
        ByBcast(2) = Not (ByMask(2))
        ByBcast(3) = Not (ByMask(3))

        Dim BySub As Byte() = New Byte(3) {}

        BySub(0) = ByIP(0) Or ByBcast(0)
        BySub(1) = ByIP(1) Or ByBcast(1)
        BySub(2) = ByIP(2) Or ByBcast(2)
        BySub(3) = ByIP(3) Or ByBcast(3)
        ' One below broadcast, so a /24 network gives x.x.x.254.
        BySub(3) -= 1

        Return BySub
    End Function

    ''' <summary>
    ''' Resolves this machine's own host name and keeps only IPv4 entries, growing the array by one
    ''' per match; with none it returns an empty array.
    ''' </summary>
    Public Function GetAllLocalIP() As String()
        Dim localIPs As IPAddress()
        Dim strHostName As String
        Dim tempIP As System.Net.IPAddress
        strHostName = System.Net.Dns.GetHostName()
        Dim iphe As IPHostEntry = Dns.GetHostEntry(strHostName)
        localIPs = iphe.AddressList
        Dim ipList As String() = New String() {}
        For Each tempIP In localIPs

            If tempIP.AddressFamily = AddressFamily.InterNetwork Then
                ReDim Preserve ipList(ipList.GetUpperBound(0) + 1)
                ipList(ipList.GetUpperBound(0)) = tempIP.ToString
            End If
        Next
        Return ipList
    End Function

    Public Function Add(ByVal IP As String, Optional ByVal value As Integer = 1) As String
        Dim Lng As Long = 0L

        Lng = StringToInt(IP)
        Lng = Lng + value
        Return IntToString(Lng)

    End Function
#End Region

    ''' <summary>
    ''' Hex mode gives colon-joined two-digit pairs, so {&amp;HA, &amp;HFF} gives "0A:FF"; otherwise
    ''' the bytes are dotted decimals. Reading past the array's end is swallowed, returning the
    ''' pairs built so far.
    ''' </summary>
    Public Function GetPart(ByVal Bytes() As Byte, ByVal Position As Integer, _
        ByVal Length As Integer, Optional ByVal AsHex As Boolean = True) As String
        Dim Part As String = ""
        Try
            Dim S As String
            For X As Integer = Position To Position + Length - 1
                If AsHex Then
                    S = Hex(Bytes(X))
                    If S.Length = 1 Then S = "0" & S

                    If Part.Length = 0 Then
                        Part += S
                    Else
                        Part += ":" & S
                    End If
                Else
                    S = Bytes(X).ToString

                    If Part.Length = 0 Then
                        Part += S
                    Else
                        Part += "." & S
                    End If
                End If
            Next
        Catch ex As Exception
            'Ignore
        End Try

        Return Part
    End Function

    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, _
  Optional ByRef ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objReader As System.IO.StreamWriter
        Try
            ' This StreamWriter constructor overwrites an existing file; on failure ErrInfo gets
            ' the message and the function returns False.
            objReader = New System.IO.StreamWriter(FullPath)
            objReader.Write(strData)
            objReader.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try

        Return bAns
    End Function

    Public Function GetFileContents(ByVal FullPath As String, _
       Optional ByRef ErrInfo As String = "") As String
        ' returns the contents of a text file as a string

        Dim sr As System.IO.StreamReader
        Try
            If System.IO.File.Exists(FullPath) Then
                sr = New System.IO.StreamReader(FullPath)
                GetFileContents = sr.ReadToEnd
                sr.Close()
            Else
                ' A missing file and a failed read both return text in place of contents; ErrInfo
                ' is set only for the exception case.
                GetFileContents = "File Not Found"
            End If
        Catch Ex As Exception
            ErrInfo = Ex.Message
            GetFileContents = Ex.Message
        End Try
    End Function

    Public Sub WriteToLog(ByVal msg As String)
        ' One log file per day, named by day of year and year, is appended to in the current
        ' directory, and each line is prefixed with the current time.
        Dim F As String = "Scan-" & Now.DayOfYear & "-" & Now.Year & ".log"
        Dim writer As New System.IO.StreamWriter(F, True)
        writer.WriteLine(Now.ToString & " - " & msg)
        writer.Close()
    End Sub

End Module
