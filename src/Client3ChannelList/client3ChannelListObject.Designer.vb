<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class client3ChannelListObject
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
        Me.channellock = New System.Windows.Forms.PictureBox
        Me.lbl_UserCount = New System.Windows.Forms.Label
        Me.lblChanName = New System.Windows.Forms.Label
        CType(Me.channellock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'channellock
        '
        Me.channellock.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.channellock.Location = New System.Drawing.Point(7, 7)
        Me.channellock.Name = "channellock"
        Me.channellock.Size = New System.Drawing.Size(24, 24)
        Me.channellock.TabIndex = 0
        Me.channellock.TabStop = False
        '
        'lbl_UserCount
        '
        Me.lbl_UserCount.AutoSize = True
        Me.lbl_UserCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UserCount.ForeColor = System.Drawing.Color.Snow
        Me.lbl_UserCount.Location = New System.Drawing.Point(36, 21)
        Me.lbl_UserCount.Name = "lbl_UserCount"
        Me.lbl_UserCount.Size = New System.Drawing.Size(43, 13)
        Me.lbl_UserCount.TabIndex = 3
        Me.lbl_UserCount.Text = "0 Users"
        '
        'lblChanName
        '
        Me.lblChanName.AutoSize = True
        Me.lblChanName.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChanName.ForeColor = System.Drawing.Color.White
        Me.lblChanName.Location = New System.Drawing.Point(36, 5)
        Me.lblChanName.Name = "lblChanName"
        Me.lblChanName.Size = New System.Drawing.Size(102, 16)
        Me.lblChanName.TabIndex = 4
        Me.lblChanName.Text = "Channel Name"
        '
        'client3ChannelListObject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.Controls.Add(Me.lblChanName)
        Me.Controls.Add(Me.lbl_UserCount)
        Me.Controls.Add(Me.channellock)
        Me.Name = "client3ChannelListObject"
        Me.Size = New System.Drawing.Size(148, 38)
        CType(Me.channellock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents channellock As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_UserCount As System.Windows.Forms.Label
    Friend WithEvents lblChanName As System.Windows.Forms.Label

End Class
