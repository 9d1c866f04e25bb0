<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArpPing
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rtbOut = New System.Windows.Forms.RichTextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tbIP = New System.Windows.Forms.TextBox
        Me.btnFind = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtbOut
        '
        Me.rtbOut.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbOut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbOut.Location = New System.Drawing.Point(0, 40)
        Me.rtbOut.Name = "rtbOut"
        Me.rtbOut.ReadOnly = True
        Me.rtbOut.Size = New System.Drawing.Size(414, 148)
        Me.rtbOut.TabIndex = 0
        Me.rtbOut.TabStop = False
        Me.rtbOut.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.tbIP)
        Me.Panel1.Controls.Add(Me.btnFind)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(414, 20)
        Me.Panel1.TabIndex = 1
        '
        'tbIP
        '
        Me.tbIP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbIP.Location = New System.Drawing.Point(0, 0)
        Me.tbIP.Name = "tbIP"
        Me.tbIP.Size = New System.Drawing.Size(339, 20)
        Me.tbIP.TabIndex = 0
        '
        'btnFind
        '
        Me.btnFind.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFind.Location = New System.Drawing.Point(339, 0)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(75, 20)
        Me.btnFind.TabIndex = 1
        Me.btnFind.Text = "Find"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(414, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Enter the IP address of the RED:"
        '
        'ArpPing
        '
        Me.AcceptButton = Me.btnFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 188)
        Me.Controls.Add(Me.rtbOut)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "ArpPing"
        Me.Text = "Find RED by IP"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbOut As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tbIP As System.Windows.Forms.TextBox
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
