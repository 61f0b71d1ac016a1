Public Class Client3ChannelContainer
    Inherits System.Windows.Forms.UserControl
    Private _channels As ArrayList
    Private _MyBorderStyle As BorderStyle
    Private _ControlMovingThread As Threading.Thread
    Private Const CONTROL_HEIGHT_CONST As Integer = 37
    Public Event ChannelEntryClicked(ByVal channelname As String)
    Public Delegate Sub UpdateTopDelegate()
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        _channels = New ArrayList
    End Sub
    Private Sub ChannelClicked(ByVal ChannelName As String)
        RaiseEvent ChannelEntryClicked(ChannelName)
    End Sub
    ''' <summary>
    ''' Setting Parent adds the row to this control's Controls collection. The row's Top is its
    ''' index times the row height, so the third row (Count = 2) sits at Top 74.
    ''' </summary>
    Public Sub AddChannel(ByVal channelname As String, ByVal passworded As Boolean)
        'creates a new client 3 channel list object.
        Dim newCh As New client3ChannelListObject(Me, channelname, passworded)
        'wait just one damn miuntue, this function likes to accept a parent, so i'll make ME it's parent!!!
        newCh.Parent = Me
        newCh.Left = 0
        newCh.Height = Client3ChannelContainer.CONTROL_HEIGHT_CONST
        newCh.Top = _channels.Count * Client3ChannelContainer.CONTROL_HEIGHT_CONST
        newCh.Visible = True
        newCh.BorderStyle = _MyBorderStyle
        AddHandler newCh.onChannelClicked, AddressOf ChannelClicked
        _channels.Add(newCh)
        ' Widths are recomputed after every add because a new row can make the vertical scroll bar
        ' appear.
        DSDS()
    End Sub
    Public Sub RemoveChannel(ByVal channelName As String)
        ' Exit For is required: removing from the ArrayList during For Each would fail on the next
        ' iteration. Only the first row with a matching name is removed.
        For Each ccle As client3ChannelListObject In _channels
            If ccle.ChannelName = channelName Then
                ccle.Visible = False
                ' Top is read before removal so the mover knows which rows sit below the gap.
                Dim top As Integer = ccle.Top
                _channels.Remove(ccle)
                _ControlMovingThread = New System.Threading.Thread(Sub() ControlMover(top))
                _ControlMovingThread.IsBackground = True
                _ControlMovingThread.Start()
                Exit For
            End If
        Next
    End Sub
    Private Sub U_Top(ByVal contr As client3ChannelListObject)
        ' Invoke runs the callback on the thread that owns the row, because ControlMover runs on a
        ' background thread.
        contr.Invoke(contr.OnTopUpdateCallback)
    End Sub
    ''' <summary>
    ''' This waits about 1 s (100 × 10 ms), then makes 37 passes, one per unit of row height, 7 ms
    ''' apart. Each pass works on a copy of the list.
    ''' </summary>
    Private Sub ControlMover(ByVal startTop As Integer)
        For i As Integer = 100 To 1 Step -1
            System.Threading.Thread.Sleep(10)
        Next
        Dim TimesToShift As Integer = CONTROL_HEIGHT_CONST
        While TimesToShift > 0
            For Each ccle As client3ChannelListObject In _channels.ToArray
                If ccle.Top >= startTop Then
                    U_Top(ccle)
                End If
            Next
            TimesToShift -= 1
            System.Threading.Thread.Sleep(7)
        End While
    End Sub
    Private Function ContainsChannel(ByVal name As String) As Boolean
        For Each cle As client3ChannelListObject In _channels
            If cle.ChannelName = name Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' With a visible scroll bar, 20 is left for it, so a width of 150 gives 130 rather than 148.
    ''' </summary>
    Private Sub DSDS()
        For Each ccle As client3ChannelListObject In _channels
            If Me.VerticalScroll.Visible Then
                ccle.Width = Me.Width - 20
            Else
                ccle.Width = Me.Width - 2
            End If
        Next
    End Sub
    Public Sub SetMemberCount(ByVal chan As String, ByVal cnt As Integer)
        For Each ccle As client3ChannelListObject In _channels
            If ccle.ChannelName = chan Then
                ccle.SetOnlineCount(cnt)
                Exit For
            End If
        Next
    End Sub
    Public Property ElementBorderStyle() As BorderStyle
        Set(ByVal value As BorderStyle)
            _MyBorderStyle = value
        End Set
        Get
            Return _MyBorderStyle
        End Get
    End Property
End Class
