''' <summary>
''' Finds a RED by its IPv4 address through ArpScan and adds it to the main window as a lease.
''' </summary>
Public Class ArpPing

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        Dim Results() As String = New ArpScan().ResolveMac(tbIP.Text)
        rtbOut.Text = String.Join(vbCrLf, Results)
        ' Only a MAC found by SendARP has the dashed form; index 2 holds error text otherwise.
        If System.Text.RegularExpressions.Regex.IsMatch(Results(2), "^[0-9A-F]{2}(-[0-9A-F]{2}){5}$") Then
            Dim lease As New FrmMain.DHCP
            lease.IP = tbIP.Text.Trim
            lease.MAC = Results(2).Replace("-", ":")
            My.Forms.FrmMain.AddDevice(lease)
        End If
    End Sub
End Class
