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
        ' Synchronized, as ControlMover copies it on its own thread while the UI thread changes it.
        _channels = ArrayList.Synchronized(New ArrayList)
    End Sub
    Private Sub ChannelClicked(ByVal ChannelName As String)
        RaiseEvent ChannelEntryClicked(ChannelName)
    End Sub
    ''' <summary>
    ''' Setting Parent adds the row to this control's Controls collection. The row starts right
    ''' below the last one, so a slide still pending for that row moves it too; with none, its Top
    ''' is its index times the row height, so the third row (Count = 2) sits at Top 74.
    ''' </summary>
    Public Sub AddChannel(ByVal channelname As String, ByVal passworded As Boolean)
        'creates a new client 3 channel list object.
        Dim newCh As New client3ChannelListObject(Me, channelname, passworded)
        'wait just one damn miuntue, this function likes to accept a parent, so i'll make ME it's parent!!!
        newCh.Parent = Me
        newCh.Left = 0
        newCh.Height = Client3ChannelContainer.CONTROL_HEIGHT_CONST
        Dim top As Integer = 0
        If _channels.Count > 0 Then top = CType(_channels(_channels.Count - 1), client3ChannelListObject).Top + Client3ChannelContainer.CONTROL_HEIGHT_CONST
        newCh.Top = top
        newCh.Visible = True
        newCh.BorderStyle = _MyBorderStyle
        AddHandler newCh.onChannelClicked, AddressOf ChannelClicked
        _channels.Add(newCh)
        ' Widths are recomputed after every add because a new row can make the vertical scroll bar
        ' appear.
        FitRowWidths()
    End Sub
    Public Sub RemoveChannel(ByVal channelName As String)
        ' Exit For is required: removing from the ArrayList during For Each would fail on the next
        ' iteration. Only the first row with a matching name is removed.
        For Each ccle As client3ChannelListObject In _channels
            If ccle.ChannelName = channelName Then
                ccle.Visible = False
                _channels.Remove(ccle)
                ccle.Dispose()
                _ControlMovingThread = New System.Threading.Thread(AddressOf ControlMover)
                _ControlMovingThread.IsBackground = True
                _ControlMovingThread.Start()
                Exit For
            End If
        Next
    End Sub
    Private Sub UpdateTop(ByVal contr As client3ChannelListObject)
        ' Invoke runs the callback on the thread that owns the row, because ControlMover runs on a
        ' background thread. A row disposed meanwhile (removed, or its form closed) is not moved.
        Try
            contr.Invoke(contr.OnTopUpdateCallback)
        Catch ex As InvalidOperationException
        End Try
    End Sub
    ''' <summary>
    ''' This waits about 1 s (100 × 10 ms), then makes 37 passes, one per unit of row height, 7 ms
    ''' apart. Each pass works on a copy of the list, and moves each row that is below its place
    ''' (its index times the row height, in the scrolled view): the rows below the removed one, and
    ''' a row added below them meanwhile. While two slides run, such a row gets the steps of both.
    ''' </summary>
    Private Sub ControlMover()
        For i As Integer = 100 To 1 Step -1
            System.Threading.Thread.Sleep(10)
        Next
        Dim TimesToShift As Integer = CONTROL_HEIGHT_CONST
        While TimesToShift > 0
            Dim rows As Object() = _channels.ToArray
            For Each ccle As client3ChannelListObject In rows
                If ccle.Top - AutoScrollPosition.Y > Array.IndexOf(rows, ccle) * CONTROL_HEIGHT_CONST Then
                    UpdateTop(ccle)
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
    Private Sub FitRowWidths()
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
