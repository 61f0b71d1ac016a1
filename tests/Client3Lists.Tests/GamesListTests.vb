Imports Client3GamesList

Public Class GamesListTests
    Implements IDisposable
    ''' <summary>
    ''' Positions in the ImageList built in New, where Images gives each key a solid image numbered
    ''' by its place.
    ''' </summary>
    Private Const ADMIN As Integer = 0, MEMBER As Integer = 1, ALERT As Integer = 2, DESERT As Integer = 3
    Private ReadOnly list As New ctlGamesList()
    Private ReadOnly form As Form = Host(list)

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Public Sub New()
        ' The constructor runs after the field initializers, so the list is already on the shown
        ' form; one ImageList serves both the rank icons and the tile backgrounds.
        Dim art As ImageList = Images("admin", "member", "useralert", "desert")
        list.MyImageList = art
        list.MyGamesBGList = art
    End Sub

    Private Function Tile(ByVal id As Integer) As GamesListObject
        ' Tiles are found by MyGameID, and a seat is the PictureBox named PB_Seat plus its number.
        Return list.Controls.OfType(Of GamesListObject)().First(Function(t) t.MyGameID = id)
    End Function

    Private Function Seat(ByVal id As Integer, ByVal number As Integer) As PictureBox
        Return CType(Tile(id).Controls("PB_Seat" & number), PictureBox)
    End Function

    <Fact>
    Public Sub AddGameShowsHostSeatsAndDefaultMapInTiles()
        list.AddGame(1, "host", 3, "admin")
        list.AddGame(2, "other", 1, "member")
        Assert.Equal("host", Tile(1).Controls("lblHostname").Text)
        ' The host picture shows the rank image named by the key passed in, here admin at 0; the
        ' map label reads The Beginning until a name is set, and tiles stack 73 pixels apart.
        Assert.Equal(ADMIN, Shown(Tile(1).Controls("PB_Host").BackgroundImage))
        Assert.Equal("The Beginning", Tile(1).Controls("lbl_MappackName").Text)
        Assert.Equal(0, Tile(1).Top)
        Assert.Equal(73, Tile(2).Top)
    End Sub

    <Fact>
    Public Sub SeatsShownAreSeatOnePlusSizeAndOnlySeatOneOutsideOneToSix()
        ' Games 99 to 107 cover sizes -1 to 7: a size from 1 to 6 shows seats 1 to size+1, so size
        ' 3 shows seats 1 to 4, while sizes -1, 0 and 7 show only seat 1.
        For size As Integer = -1 To 7
            list.AddGame(100 + size, "host", size, "admin")
            Dim expected As Integer = If(size >= 1 AndAlso size <= 6, size + 1, 1)
            For number As Integer = 1 To 7
                Assert.Equal(number <= expected, Seat(100 + size, number).Visible)
            Next
        Next
    End Sub

    <Fact>
    Public Sub AddUserToGameIsOneBasedAndRemoveGameSeatAndClicksAreZeroBased()
        Dim clicks As New List(Of String)
        AddHandler list.onHutSeatClicked, Sub(game, seatID) clicks.Add(game & ":" & seatID)
        list.AddGame(1, "host", 2, "admin")
        ' Seat 2 passed here lands on PB_Seat2, which shows the member image and gets the name as
        ' its tooltip through the non-public GLO_TT property.
        list.AddUserToGame(1, 2, "bob", "member")
        Assert.Equal(MEMBER, Shown(Seat(1, 2).BackgroundImage))
        Dim tips As ToolTip = CType(GetType(GamesListObject).GetProperty("GLO_TT", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Tile(1)), ToolTip)
        Assert.Equal("bob", tips.GetToolTip(Seat(1, 2)))
        ' A click on PB_Seat2 reports seat 1, and RemoveGameSeat(1, 1) clears that same
        ' PictureBox.
        Raise(Seat(1, 2), "OnClick", EventArgs.Empty)
        Assert.Equal({"1:1"}, clicks)
        list.RemoveGameSeat(1, 1)
        Assert.Null(Seat(1, 2).BackgroundImage)
    End Sub

    <Fact>
    Public Sub UpdateSeatAlertSetsOnOneClearsOnZeroAndIgnoresOtherLevels()
        list.AddGame(1, "host", 2, "admin")
        ' Level 1 puts the alert image on PB_Seat3 as its Image; level 2 leaves whatever is there,
        ' set or cleared, and level 0 clears it.
        list.UpdateSeatAlert(1, 3, 1)
        Assert.Equal(ALERT, Shown(Seat(1, 3).Image))
        list.UpdateSeatAlert(1, 3, 2)
        Assert.Equal(ALERT, Shown(Seat(1, 3).Image))
        list.UpdateSeatAlert(1, 3, 0)
        Assert.Null(Seat(1, 3).Image)
        list.UpdateSeatAlert(1, 3, 2)
        Assert.Null(Seat(1, 3).Image)
    End Sub

    <Fact>
    Public Sub MapNameBackgroundOptionsButtonAndPingChangeTheTile()
        Dim options As New List(Of Integer)
        AddHandler list.GameOptionsButtonClicked, Sub(game) options.Add(game)
        list.AddGame(7, "host", 2, "admin")
        list.SetGameMappackName(7, "Desert")
        Assert.Equal("Desert", Tile(7).Controls("lbl_MappackName").Text)
        ' An empty map name brings back the default label text.
        list.SetGameMappackName(7, "")
        Assert.Equal("The Beginning", Tile(7).Controls("lbl_MappackName").Text)
        ' The background is looked up by key in MyGamesBGList, here desert at 3.
        list.SetGameBGImage(7, "desert")
        Assert.Equal(DESERT, Shown(Tile(7).BackgroundImage))
        list.SetGameOptionsVisible(7, True)
        Assert.True(Tile(7).Controls("BtGameOptions").Visible)
        ' A left mouse-up on the options button reports the game's ID.
        Raise(Tile(7).Controls("BtGameOptions"), "OnMouseUp", Mouse(MouseButtons.Left, 1))
        Assert.Equal({7}, options)
        Tile(7).SetPing(0, 42)
        ' Only slot 0 writes the host ping label, so 99 for slot 1 leaves it at 42.
        Tile(7).SetPing(1, 99)
        Assert.Equal("42", Tile(7).Controls("lblHostPing").Text)
    End Sub

    <Fact>
    Public Sub RemoveGameHidesTheTileThenSlidesOnlyTheTilesBelow()
        For id As Integer = 1 To 3
            list.AddGame(id, "host" & id, 1, "admin")
        Next
        Dim removed As GamesListObject = Tile(2)
        list.RemoveGame(2)
        ' The removed tile is hidden at once, while tile 3 reaches 73 only after the message loop
        ' has run.
        Assert.False(removed.Visible)
        Pump(2000)
        Assert.Equal(0, Tile(1).Top)
        Assert.Equal(73, Tile(3).Top)
    End Sub

    <Fact>
    Public Sub GamesAddedOrRemovedDuringTheSlideEndInTheirRows()
        For id As Integer = 1 To 4
            list.AddGame(id, "host" & id, 1, "admin")
        Next
        ' Game 5 is added and game 3 removed while the first slide runs, yet tiles 1, 4 and 5 end
        ' at 0, 73 and 146, and game 6 takes the row game 5 left.
        list.RemoveGame(2)
        list.AddGame(5, "host5", 1, "admin")
        list.RemoveGame(3)
        Pump(3000)
        Assert.Equal({0, 73, 146}, {Tile(1).Top, Tile(4).Top, Tile(5).Top})
        list.RemoveGame(5)
        list.AddGame(6, "host6", 1, "admin")
        Pump(2000)
        Assert.Equal(146, Tile(6).Top)
    End Sub

    <Fact>
    Public Sub ClosingTheFormDuringASlideLeavesTheProgramRunning()
        RunsToTheEnd("games")
    End Sub

    ''' <summary>
    ''' Run by Program in a process of its own, which then sleeps two seconds past the slide;
    ''' disposing the form while game 1's tile is sliding out must not end a thread with an
    ''' exception.
    ''' </summary>
    Friend Sub CloseTheFormDuringASlide()
        For id As Integer = 1 To 3
            list.AddGame(id, "host" & id, 1, "admin")
        Next
        list.RemoveGame(1)
        form.Dispose()
    End Sub
End Class
