Imports Client3ChannelList

Public Class ChannelListTests
    Implements IDisposable
    ''' <summary>
    ''' Every test runs on a new instance, so each starts with an empty list on its own shown form,
    ''' and Dispose closes that form afterwards.
    ''' </summary>
    Private ReadOnly list As New Client3ChannelContainer()
    Private ReadOnly form As Form = Host(list)

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    ''' <summary>
    ''' With a repeated name this returns the first row in Controls order, and it throws when no row
    ''' matches.
    ''' </summary>
    Private Function Row(ByVal name As String) As client3ChannelListObject
        Return list.Controls.OfType(Of client3ChannelListObject)().First(Function(r) r.ChannelName = name)
    End Function

    <Fact>
    Public Sub AddChannelShowsNameIconAndCountInRows()
        ' After Recolour the designer icons are solid images numbered from 10 in key order, so 11
        ' and 10 below tell an open channel's lock icon from a locked one's.
        Recolour(list, "ChannelIcons")
        list.AddChannel("Lobby", False)
        list.AddChannel("Clan", True)
        Assert.Equal("Lobby", Row("Lobby").Controls("lblChanName").Text)
        Assert.Equal("0 Users", Row("Lobby").Controls("lbl_UserCount").Text)
        Assert.Equal(11, Shown(Row("Lobby").Controls("channellock").BackgroundImage))
        Assert.Equal(10, Shown(Row("Clan").Controls("channellock").BackgroundImage))
        ' Rows stack 37 pixels apart, the first at 0.
        Assert.Equal(0, Row("Lobby").Top)
        Assert.Equal(37, Row("Clan").Top)
    End Sub

    <Fact>
    Public Sub SetMemberCountShowsTheCount()
        list.AddChannel("Lobby", False)
        list.SetMemberCount("Lobby", 5)
        Assert.Equal("5 Users", Row("Lobby").Controls("lbl_UserCount").Text)
    End Sub

    <Fact>
    Public Sub RemoveChannelHidesTheRowThenSlidesOnlyTheRowsBelow()
        For Each name As String In {"A", "B", "C"}
            list.AddChannel(name, False)
        Next
        Dim removed As client3ChannelListObject = Row("B")
        list.RemoveChannel("B")
        Assert.False(removed.Visible)
        ' C still sits at 74 just after the removal, because rows move only while the message loop
        ' runs; Pump(2000) lets it slide up into B's old row at 37.
        Assert.Equal(74, Row("C").Top)
        Pump(2000)
        Assert.Equal(0, Row("A").Top)
        Assert.Equal(37, Row("C").Top)
    End Sub

    <Fact>
    Public Sub ChannelsAddedOrRemovedDuringTheSlideEndInTheirRows()
        For Each name As String In {"A", "B", "C", "D"}
            list.AddChannel(name, False)
        Next
        ' E arrives and C goes while the first slide is under way, yet A, D and E still end in
        ' rows 0, 37 and 74, and F then takes the row E left.
        list.RemoveChannel("B")
        list.AddChannel("E", False)
        list.RemoveChannel("C")
        Pump(3000)
        Assert.Equal({0, 37, 74}, {Row("A").Top, Row("D").Top, Row("E").Top})
        list.RemoveChannel("E")
        list.AddChannel("F", False)
        Pump(2000)
        Assert.Equal(74, Row("F").Top)
    End Sub

    <Fact>
    Public Sub ClosingTheFormDuringASlideLeavesTheProgramRunning()
        RunsToTheEnd("channels")
    End Sub

    ''' <summary>
    ''' Program runs this in a process of its own: removing A starts a slide and the form is
    ''' disposed at once, so the exit code shows whether the slide survives the form going away.
    ''' </summary>
    Friend Sub CloseTheFormDuringASlide()
        For Each name As String In {"A", "B", "C"}
            list.AddChannel(name, False)
        Next
        list.RemoveChannel("A")
        form.Dispose()
    End Sub

    <Fact>
    Public Sub RemoveChannelRemovesOnlyTheFirstRowOfARepeatedName()
        list.AddChannel("Twin", False)
        list.AddChannel("Twin", True)
        Dim rows As client3ChannelListObject() = list.Controls.OfType(Of client3ChannelListObject)().ToArray()
        list.RemoveChannel("Twin")
        ' Only the first of the two same-named rows, in Controls order, is hidden.
        Assert.False(rows(0).Visible)
        Assert.True(rows(1).Visible)
    End Sub

    <Fact>
    Public Sub DoubleClickOnRowOrNameRaisesChannelEntryClicked()
        Dim clicked As New List(Of String)
        AddHandler list.ChannelEntryClicked, Sub(name) clicked.Add(name)
        list.AddChannel("Lobby", False)
        ' The row's double-click and a left double-click on its name label each raise
        ' ChannelEntryClicked once with the channel name.
        Raise(Row("Lobby"), "OnDoubleClick", EventArgs.Empty)
        Raise(Row("Lobby").Controls("lblChanName"), "OnMouseDoubleClick", Mouse(MouseButtons.Left, 2))
        Assert.Equal({"Lobby", "Lobby"}, clicked)
    End Sub

    <Fact>
    Public Sub ElementBorderStyleIsTheRowsBorder()
        list.ElementBorderStyle = BorderStyle.FixedSingle
        list.AddChannel("Lobby", False)
        Assert.Equal(BorderStyle.FixedSingle, Row("Lobby").BorderStyle)
    End Sub
End Class
