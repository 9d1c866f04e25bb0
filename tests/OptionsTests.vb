''' <summary>The Options menu, and the switches' marker files that FrmMain_Load reads.</summary>
Public Class OptionsTests

    <Fact>
    Public Sub OptionsFlipEachModeAndTheNextStartReadsThemBack()
        UI.Run(Sub()
                   ' The Options menu saves settings under "RedAlert", so they are cleared both
                   ' before and after the test to keep other runs unaffected.
                   ClearSettings()
                   Try
                       ' The godmode marker file makes the Options menu visible.
                       Dim form As FrmMain = LoadedWithFiles("godmode", "")
                       Assert.True(form.OptionsToolStripMenuItem.Visible)
                       form.LabelScanModeToolStripMenuItem.PerformClick()
                       form.DetectAllASGsToolStripMenuItem.PerformClick()
                       Assert.True(form.LabelScanModeToolStripMenuItem.Checked)
                       Assert.True(form.DetectAllASGsToolStripMenuItem.Checked)
                       ' The godmode file turned the mode on after its check was set.
                       Dim monarch As Boolean = Common.MonarchMode
                       form.MonarchModeToolStripMenuItem.PerformClick()
                       ' MonarchMode is shared state already set by the godmode file, so the click
                       ' is checked against the value it had before, not a fixed one.
                       Assert.Equal(Not monarch, Common.MonarchMode)
                       Assert.Equal(Common.MonarchMode, form.MonarchModeToolStripMenuItem.Checked)

                       form.DebugToolStripMenuItem.PerformClick()
                       ' The Debug item adds a sample row whose MAC equals TestHost.MAC and whose
                       ' IP is 192.168.0.1.
                       Assert.Equal("192.168.0.1", Assert.Single(Rows(form, "00:1A:8C:01:79:93")).IP)
                       form.Close()

                       ' The new folder has no marker files, so these checks can only come from
                       ' the saved settings.
                       Dim again As FrmMain = LoadedWithFiles()
                       Assert.True(again.LabelScanModeToolStripMenuItem.Checked)
                       Assert.True(again.DetectAllASGsToolStripMenuItem.Checked)
                       Assert.Equal(Not monarch, again.MonarchModeToolStripMenuItem.Checked)
                       Assert.False(again.pnlDiagnostics.Visible)
                       again.AddDevice(Lease("00:1A:8C:16:00:07"))
                       ' With Detect all ASGs saved, this ASG MAC now gets a row, named "ASG 220".
                       Assert.Equal("ASG 220", Assert.Single(Rows(again, "00:1A:8C:16:00:07")).Device)
                       again.Close()
                   Finally
                       ClearSettings()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub MarkerFilesTurnModesOnForThatRunOnly()
        UI.Run(Sub()
                   ' The "all" and "godmode" files turn on the diagnostics panel, the Options menu
                   ' and ASG detection for this window.
                   Dim form As FrmMain = LoadedWithFiles("all", "", "godmode", "")
                   Assert.True(form.OptionsToolStripMenuItem.Visible)
                   Assert.True(form.pnlDiagnostics.Visible)
                   form.AddDevice(Lease("00:1A:8C:10:00:08"))
                   Assert.Equal("ASG 120", Assert.Single(Rows(form, "00:1A:8C:10:00:08")).Device)
                   form.Close()

                   ' A plain folder shows neither, and the ASG gives no row, so the marker files
                   ' leave no saved setting behind.
                   Dim plain As FrmMain = LoadedWithFiles()
                   Assert.False(plain.OptionsToolStripMenuItem.Visible)
                   plain.AddDevice(Lease("00:1A:8C:10:00:08"))
                   Assert.Empty(Rows(plain, "00:1A:8C:10:00:08"))
                   plain.Close()
               End Sub)
    End Sub
End Class
