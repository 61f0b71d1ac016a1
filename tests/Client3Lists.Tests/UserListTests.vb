Imports Client3UserList

Public Class UserListTests
    Implements IDisposable
    ''' <summary>
    ''' Places in StatusList after Recolour numbers its keys from 10, so the gaming icon is its
    ''' first image, online its second and away its third.
    ''' </summary>
    Private Const ONLINE As Integer = 11, AWAY As Integer = 12, GAMING As Integer = 10
    Private ReadOnly list As New Client3UserlistContainer()
    Private ReadOnly form As Form = Host(list)

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    ''' <summary>
    ''' The constructor runs after the field initializers, so the list is already hosted; the rank
    ''' keys map to solid images 0 and 1.
    ''' </summary>
    Public Sub New()
        Recolour(list, "StatusList")
        list.MyImageList = Images("admin", "member")
    End Sub

    Private Function Row(ByVal name As String) As Client3USerlistObject
        ' Rows are found by UserSN.
        Return list.Controls.OfType(Of Client3USerlistObject)().First(Function(r) r.UserSN = name)
    End Function

    Private Function Status(ByVal name As String) As String
        Return Row(name).Controls("lbl_Status").Text
    End Function

    Private Function StatusIcon(ByVal name As String) As Integer
        ' The status icon is PB_UserRank's Image, drawn over the rank icon that sits in the same
        ' box's BackgroundImage.
        Return Shown(CType(Row(name).Controls("PB_UserRank"), PictureBox).Image)
    End Function

    <Fact>
    Public Sub AddUserShowsNameRankAndStatusInRowsAndIgnoresARepeatedName()
        ' A border style set before the rows exist is still applied to each row added later.
        list.ElementBorderStyle = BorderStyle.Fixed3D
        list.AddUser("ann", "admin", "")
        list.AddUser("bob", "member", "Busy")
        ' A repeated name is ignored: two rows stay, and ann keeps the admin icon rather than
        ' member's.
        list.AddUser("ann", "member", "Busy")
        Assert.Equal(2, list.Controls.Count)
        Assert.Equal("ann", Row("ann").Controls("lblUserName").Text)
        Assert.Equal(0, Shown(Row("ann").Controls("PB_UserRank").BackgroundImage))
        Assert.Equal(1, Shown(Row("bob").Controls("PB_UserRank").BackgroundImage))
        Assert.Equal("Online", Status("ann"))
        Assert.Equal(ONLINE, StatusIcon("ann"))
        Assert.Equal(37, Row("bob").Top)
        Assert.Equal(BorderStyle.Fixed3D, Row("bob").BorderStyle)
    End Sub

    <Fact>
    Public Sub SetUserStatusShowsOnlineForEmptyOrOnlineAndAnyOtherTextAsAway()
        list.AddUser("ann", "admin", "Busy")
        ' Lowercase online, like an empty status, shows as Online with the online icon; any other
        ' text is shown as given with the away icon.
        list.SetUserStatus("ann", "online")
        Assert.Equal("Online", Status("ann"))
        Assert.Equal(ONLINE, StatusIcon("ann"))
        list.SetUserStatus("ann", "Out to lunch")
        Assert.Equal("Out to lunch", Status("ann"))
        Assert.Equal(AWAY, StatusIcon("ann"))
        list.SetUserStatus("ann", "")
        Assert.Equal("Online", Status("ann"))
    End Sub

    <Fact>
    Public Sub SetUserGamingCountsMinutesFromTheStartThenBringsBackTheLastStatus()
        list.AddUser("ann", "admin", "Busy")
        ' Starting 100 seconds back, the row reads Gaming (2 Minutes) once the message loop has
        ' let its update thread's first write through.
        list.SetUserGaming("ann", True, DateTime.Now.AddSeconds(-100))
        Assert.Equal(GAMING, StatusIcon("ann"))
        Pump(500)
        Assert.Equal("Gaming (2 Minutes)", Status("ann"))
        ' Ending the game brings back the status held before it, Busy, with the away icon.
        list.SetUserGaming("ann", False, DateTime.Now)
        Assert.Equal("Busy", Status("ann"))
        Assert.Equal(AWAY, StatusIcon("ann"))
    End Sub

    <Fact>
    Public Sub RemoveUserHidesTheRowThenSlidesOnlyTheRowsBelow()
        For Each name As String In {"a", "b", "c"}
            list.AddUser(name, "member", "")
        Next
        Dim removed As Client3USerlistObject = Row("b")
        list.RemoveUser("b")
        ' The row is hidden at once, and c slides from 74 to 37 only while Pump runs the message
        ' loop.
        Assert.False(removed.Visible)
        Pump(2000)
        Assert.Equal(0, Row("a").Top)
        Assert.Equal(37, Row("c").Top)
    End Sub

    <Fact>
    Public Sub UsersAddedOrRemovedDuringTheSlideEndInTheirRows()
        For Each name As String In {"a", "b", "c", "d"}
            list.AddUser(name, "member", "")
        Next
        ' e is added and c removed while b's slide runs, yet a, d and e end at 0, 37 and 74, and f
        ' takes the row e left.
        list.RemoveUser("b")
        list.AddUser("e", "member", "")
        list.RemoveUser("c")
        Pump(3000)
        Assert.Equal({0, 37, 74}, {Row("a").Top, Row("d").Top, Row("e").Top})
        list.RemoveUser("e")
        list.AddUser("f", "member", "")
        Pump(2000)
        Assert.Equal(74, Row("f").Top)
    End Sub

    <Fact>
    Public Sub RemoveUserDisposesTheRowAndEndsItsGamingTimer()
        list.AddUser("ann", "admin", "")
        list.SetUserGaming("ann", True, DateTime.Now)
        Pump(200)
        Dim removed As Client3USerlistObject = Row("ann")
        ' The row's update thread is read through reflection before removal, since the removed row
        ' is disposed.
        Dim timer As Threading.Thread = CType(GetType(Client3USerlistObject).GetField("_TimeUpdateThread", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(removed), Threading.Thread)
        list.RemoveUser("ann")
        Assert.True(removed.IsDisposed)
        ' Seven seconds is longer than the six seconds between gaming updates, so this passes only
        ' if the thread ends on its own after removal.
        Assert.True(timer.Join(7000))
    End Sub

    <Fact>
    Public Sub ClosingTheFormDuringASlideOrWhileGamingLeavesTheProgramRunning()
        RunsToTheEnd("users")
    End Sub

    ''' <summary>
    ''' Program runs this in a separate process and then sleeps 6.5 seconds, past both the slide
    ''' started by removing ann and cy's next gaming update, all after the form has gone.
    ''' </summary>
    Friend Sub CloseTheFormDuringASlideAndWhileGaming()
        For Each name As String In {"ann", "bob", "cy"}
            list.AddUser(name, "member", "")
        Next
        list.SetUserGaming("cy", True, DateTime.Now)
        Pump(200)
        list.RemoveUser("ann")
        form.Dispose()
    End Sub

    <Fact>
    Public Sub RightButtonRaisesUserEntryClickedAndDoubleClickUserEntryDoubleClicked()
        Dim seen As New List(Of String)
        AddHandler list.UserEntryClicked, Sub(name, at) seen.Add("click " & name & " " & at.Y)
        AddHandler list.UserEntryDoubleClicked, Sub(name) seen.Add("double " & name)
        list.AddUser("ann", "admin", "")
        list.AddUser("bob", "member", "")
        ' A left press raises nothing; a right press on the row or on its rank picture raises
        ' UserEntryClicked with a Y of 37, bob's row top, not the mouse's 1.
        Raise(Row("bob"), "OnMouseDown", Mouse(MouseButtons.Left, 1))
        Raise(Row("bob"), "OnMouseDown", Mouse(MouseButtons.Right, 1))
        Raise(Row("bob").Controls("PB_UserRank"), "OnMouseDown", Mouse(MouseButtons.Right, 1))
        ' A double-click on the name label raises UserEntryDoubleClicked with the row's name.
        Raise(Row("ann").Controls("lblUserName"), "OnDoubleClick", EventArgs.Empty)
        Assert.Equal({"click bob 37", "click bob 37", "double ann"}, seen)
    End Sub
End Class
