Public Class ctlGamesList
    ''-----------------------Variables-------------------------------------------------------------''
    Private _GameObjects As New ArrayList ' as the games come in they are stored in this array for future referencing
    Private _MyImageList As ImageList
    Private _MyGamesBGList As ImageList
    Private _ControlMovingThread As System.Threading.Thread ' thread used to move the remaining games up after one is removed

    Event onHutSeatClicked(ByVal GameID As Integer, ByVal SeatID As Integer)
    Public Event GameOptionsButtonClicked(ByVal GameID As Integer)
    ''-------------------Functions-----------------------------------------------------------------''

    Private Sub HutSeatClicked(ByVal seatID As Integer, ByVal gameid As Integer) 'handles hutposition clicked events and forwards them to the client
        ' The handler receives the seat first, but the event passes the game first.
        RaiseEvent onHutSeatClicked(gameid, seatID)
    End Sub
    Private Sub GameOptionsEvent(ByVal GameID As Integer)
        RaiseEvent GameOptionsButtonClicked(GameID)
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' setup the games array to store the games, synchronized as the mover thread copies it
        _GameObjects = ArrayList.Synchronized(New ArrayList)
    End Sub

    Public Sub AddGame(ByVal GameID As Integer, ByVal HostUserName As String, ByVal PlayerCount As Integer, ByVal hostuserRank As String) 'adds a game object to the control
        Dim TempGameObject As New GamesListObject(Me, _GameObjects.Count, GameID, PlayerCount, hostuserRank, HostUserName)
        AddHandler TempGameObject.HutPositionClicked, AddressOf HutSeatClicked
        AddHandler TempGameObject.GameOptionsButtonClicked, AddressOf GameOptionsEvent
        ' Each game goes 73 pixels below the last one, so a slide still pending for that game moves
        ' it too. For example, the third game goes at 146 when none is sliding.
        Dim newTop As Integer = 0
        If _GameObjects.Count > 0 Then newTop = CType(_GameObjects(_GameObjects.Count - 1), GamesListObject).Top + 73

        With TempGameObject
            .Parent = Me
            .Left = 0
            .Top = newTop

            .BringToFront()
            .Visible = True
            .SetMapName("")
        End With
        _GameObjects.Add(TempGameObject)
        FitRowWidths()
    End Sub

    Public Sub SetGameOptionsVisible(ByVal GameID As Integer, ByVal IsVisible As Boolean)
        Dim obj As GamesListObject
        ' Unlike the other lookups, this does not stop at the first match.
        For Each obj In _GameObjects
            If obj.MyGameID = GameID Then

                obj.GameOptionsButtonVisible = IsVisible
            End If
        Next
    End Sub

    Public Sub SetGameMappackName(ByVal gameID As Integer, ByVal toName As String)
        Dim gObj As GamesListObject
        For Each gObj In _GameObjects
            If gObj.MyGameID = gameID Then
                gObj.SetMapName(toName)
                Exit For
            End If
        Next
    End Sub

    Public Sub SetGameBGImage(ByVal GameID As Integer, ByVal ToImage As String)
        Dim gObj As GamesListObject
        For Each gObj In _GameObjects
            If gObj.MyGameID = GameID Then
                gObj.SetGameBGImage(ToImage)
                Exit For
            End If
        Next
    End Sub

    Public Sub RemoveGame(ByVal GameID As Integer) 'removes a game from the array
        Dim ggame As GamesListObject

        ' Iterates a copy because the matching game is removed from the list inside the loop.
        For Each ggame In _GameObjects.ToArray()
            If ggame.MyGameID = GameID Then

                ggame.Visible = False

                _GameObjects.Remove(ggame)
                ggame.Dispose()
                ' Each removal starts its own mover thread, and the field keeps only the newest
                ' one.
                _ControlMovingThread = New System.Threading.Thread(AddressOf ControlMover)
                _ControlMovingThread.IsBackground = True
                _ControlMovingThread.Start()

                Exit For
            End If
        Next
        ' This runs at once, before the slide finishes, so the scroll bar state may still change.
        FitRowWidths()
    End Sub

    Public Sub RemoveGameSeat(ByVal GameID As Integer, ByVal GameSeat As Integer) 'removes a player seat from a game
        Dim ggame As GamesListObject
        For Each ggame In _GameObjects
            If ggame.MyGameID = GameID Then
                ggame.RemoveSeat(GameSeat)

                Exit For
            End If
        Next
    End Sub

    Public Sub UpdateSeatAlert(ByVal GameID As Integer, ByVal SeatID As Integer, ByVal AlertLevel As Integer) ' changes the status on a seat
        Dim ggame As GamesListObject
        For Each ggame In _GameObjects
            If ggame.MyGameID = GameID Then
                ggame.UpdateSeatAleart(SeatID, AlertLevel)
                Exit For
            End If
        Next
    End Sub

    Public Sub AddUserToGame(ByVal GameID As Integer, ByVal GameSeat As Integer, ByVal UserName As String, ByVal UserRank As String)
        Dim GameToAlter As GamesListObject
        For Each GameToAlter In _GameObjects
            If GameToAlter.MyGameID = GameID Then
                GameToAlter.SetSeatUsername(GameSeat, UserName, UserRank)
                Exit For
            End If
        Next
    End Sub

    Private Sub ctlGamesList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ctlGamesList_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Taking focus lets the mouse wheel scroll this panel.
        Me.Focus()
    End Sub

    ''------------------------Control Animator (Move all the games up when one leaves)----------------''
    Private Sub ControlMover()
        Dim stepsLeft As Integer
        Dim waitSteps As Integer
        ' wait for the player to see the last second of animation
        waitSteps = 100
        ' 100 waits of 10 ms hold the slide back for about one second.
        While waitSteps > 0
            Threading.Thread.Sleep(10)
            waitSteps -= 1
        End While
        ' move the controls below the removed one up, one step every 7 milliseconds
        stepsLeft = 73
        Dim gGame As GamesListObject
        Dim games As Object()
        ' Runs 73 steps, the same as the 73-pixel row height used in AddGame, so the step count
        ' and row height must change together.
        While stepsLeft > 0
            ' A fresh snapshot is taken on every step, so games added or removed on the UI thread
            ' between steps are picked up.
            games = _GameObjects.ToArray()
            For Each gGame In games

                ' A game below its place (its index times 73, in the scrolled view) moves: the
                ' games below the removed one, and a game added below them meanwhile. While two
                ' slides run, such a game gets the steps of both.
                If gGame.Top - AutoScrollPosition.Y > Array.IndexOf(games, gGame) * 73 Then
                    UpdateTop(gGame)
                End If

            Next
            stepsLeft -= 1
            System.Threading.Thread.Sleep(7)
        End While

    End Sub

    Private Sub UpdateTop(ByVal contr As GamesListObject)
        ' This runs on a background thread, so each move is marshalled to the thread that owns the
        ' game's handle. A game disposed meanwhile (removed, or its form closed) is not moved.
        Try
            contr.Invoke(contr.OnTopUpdateCallback)
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Public Delegate Sub UpdateTopDelegate()

    Private Sub FitRowWidths() ' fits the games' width beside the scroll bar
        Dim gGame As GamesListObject
        For Each gGame In _GameObjects
            ' Leaves room for the vertical scroll bar when it shows.
            If VerticalScroll.Visible = True Then
                gGame.Width = Me.Width - 20
            Else
                gGame.Width = Me.Width - 2
            End If
        Next

    End Sub

    Public Property MyImageList() As ImageList
        Get
            Return _MyImageList
        End Get
        Set(ByVal value As ImageList)
            _MyImageList = value
        End Set
    End Property

    Public Property MyGamesBGList() As ImageList
        Get
            Return _MyGamesBGList
        End Get
        Set(ByVal value As ImageList)
            _MyGamesBGList = value
        End Set
    End Property
End Class
