<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Client3UserlistContainer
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Client3UserlistContainer))
        Me.StatusList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'StatusList
        '
        Me.StatusList.ImageStream = CType(resources.GetObject("StatusList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.StatusList.TransparentColor = System.Drawing.Color.Transparent
        Me.StatusList.Images.SetKeyName(0, "gaming")
        Me.StatusList.Images.SetKeyName(1, "online")
        Me.StatusList.Images.SetKeyName(2, "away")
        '
        'Client3UserlistContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "Client3UserlistContainer"
        Me.Size = New System.Drawing.Size(150, 326)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StatusList As System.Windows.Forms.ImageList

End Class
