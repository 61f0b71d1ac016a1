''' <summary>
''' Shows one Client3USerlistObject per user, stacked top-down in rows of CONTROL_HEIGHT_CONST
''' pixels, so a row's Top is its index times that height.
''' </summary>
Public Class Client3UserlistContainer
    Inherits UserControl

    '[Events]
    Public Event UserEntryClicked(ByVal username As String, ByVal ItemPosition As Point)
    Public Event UserEntryDoubleClicked(ByVal username As String)

    '[Datamembers]
    Private _DesignatedImageList As ImageList
    Private _MyBorderStyle As BorderStyle
    Private _UserControls As ArrayList
    Private _ControlMovingThread As Threading.Thread
    ''' <summary>
    ''' This is both the height of each row and the distance ControlMover slides the rows below a
    ''' removed entry.
    ''' </summary>
    Private Const CONTROL_HEIGHT_CONST As Integer = 37
    Public Delegate Sub UpdateTopDelegate()

    '[Properties]
    Public Property MyImageList() As ImageList
        Get
            Return _DesignatedImageList
        End Get
        Set(ByVal value As ImageList)
            _DesignatedImageList = value
        End Set
    End Property
    Public Property ElementBorderStyle() As BorderStyle
        Get
            Return _MyBorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            _MyBorderStyle = value
        End Set
    End Property

    '[Events]
    Public Sub UserItemClicked(ByVal userName As String, ByVal sender As Client3USerlistObject)
        ' The location is relative to this container, so a handler can place a context menu next
        ' to the entry.
        RaiseEvent UserEntryClicked(userName, sender.Location)
    End Sub
    Public Sub UserItemDoubleClicked(ByVal username As String, ByVal sender As Client3USerlistObject)
        RaiseEvent UserEntryDoubleClicked(username)
    End Sub

    '[Constructor]
    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ' Synchronized, as ControlMover copies it on its own thread while the UI thread changes it.
        _UserControls = ArrayList.Synchronized(New ArrayList)
    End Sub

    '[Methods]
    Public Sub AddUser(ByVal UserName As String, ByVal UserRank As String, ByVal initialstatus As String)
        ' A name that is already listed is ignored, so each name appears in at most one row.
        If ContainsUser(UserName) = True Then Exit Sub
        ' The new row starts right below the last one, so a slide still pending for that row moves
        ' it too. For example, with three rows already listed and none sliding it starts at Top 111.
        Dim StartTopValue As Integer = 0
        If _UserControls.Count > 0 Then StartTopValue = CType(_UserControls(_UserControls.Count - 1), Client3USerlistObject).Top + CONTROL_HEIGHT_CONST
        ' The entry reads MyImageList and StatusList through this reference, so MyImageList must
        ' be set before the first AddUser.
        Dim uc As Client3USerlistObject = New Client3USerlistObject(Me, _UserControls.Count, UserName, UserRank)

        '[Edit initial status]
        uc.SetStatus(initialstatus)
        '[]

        uc.Parent = Me
        uc.Left = 0
        uc.Top = StartTopValue
        uc.Height = CONTROL_HEIGHT_CONST
        uc.Width = Me.Width
        uc.Visible = True
        uc.BorderStyle = _MyBorderStyle
        AddHandler uc.UserItemClicked, AddressOf UserItemClicked
        AddHandler uc.UserItemDoubleClicked, AddressOf UserItemDoubleClicked
        _UserControls.Add(uc)

        'Check for the vscrollbar
        FitRowWidths()
    End Sub
    Public Sub RemoveUser(ByVal UserName As String)
        ' This loops over a copy because the matching entry is removed from the list inside the
        ' loop.
        For Each Contr As Client3USerlistObject In _UserControls.ToArray
            If Contr.UserSN = UserName Then
                Contr.Visible = False
                _UserControls.Remove(Contr)
                ' This also ends its gaming timer, at the timer's next pass.
                Contr.Dispose()
                ' The wait and the slide run on a background thread so the UI thread stays
                ' responsive, and the thread does not keep the process alive.
                _ControlMovingThread = New Threading.Thread(AddressOf ControlMover)
                _ControlMovingThread.IsBackground = True
                _ControlMovingThread.Start()
                Exit For
            End If
        Next
        'Check for the vscrollbar
        FitRowWidths()
    End Sub
    Public Sub SetUserStatus(ByVal Username As String, ByVal Status As String)
        ' A name that is not listed is ignored, and only the first match is updated.
        For Each Contr As Client3USerlistObject In _UserControls.ToArray
            If Contr.UserSN = Username Then
                Contr.SetStatus(Status)
                Exit For
            End If
        Next
    End Sub
    Public Sub SetUserGaming(ByVal Username As String, ByVal gaming As Boolean, ByVal StartedTime As DateTime)
        For Each Contr As Client3USerlistObject In _UserControls.ToArray
            If Contr.UserSN = Username Then
                Contr.SetGaming(gaming, StartedTime)
                Exit For
            End If
        Next
    End Sub

    '[Internal Computing]
    Private Function ContainsUser(ByVal username As String) As Boolean
        For Each Contr As Client3USerlistObject In _UserControls
            If Contr.UserSN = username Then Return True
        Next
        Return False
    End Function
    Private Sub ControlMover()
        ' This waits about one second (100 × 10 ms) before any row moves.
        For w As Integer = 100 To 1 Step -1
            Threading.Thread.Sleep(10)
        Next
        ' This makes 37 one-pixel steps, 7 ms apart, so each row moves up exactly one row height
        ' in about a quarter of a second.
        Dim i As Integer = CONTROL_HEIGHT_CONST
        Do Until i <= 0 ' Loop until all Controls are moved to the new position.
            Dim rows As Object() = _UserControls.ToArray
            For Each uc As Client3USerlistObject In rows
                ' A row below its place (its index times the row height, in the scrolled view)
                ' moves: the rows below the removed one, and a row added below them meanwhile.
                ' While two slides run, such a row gets the steps of both.
                If uc.Top - AutoScrollPosition.Y > Array.IndexOf(rows, uc) * CONTROL_HEIGHT_CONST Then
                    UpdateTop(uc)
                End If
            Next
            i -= 1
            Threading.Thread.Sleep(7)
        Loop
    End Sub
    Private Sub UpdateTop(ByVal contr As Client3USerlistObject)
        ' Invoke runs SetTop on the thread that owns the entry, and it waits until SetTop
        ' finishes. A row disposed meanwhile (removed, or its form closed) is not moved.
        Try
            contr.Invoke(contr.OnTopUpdateCallback)
        Catch ex As InvalidOperationException
        End Try
    End Sub

    '[ShiteCode]
    Private Sub FitRowWidths()
        For Each contro As Client3USerlistObject In _UserControls.ToArray
            ' This leaves 20 pixels for the vertical scrollbar when it is shown, and 2 pixels
            ' otherwise.
            If Me.VerticalScroll.Visible = True Then
                contro.Width = Me.Width - 20
            Else
                contro.Width = Me.Width - 2
            End If
        Next
    End Sub
End Class
