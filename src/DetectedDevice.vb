''' <summary>
''' One detected device in FrmMain.pnlDetectedReds. The MAC is held in tbDevice, read-only, so it
''' can be selected and copied.
''' </summary>
Public Class DetectedDevice

    Public Property Device() As String
        Get
            Return lblDevice.Text
        End Get
        Set(ByVal value As String)
            lblDevice.Text = value
        End Set
    End Property

    Public Property MAC() As String
        Get
            Return tbDevice.Text
        End Get
        Set(ByVal value As String)
            tbDevice.Text = value
        End Set
    End Property

    Public Property IP() As String
        Get
            Return lblIP.Text
        End Get
        Set(ByVal value As String)
            lblIP.Text = value
        End Set
    End Property

    ''' <summary>
    ''' In label scan mode the carton field takes the scanned label.
    ''' </summary>
    Public Property FactoryMode() As Boolean
        Get
            Return tbCarton.Enabled
        End Get
        Set(ByVal value As Boolean)
            tbCarton.Enabled = value
        End Set
    End Property

    Private Sub tbCarton_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbCarton.KeyDown
        ' A scanner ends the label with Enter; an empty field records nothing.
        Dim CartonLabel As String = tbCarton.Text.Trim
        If e.KeyCode <> Keys.Enter OrElse CartonLabel.Length = 0 Then Exit Sub
        Dim ID As String = Common.LookupID(MAC)
        Dim Matched As Boolean = String.Equals(CartonLabel, ID, StringComparison.OrdinalIgnoreCase)
        If Matched Then
            lblResult.ForeColor = Color.Green
            lblResult.Text = "Label matches"
        Else
            lblResult.ForeColor = Color.Red
            lblResult.Text = "WRONG LABEL"
        End If
        Common.WriteToLog("Label scan MAC: " & MAC & " IP: " & IP & " Label: " & CartonLabel & " ID: " & ID & " Match: " & Matched)
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        CType(FindForm(), FrmMain).RemoveDevice(MAC)
    End Sub
End Class
