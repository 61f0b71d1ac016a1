''' <summary>
''' Displays one channel row: its name, a lock icon from the container's ChannelIcons (image 0 when
''' passworded, 1 otherwise) and a user count. Double-clicking the row or its name label raises
''' onChannelClicked with the channel name, which the container passes on as its own event. The
''' container slides the row by invoking OnTopUpdateCallback, and each call moves it one pixel up.
''' </summary>
Public Class client3ChannelListObject
    Inherits System.Windows.Forms.UserControl
    Private _ControlIndex As Integer
    Private _ChannelName As String
    Private _Passworded As Boolean
    Private _ParentControl As Client3ChannelContainer
    Public Delegate Sub onChannelClickedEventHandler(ByVal channelName As String)
    Public Event onChannelClicked As onChannelClickedEventHandler
    Public OnTopUpdateCallback As Client3ChannelContainer.UpdateTopDelegate
    Property ControlIndex() As Integer
        Get
            Return _ControlIndex
        End Get
        Set(ByVal value As Integer)
            _ControlIndex = value
        End Set
    End Property
    Sub New(ByVal pt As Client3ChannelContainer, ByVal channelname As String, ByVal bpassworded As Boolean)
        InitializeComponent()
        _ParentControl = pt
        _ChannelName = channelname
        _Passworded = bpassworded
        lblChanName.Text = channelname
        If bpassworded Then
            channellock.BackgroundImage = _ParentControl.ChannelIcons.Images(0)
        Else
            channellock.BackgroundImage = _ParentControl.ChannelIcons.Images(1)
        End If
        ' The container invokes this callback repeatedly to slide the row up one pixel at a time.
        OnTopUpdateCallback = AddressOf SetTop
    End Sub
    Private Sub SetTop()
        ' The container's 37 passes of one pixel each move a row up by at most one row height per
        ' slide.
        Top -= 1
    End Sub
    Public Sub SetOnlineCount(ByVal cnt As Integer)
        ' A count of 5 shows as "5 Users".
        lbl_UserCount.Text = CStr(cnt) & " Users"
    End Sub
    Public ReadOnly Property Passworded()
        Get
            Return _Passworded
        End Get
    End Property
    Public ReadOnly Property ChannelName() As String
        Get
            Return _ChannelName
        End Get
    End Property
    Private Sub lblChanName_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblChanName.MouseDoubleClick
        ' A double-click on the label goes to the label and not to the row, so both handlers raise
        ' the same event.
        RaiseEvent onChannelClicked(_ChannelName)
    End Sub
    Private Sub client3ChannelListObject_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent onChannelClicked(_ChannelName)
    End Sub
    Private Sub client3ChannelListObject_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' The lighter color marks the row under the mouse, and MouseLeave puts back the darker
        ' one.
        Me.BackColor = System.Drawing.Color.FromArgb(203, 220, 239)
    End Sub
    Private Sub client3ChannelListObject_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Me.BackColor = System.Drawing.Color.FromArgb(153, 180, 209)
    End Sub
End Class
