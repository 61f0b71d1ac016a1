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
        _UserControls = New ArrayList
    End Sub

    '[Methods]
    Public Sub AddUser(ByVal UserName As String, ByVal UserRank As String, ByVal initialstatus As String)
        ' A name that is already listed is ignored, so each name appears in at most one row.
        If ContainsUser(UserName) = True Then Exit Sub
        ' For example, with three rows already listed the new row starts at Top 111.
        Dim StartTopValue As Integer = CONTROL_HEIGHT_CONST * _UserControls.Count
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
        DSDS()
    End Sub
    Public Sub RemoveUser(ByVal UserName As String)
        Dim removeStartPosition As Integer
        Dim Contr As Client3USerlistObject
        ' This loops over a copy because the matching entry is removed from the list inside the
        ' loop.
        For Each nc As Object In _UserControls.ToArray
            Contr = CType(nc, Client3USerlistObject)
            If Contr.UserSN = UserName Then
                Contr.Visible = False
                ' Rows whose Top is at or below this value slide up into the gap.
                removeStartPosition = Contr.Top
                _UserControls.Remove(Contr)
                ' The wait and the slide run on a background thread so the UI thread stays
                ' responsive, and the thread does not keep the process alive.
                _ControlMovingThread = New Threading.Thread(Sub() ControlMover(removeStartPosition))
                _ControlMovingThread.IsBackground = True
                _ControlMovingThread.Start()
                Exit For
            End If
        Next
        'Check for the vscrollbar
        DSDS()
    End Sub
    Public Sub SetUserStatus(ByVal Username As String, ByVal Status As String)
        Dim Contr As Client3USerlistObject
        ' A name that is not listed is ignored, and only the first match is updated.
        For Each nc As Object In _UserControls.ToArray
            Contr = CType(nc, Client3USerlistObject)
            If Contr.UserSN = Username Then
                Contr.SetStatus(Status)
                Exit For
            End If
        Next
    End Sub
    Public Sub SetUserGaming(ByVal Username As String, ByVal gaming As Boolean, ByVal StartedTime As DateTime)
        Dim Contr As Client3USerlistObject
        For Each nc As Object In _UserControls.ToArray
            Contr = CType(nc, Client3USerlistObject)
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
    Private Sub ControlMover(ByVal startTop As Integer)
        ' This waits about one second (100 × 10 ms) before any row moves.
        For w As Integer = 100 To 1 Step -1
            Threading.Thread.Sleep(10)
        Next
        ' This makes 37 one-pixel steps, 7 ms apart, so each row moves up exactly one row height
        ' in about a quarter of a second.
        Dim i As Integer = CONTROL_HEIGHT_CONST
        Do Until i <= 0 ' Loop until all Controls are moved to the new position.
            For Each uc As Client3USerlistObject In _UserControls.ToArray
                ' A row that starts at startTop + 37 reaches startTop on the last step, so it
                ' passes this test on every step.
                If uc.Top >= startTop Then
                    U_Top(uc)
                End If
            Next
            i -= 1
            Threading.Thread.Sleep(7)
        Loop
    End Sub
    Private Sub U_Top(ByVal contr As Client3USerlistObject)
        ' Invoke runs SetTop on the thread that owns the entry, and it waits until SetTop
        ' finishes.
        contr.Invoke(contr.OnTopUpdateCallback)
    End Sub

    '[ShiteCode]
    Private Sub DSDS()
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
