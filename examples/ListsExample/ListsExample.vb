Imports Client3ChannelList
Imports Client3GamesList
Imports Client3UserList

''' <summary>
''' Shows the channel list, the user list and the games list side by side on one form, filled as
''' a lobby would fill them, and writes the lists' click events to the console.
''' </summary>
Module ListsExample
    Sub Main()
        Dim ranks As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
        ranks.Images.Add("member", Square(Color.SteelBlue))
        ranks.Images.Add("admin", Square(Color.Gold))
        ranks.Images.Add("useralert", Square(Color.Red))

        Dim channels As New Client3ChannelContainer With {.Height = 380}
        Dim users As New Client3UserlistContainer With {.Height = 380, .MyImageList = ranks}
        Dim games As New ctlGamesList With {.Height = 380, .MyImageList = ranks}
        AddHandler channels.ChannelEntryClicked, Sub(name) Console.WriteLine("Channel double-clicked: " & name)
        AddHandler users.UserEntryClicked, Sub(name, at) Console.WriteLine("User right-clicked: " & name & " at " & at.ToString())
        AddHandler users.UserEntryDoubleClicked, Sub(name) Console.WriteLine("User double-clicked: " & name)
        AddHandler games.onHutSeatClicked, Sub(game, seat) Console.WriteLine("Game " & game & ", seat " & seat & " clicked")
        AddHandler games.GameOptionsButtonClicked, Sub(game) Console.WriteLine("Game " & game & " options clicked")

        ' The lists scale themselves to the font, so a flow panel sets them side by side at whatever width
        ' they come out, and the form grows to show them whole.
        Dim lists As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        lists.Controls.AddRange({channels, users, games})
        Dim form As New Form With {.Text = "Lobby lists", .AutoSize = True}
        form.Controls.Add(lists)
        AddHandler form.Shown, Sub()
                                   channels.AddChannel("Lobby", False)
                                   channels.AddChannel("Clan war", True)
                                   channels.AddChannel("Newcomers", False)
                                   channels.SetMemberCount("Lobby", 12)
                                   users.AddUser("Ada", "admin", "")
                                   users.AddUser("Bram", "member", "Away for lunch")
                                   users.AddUser("Cleo", "member", "online")
                                   ' The user list updates the gaming time from a thread of its own, so the form is shown first.
                                   users.SetUserGaming("Cleo", True, DateTime.Now.AddMinutes(-12))
                                   games.AddGame(1, "Ada", 3, "admin")
                                   games.AddGame(2, "Bram", 1, "member")
                                   games.AddUserToGame(1, 2, "Cleo", "member")
                                   games.UpdateSeatAlert(1, 3, 1)
                                   games.SetGameMappackName(2, "Desert Run")
                                   games.SetGameOptionsVisible(1, True)
                               End Sub
        ' Stops the gaming time thread before the rows go.
        AddHandler form.FormClosing, Sub() users.SetUserGaming("Cleo", False, DateTime.Now)
        Application.Run(form)
    End Sub

    Private Function Square(ByVal colour As Color) As Bitmap
        Dim image As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(colour)
        End Using
        Return image
    End Function
End Module
