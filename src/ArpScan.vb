Imports System.Runtime.InteropServices
Imports REDAlert.Common

''' <summary>
''' Resolves a host name through DNS and a MAC through an ARP request for one IPv4 address.
''' </summary>
Public Class ArpScan

    ' OK, now on to the fun stuff. First off, here's our declaration
    ' to call the SendARP Windows API function.
    <DllImport("iphlpapi.dll", EntryPoint:="SendARP", ExactSpelling:=True)> _
    Public Shared Function SendARP( _
        ByVal DestIP As UInt32, _
        ByVal SrcIP As UInt32, _
        <Out()> ByVal pMacAddr() As Byte, _
            ByRef PhyAddrLen As Int32) _
        As Int32
    End Function

    ' OK, here is the signature for the DLL call that returns the
    ' exception codes back to us in words instead of in numbers.
    ' We can use this to return a string in place of the cryptic
    ' error message that comes back from SendARP
    Declare Function FormatMessage Lib "kernel32" Alias "FormatMessageA" _
   (ByVal dwFlags As FormatMessageFlags, _
    ByRef lpSource As Int32, _
    ByVal dwMessageId As Int32, _
    ByVal dwLanguageId As Languages, _
    ByVal lpBuffer As String, _
    ByVal nSize As Int32, _
    ByRef Arguments As Int32) As Int32

    ''' <summary>
    ''' Looks up the system message text for a Win32 error code, such as the value SendARP returns.
    ''' The trims run in order: spaces, then nulls, then LF before CR, because system messages end
    ''' in CR LF.
    ''' </summary>
    Public Function LastDllErrorInfo(ErrN As Int32) As String
        ' Take the error code from the previous call to a DLL and
        ' figure out what it means...
        Dim ErrMessage As String = Space(200)
        Dim NullInt32 As Int32 = 0
        Dim L As Int32 = ErrMessage.Length
        Dim A As Int32 = 0

        FormatMessage(FormatMessageFlags.FORMAT_MESSAGE_FROM_SYSTEM, NullInt32, ErrN, Languages.LANG_NEUTRAL, ErrMessage, L, A)

        Return ErrMessage.Trim.Trim(ControlChars.NullChar).Trim(ControlChars.Lf).Trim(ControlChars.Cr)
    End Function

    Public Function ResolveMac( _
        ByVal Address As Long) As String()
        Dim S As New System.Net.IPAddress(Address)
        Return ResolveMac(S)
    End Function

    Public Function ResolveMac( _
        ByVal Address As String) As String()

        Dim S As System.Net.IPAddress
        Try
            S = System.Net.IPAddress.Parse(Address)
            Return ResolveMac(S)
        Catch ex As Exception
            ' An address that does not parse returns this placeholder, with no host name, instead of
            ' throwing.
            Return New String(2) {Nothing, "0.0.0.0", "00:00:00:00:00:00"}
        End Try
    End Function
    Public Function ResolveMac( _
        ByVal DestAddress As System.Net.IPAddress, _
        Optional ByVal SrcAddress As System.Net.IPAddress = Nothing) _
        As String()

        ' Index 0 holds the host name, which stays Nothing if DNS fails. Index 1 holds the address
        ' text, or the DNS exception text. Index 2 holds the MAC, or error text.
        Dim Results(2) As String

        ' First, let's try to resolve the name of this device
        Results(1) = DestAddress.ToString
        Try
            Dim sHostName As String = DestAddress.ToString()
            Dim ipHostEntry As System.Net.IPHostEntry = _
                                       System.Net.Dns.GetHostEntry(sHostName)
            Results(0) = ipHostEntry.HostName
        Catch ex As Exception
            Results(1) = ex.ToString
        End Try

        ' Now let's do the heavy lifting, and resolve the MAC address
        Try
            ' Create a byte array to accept the returned MAC address
            ' from the SendARP function
            Dim bytes(5) As Byte

            ' This is passed ByRef: SendARP reads it as the buffer size and overwrites it with the
            ' number of bytes written. Six bytes holds an Ethernet MAC.
            Dim intLength As Int32 = bytes.Length
            ' A zero source address lets Windows choose the interface. The Address property throws
            ' for IPv6, and that exception text lands in Results(2) through the Catch below.
            Dim e As Int32 = SendARP( _
                CType(DestAddress.Address, UInt32), _
                CType(0, UInt32), _
                            bytes, intLength)

            ' Note: if you try to do a SendARP on a non-existant IP address,
            ' it will take a looonnnggg time to return (seems to be about 27 seconds).
            ' Better check the IP address first

            ' If the call returns anything but a Zero, it means there was
            ' an error, so we need to take care of it
            If e <> 0 Then
                Results(2) = LastDllErrorInfo(e)
                Return Results
            End If
            ' This just puts the array in "pretty" form for us so we
            ' get more familiar address.
            Dim MacAddress As String = BitConverter.ToString(bytes, 0, 6)
            ' The format is dash-separated uppercase hex, e.g. "00-1A-2B-3C-4D-5E". FormatMAC
            ' turns this into the colon form.
            Results(2) = MacAddress

        Catch ex As Exception
            Results(2) = ex.ToString
        End Try

        Return Results

    End Function
    Public Enum FormatMessageFlags As Integer
        FORMAT_MESSAGE_ALLOCATE_BUFFER = &H100
        FORMAT_MESSAGE_ARGUMENT_ARRAY = &H2000
        FORMAT_MESSAGE_FROM_HMODULE = &H800
        FORMAT_MESSAGE_FROM_STRING = &H400
        FORMAT_MESSAGE_FROM_SYSTEM = &H1000
        FORMAT_MESSAGE_IGNORE_INSERTS = &H200
        Zero = &H0
        FORMAT_MESSAGE_MAX_WIDTH_MASK = &HFF
    End Enum

    Public Enum Languages As Int16
        LANG_NEUTRAL = &H0
        SUBLANG_DEFAULT = 1
    End Enum

End Class
