<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GamesListObject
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GamesListObject))
        Me.lblHostname = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl = New System.Windows.Forms.Label()
        Me.lbl_MappackName = New System.Windows.Forms.Label()
        Me.lblHostPing = New System.Windows.Forms.Label()
        Me.PB_Seat3 = New System.Windows.Forms.PictureBox()
        Me.PB_Seat2 = New System.Windows.Forms.PictureBox()
        Me.PB_Seat1 = New System.Windows.Forms.PictureBox()
        Me.PB_Host = New System.Windows.Forms.PictureBox()
        Me.GLO_TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtGameOptions = New System.Windows.Forms.PictureBox()
        Me.PB_Seat4 = New System.Windows.Forms.PictureBox()
        Me.PB_Seat5 = New System.Windows.Forms.PictureBox()
        Me.PB_Seat6 = New System.Windows.Forms.PictureBox()
        Me.PB_Seat7 = New System.Windows.Forms.PictureBox()
        CType(Me.PB_Seat3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Seat2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Seat1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Host, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtGameOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Seat4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Seat5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Seat6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB_Seat7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblHostname
        '
        Me.lblHostname.AutoSize = True
        Me.lblHostname.BackColor = System.Drawing.Color.Transparent
        Me.lblHostname.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHostname.ForeColor = System.Drawing.SystemColors.Control
        Me.lblHostname.Location = New System.Drawing.Point(31, 1)
        Me.lblHostname.Name = "lblHostname"
        Me.lblHostname.Size = New System.Drawing.Size(79, 16)
        Me.lblHostname.TabIndex = 7
        Me.lblHostname.Text = "Username"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label4.Location = New System.Drawing.Point(32, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Ping:"
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.BackColor = System.Drawing.Color.Transparent
        Me.lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl.ForeColor = System.Drawing.Color.White
        Me.lbl.Location = New System.Drawing.Point(32, 30)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(31, 13)
        Me.lbl.TabIndex = 9
        Me.lbl.Text = "Map:"
        '
        'lbl_MappackName
        '
        Me.lbl_MappackName.BackColor = System.Drawing.Color.Transparent
        Me.lbl_MappackName.ForeColor = System.Drawing.Color.White
        Me.lbl_MappackName.Location = New System.Drawing.Point(60, 31)
        Me.lbl_MappackName.Name = "lbl_MappackName"
        Me.lbl_MappackName.Size = New System.Drawing.Size(105, 17)
        Me.lbl_MappackName.TabIndex = 10
        Me.lbl_MappackName.Text = "The Beginning"
        '
        'lblHostPing
        '
        Me.lblHostPing.AutoSize = True
        Me.lblHostPing.BackColor = System.Drawing.Color.Transparent
        Me.lblHostPing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHostPing.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblHostPing.Location = New System.Drawing.Point(65, 17)
        Me.lblHostPing.Name = "lblHostPing"
        Me.lblHostPing.Size = New System.Drawing.Size(13, 13)
        Me.lblHostPing.TabIndex = 11
        Me.lblHostPing.Text = "0"
        '
        'PB_Seat3
        '
        Me.PB_Seat3.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PB_Seat3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PB_Seat3.ErrorImage = Nothing
        Me.PB_Seat3.Location = New System.Drawing.Point(53, 50)
        Me.PB_Seat3.Name = "PB_Seat3"
        Me.PB_Seat3.Size = New System.Drawing.Size(16, 16)
        Me.PB_Seat3.TabIndex = 3
        Me.PB_Seat3.TabStop = False
        Me.PB_Seat3.Visible = False
        '
        'PB_Seat2
        '
        Me.PB_Seat2.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PB_Seat2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PB_Seat2.ErrorImage = Nothing
        Me.PB_Seat2.Location = New System.Drawing.Point(30, 50)
        Me.PB_Seat2.Name = "PB_Seat2"
        Me.PB_Seat2.Size = New System.Drawing.Size(16, 16)
        Me.PB_Seat2.TabIndex = 2
        Me.PB_Seat2.TabStop = False
        Me.PB_Seat2.Visible = False
        '
        'PB_Seat1
        '
        Me.PB_Seat1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PB_Seat1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PB_Seat1.ErrorImage = Nothing
        Me.PB_Seat1.Location = New System.Drawing.Point(7, 50)
        Me.PB_Seat1.Name = "PB_Seat1"
        Me.PB_Seat1.Size = New System.Drawing.Size(16, 16)
        Me.PB_Seat1.TabIndex = 1
        Me.PB_Seat1.TabStop = False
        '
        'PB_Host
        '
        Me.PB_Host.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PB_Host.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PB_Host.Location = New System.Drawing.Point(6, 7)
        Me.PB_Host.Name = "PB_Host"
        Me.PB_Host.Size = New System.Drawing.Size(24, 24)
        Me.PB_Host.TabIndex = 0
        Me.PB_Host.TabStop = False
        '
        'GLO_TT
        '
        Me.GLO_TT.IsBalloon = True
        '
        'BtGameOptions
        '
        Me.BtGameOptions.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.BtGameOptions.BackgroundImage = CType(resources.GetObject("BtGameOptions.BackgroundImage"), System.Drawing.Image)
        Me.BtGameOptions.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtGameOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BtGameOptions.Location = New System.Drawing.Point(144, 3)
        Me.BtGameOptions.Name = "BtGameOptions"
        Me.BtGameOptions.Size = New System.Drawing.Size(21, 27)
        Me.BtGameOptions.TabIndex = 12
        Me.BtGameOptions.TabStop = False
        Me.BtGameOptions.Visible = False
        '
        'PB_Seat4
        '
        Me.PB_Seat4.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PB_Seat4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PB_Seat4.ErrorImage = Nothing
        Me.PB_Seat4.Location = New System.Drawing.Point(75, 50)
        Me.PB_Seat4.Name = "PB_Seat4"
        Me.PB_Seat4.Size = New System.Drawing.Size(16, 16)
        Me.PB_Seat4.TabIndex = 13
        Me.PB_Seat4.TabStop = False
        Me.PB_Seat4.Visible = False
        '
        'PB_Seat5
        '
        Me.PB_Seat5.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PB_Seat5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PB_Seat5.ErrorImage = Nothing
        Me.PB_Seat5.Location = New System.Drawing.Point(97, 50)
        Me.PB_Seat5.Name = "PB_Seat5"
        Me.PB_Seat5.Size = New System.Drawing.Size(16, 16)
        Me.PB_Seat5.TabIndex = 14
        Me.PB_Seat5.TabStop = False
        Me.PB_Seat5.Visible = False
        '
        'PB_Seat6
        '
        Me.PB_Seat6.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PB_Seat6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PB_Seat6.ErrorImage = Nothing
        Me.PB_Seat6.Location = New System.Drawing.Point(119, 50)
        Me.PB_Seat6.Name = "PB_Seat6"
        Me.PB_Seat6.Size = New System.Drawing.Size(16, 16)
        Me.PB_Seat6.TabIndex = 15
        Me.PB_Seat6.TabStop = False
        Me.PB_Seat6.Visible = False
        '
        'PB_Seat7
        '
        Me.PB_Seat7.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PB_Seat7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PB_Seat7.ErrorImage = Nothing
        Me.PB_Seat7.Location = New System.Drawing.Point(140, 50)
        Me.PB_Seat7.Name = "PB_Seat7"
        Me.PB_Seat7.Size = New System.Drawing.Size(16, 16)
        Me.PB_Seat7.TabIndex = 16
        Me.PB_Seat7.TabStop = False
        Me.PB_Seat7.Visible = False
        '
        'GamesListObject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.PB_Seat7)
        Me.Controls.Add(Me.PB_Seat6)
        Me.Controls.Add(Me.PB_Seat5)
        Me.Controls.Add(Me.PB_Seat4)
        Me.Controls.Add(Me.BtGameOptions)
        Me.Controls.Add(Me.lblHostPing)
        Me.Controls.Add(Me.lbl_MappackName)
        Me.Controls.Add(Me.lbl)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblHostname)
        Me.Controls.Add(Me.PB_Seat3)
        Me.Controls.Add(Me.PB_Seat2)
        Me.Controls.Add(Me.PB_Seat1)
        Me.Controls.Add(Me.PB_Host)
        Me.DoubleBuffered = True
        Me.Name = "GamesListObject"
        Me.Size = New System.Drawing.Size(168, 73)
        CType(Me.PB_Seat3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Seat2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Seat1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Host, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtGameOptions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Seat4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Seat5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Seat6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB_Seat7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PB_Host As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Seat1 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Seat2 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Seat3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblHostname As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lbl As System.Windows.Forms.Label
    Friend WithEvents lbl_MappackName As System.Windows.Forms.Label
    Friend WithEvents lblHostPing As System.Windows.Forms.Label
    Friend WithEvents GLO_TT As System.Windows.Forms.ToolTip
    Friend WithEvents BtGameOptions As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Seat4 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Seat5 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Seat6 As System.Windows.Forms.PictureBox
    Friend WithEvents PB_Seat7 As System.Windows.Forms.PictureBox

End Class
