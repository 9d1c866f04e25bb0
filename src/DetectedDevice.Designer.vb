<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetectedDevice
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblDevice = New System.Windows.Forms.Label
        Me.tbDevice = New System.Windows.Forms.TextBox
        Me.lblIP = New System.Windows.Forms.Label
        Me.btnRemove = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbCarton = New System.Windows.Forms.TextBox
        Me.lblResult = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblDevice
        '
        Me.lblDevice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDevice.Location = New System.Drawing.Point(3, 5)
        Me.lblDevice.Name = "lblDevice"
        Me.lblDevice.Size = New System.Drawing.Size(70, 15)
        Me.lblDevice.TabIndex = 0
        '
        'tbDevice
        '
        Me.tbDevice.Location = New System.Drawing.Point(76, 2)
        Me.tbDevice.Name = "tbDevice"
        Me.tbDevice.ReadOnly = True
        Me.tbDevice.Size = New System.Drawing.Size(115, 20)
        Me.tbDevice.TabIndex = 1
        '
        'lblIP
        '
        Me.lblIP.Location = New System.Drawing.Point(197, 5)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(105, 15)
        Me.lblIP.TabIndex = 2
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(308, 2)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(24, 20)
        Me.btnRemove.TabIndex = 5
        Me.btnRemove.Text = "X"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 15)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Carton label:"
        '
        'tbCarton
        '
        Me.tbCarton.Enabled = False
        Me.tbCarton.Location = New System.Drawing.Point(76, 26)
        Me.tbCarton.Name = "tbCarton"
        Me.tbCarton.Size = New System.Drawing.Size(115, 20)
        Me.tbCarton.TabIndex = 4
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(197, 29)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(135, 15)
        Me.lblResult.TabIndex = 6
        '
        'DetectedDevice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.lblDevice)
        Me.Controls.Add(Me.tbDevice)
        Me.Controls.Add(Me.lblIP)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbCarton)
        Me.Controls.Add(Me.lblResult)
        Me.Name = "DetectedDevice"
        Me.Size = New System.Drawing.Size(338, 50)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDevice As System.Windows.Forms.Label
    Friend WithEvents tbDevice As System.Windows.Forms.TextBox
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbCarton As System.Windows.Forms.TextBox
    Friend WithEvents lblResult As System.Windows.Forms.Label
End Class
