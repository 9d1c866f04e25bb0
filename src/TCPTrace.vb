' Resolves the host typed in tbHost through DNS, then tries one TCP connection to its first
' address and reports each step in rtbOut. The handler stores the lookup in red and Connect reads
' its address from there, so Connect needs a successful lookup first.
Imports System.Net
Imports System.Net.Sockets

Public Class tcpTrace
    ''' <summary>
    ''' Holds the last DNS result; Nothing marks a failed lookup, and the connection step is then
    ''' skipped.
    ''' </summary>
    Dim red As IPHostEntry = Nothing

    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click
        ' Disabled while working, since DoEvents below lets further clicks be processed mid-run.
        btnTrace.Enabled = False
        Try
            red = Dns.GetHostEntry(tbHost.Text)
            rtbOut.Text = "Found: " & red.HostName & " (" & red.AddressList(0).ToString & ")" & vbCrLf
        Catch ex As Exception
            red = Nothing
            rtbOut.Text = "Unable to locate RED provisioning server." & vbCrLf
        End Try
        Application.DoEvents()

        If Not red Is Nothing Then
            Dim isConnected As Boolean = False
            ' 255 is the largest value a byte holds, so CByte cannot overflow.
            Dim count As Integer = 255

            If Connect(tbHost.Text, CByte(count)) Then
                rtbOut.AppendText(count & ": Connected to host" & vbCrLf)
                isConnected = True
            Else
                rtbOut.AppendText(count & ": Not Connected." & vbCrLf)
            End If

            Application.DoEvents()

            If isConnected Then
                rtbOut.AppendText("Connect to provisioning server successfully.")
            Else
                rtbOut.AppendText("Failed to connect to provisioning server.")
            End If

        End If
        btnTrace.Enabled = True
    End Sub
    Private Function Connect(ByVal host As String, ByVal ttl As Byte, Optional ByVal port As Integer = 3400) As Boolean
        Dim sock As Socket = Nothing
        Try
            sock = New Socket(red.AddressList(0).AddressFamily, SocketType.Stream, ProtocolType.Tcp)
            sock.Ttl = ttl
            sock.ReceiveTimeout = 10
            sock.SendTimeout = 10
            ' Connected is read before the Finally block closes the socket.
            sock.Connect(red.AddressList(0), port)
            Return sock.Connected
        Catch sockEx As SocketException
            Select Case sockEx.ErrorCode
                ' This error code is dropped without a message; every exception still ends in
                ' Return False.
                Case 10060
                Case Else
                    rtbOut.AppendText("Socket Exception " & sockEx.ErrorCode & ": " & sockEx.Message & vbCrLf)
            End Select
        Catch ex As Exception
            rtbOut.AppendText("Exception: " & ex.Message & vbCrLf)
        Finally
            If sock IsNot Nothing Then sock.Close()
        End Try
        Return False
    End Function

End Class
