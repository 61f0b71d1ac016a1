''' <summary>
''' Shows one user as a row: the name, a rank picture drawn as the picture box's background with a
''' status icon laid over it, and a status text. The container calls SetStatus and SetGaming on the
''' UI thread. Turning gaming on starts a background thread that keeps rewriting the status text
''' with the minutes played, until gaming is turned off or a newer thread replaces it. Right-button
''' presses and double-clicks are passed up as events carrying the user name and the row. The
''' container slides the row upward through OnTopUpdateCallback.
''' </summary>
Public Class Client3USerlistObject
    Inherits UserControl

    '[Events]
    Public Event UserItemClicked(ByVal UserName As String, ByVal sender As Client3USerlistObject)
    Public Event UserItemDoubleClicked(ByVal UserName As String, ByVal sender As Client3USerlistObject)

    '[Datamembers]
    Private _cParent As Client3UserlistContainer
    Private _username As String
    Private _ControlIndex As Integer
    Private _Status As String
    Private _Gaming As Boolean
    Private _rank As String
    Private _GameTimeStarted As DateTime
    Private _TimeUpdateThread As System.Threading.Thread
    Private _TimeUpdateCallback As Client3UserlistContainer.UpdateTopDelegate
    ''' <summary>
    ''' Points at SetTop from construction on; the container invokes it on the row's own thread, and
    ''' each call moves the row up one pixel.
    ''' </summary>
    Public OnTopUpdateCallback As Client3UserlistContainer.UpdateTopDelegate
    ''' <summary>
    ''' Written on the UI thread and read by the gaming timer thread; False makes the timer stop at
    ''' its next pass.
    ''' </summary>
    Private _ContinueThread As Boolean

    '[Properties]
    Public ReadOnly Property UserSN() As String
        Get
            Return _username
        End Get
    End Property
    Public Property ControlIndex() As Integer
        Get
            Return _ControlIndex
        End Get
        Set(ByVal value As Integer)
            _ControlIndex = value
        End Set
    End Property

    '[Constructor]
    Public Sub New(ByRef parentcontainer As Client3UserlistContainer, ByVal ControlIndex As Integer, ByVal username As String, ByVal userrank As String)
        InitializeComponent()
        _rank = userrank
        _cParent = parentcontainer
        _username = username
        _ControlIndex = ControlIndex
        lblUserName.Text = username
        ' The rank string is a key into the container's MyImageList, so that list must be set
        ' before the first row is built.
        PB_UserRank.BackgroundImage = _cParent.MyImageList.Images(userrank)
        OnTopUpdateCallback = AddressOf SetTop
    End Sub

    '[Methods]
    Public Sub SetGaming(ByVal G As Boolean, ByVal StartedTime As DateTime)
        _Gaming = G
        If G = True Then
            _GameTimeStarted = StartedTime
            ' Only Image changes here, so the rank picture stays underneath as the background.
            PB_UserRank.Image = _cParent.StatusList.Images("gaming")
            lbl_Status.Text = "Gaming"
            _ContinueThread = True
            _TimeUpdateCallback = AddressOf UpdateGamingTime
            ' A thread started before this one ends at its next pass, and none keeps the process alive.
            _TimeUpdateThread = New System.Threading.Thread(AddressOf InvokeUpdateGamingTime)
            _TimeUpdateThread.IsBackground = True
            _TimeUpdateThread.Start()
        Else
            _ContinueThread = False
            SetStatus(_Status)
            If _Status = "" Or _Status = "online" Then
                PB_UserRank.Image = _cParent.StatusList.Images("online")
            Else
                PB_UserRank.Image = _cParent.StatusList.Images("away")
            End If
        End If
    End Sub
    Public Sub SetStatus(ByVal sts As String)
        _Status = sts
        If sts = "" Or sts = "online" Then
            PB_UserRank.Image = _cParent.StatusList.Images("online")
            lbl_Status.Text = "Online"
        Else
            PB_UserRank.Image = _cParent.StatusList.Images("away")
            lbl_Status.Text = sts
        End If
    End Sub
    Private Sub InvokeUpdateGamingTime()
        ' The identity check lets only the most recently started timer thread keep running.
        While _ContinueThread = True AndAlso _TimeUpdateThread Is Threading.Thread.CurrentThread
            ' The label belongs to the UI thread, so the update is marshalled there every six
            ' seconds, until the row is disposed (removed, or its form closed).
            Try
                Invoke(_TimeUpdateCallback)
            Catch ex As InvalidOperationException
                Exit While
            End Try
            Threading.Thread.Sleep(6000)
        End While
    End Sub
    Private Sub UpdateGamingTime()
        ' CInt rounds TotalMinutes to the nearest whole number, with ties going to even. For
        ' example, 150 seconds gives 2.5, shown as "Gaming (2 Minutes)".
        lbl_Status.Text = "Gaming (" & CInt((DateTime.Now - _GameTimeStarted).TotalMinutes) & " Minutes)"
    End Sub
    Private Sub SetTop()
        ' ControlMover calls this at most 37 times per slide, so one slide lifts a row by one row
        ' height.
        Top -= 1
    End Sub

    '[Events]
    Private Sub lblUserName_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblUserName.MouseDoubleClick
        ' Only a right-button double-click on the name raises the click event; the double-click
        ' event is raised by the handler below for any button.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RaiseEvent UserItemClicked(_username, Me)
        End If
    End Sub
    Private Sub PB_UserRank_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_UserRank.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RaiseEvent UserItemClicked(_username, Me)
        End If
    End Sub
    Private Sub Client3USerlistObject_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RaiseEvent UserItemClicked(_username, Me)
        End If
    End Sub
    Private Sub Client3USerlistObject_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUserName.DoubleClick, PB_UserRank.DoubleClick, MyBase.DoubleClick
        RaiseEvent UserItemDoubleClicked(_username, Me)
    End Sub
    Private Sub Client3USerlistObject_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Me.BackColor = Color.FromArgb(203, 220, 239)
    End Sub
    Private Sub Client3USerlistObject_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Me.BackColor = Color.FromArgb(153, 180, 209)
    End Sub

End Class
