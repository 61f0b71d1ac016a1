' A Windows Forms control that draws one game entry inside a ctlGamesList: the host's name and
' rank image, up to seven seat pictures, the map pack name, a background image and the host ping.
' All images are fetched by key from image lists owned by the parent container passed to the
' constructor, so the container must have those lists filled before any entry is built. Seat
' clicks and the options button are reported back to the container through events carrying this
' entry's game ID. The container can also move the entry up through a delegate this control hands
' out.
Imports System.Drawing

Public Class GamesListObject


    ''' <summary>
    ''' Fixed at construction and sent with every event, so listeners can tell which game was
    ''' clicked.
    ''' </summary>
    Private _GameID As Integer
    ''' <summary>
    ''' Parent list; its MyImageList and MyGamesBGList supply every image shown here.
    ''' </summary>
    Private _Container As ctlGamesList
    Private _GameSize As Integer
    Private _ControlIndex As Integer

    ''' <summary>
    ''' Bound to SetTop in the constructor, so each call moves this entry up by one pixel.
    ''' </summary>
    Public OnTopUpdateCallback As ctlGamesList.UpdateTopDelegate

    ''' <summary>
    ''' Position is zero-based: clicking PB_Seat1 sends 0 and PB_Seat7 sends 6.
    ''' </summary>
    Public Event HutPositionClicked(ByVal Position As Integer, ByVal GameID As Integer)
    Public Event GameOptionsButtonClicked(ByVal GameID As Integer)


    ''' <summary>
    ''' Declared without a type, so the ID comes back as Object rather than Integer.
    ''' </summary>
    Public ReadOnly Property MyGameID()
        Get
            Return _GameID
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

    Public Property GameOptionsButtonVisible() As Boolean
        Get
            Return BtGameOptions.Visible
        End Get
        Set(ByVal value As Boolean)
            BtGameOptions.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' The host rank key must exist in the container's MyImageList, since the host picture is
    ''' filled from it here.
    ''' </summary>
    Public Sub New(ByRef parentContainer As ctlGamesList, ByVal ctIndex As Integer, ByVal GameID As Integer, ByVal GameSize As Integer, ByVal hostUserRank As String, ByVal HostUsername As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _ControlIndex = ctIndex

        _Container = parentContainer
        _GameID = GameID
        _GameSize = GameSize

        lblHostname.Text = HostUsername
        PB_Host.BackgroundImage = _Container.MyImageList.Images(hostUserRank)

        ' GameSize n makes seats 2 through n+1 visible, for example 3 shows PB_Seat2, PB_Seat3 and
        ' PB_Seat4; values outside 1 to 6 make no extra seat visible, and PB_Seat1 is never
        ' changed here.
        Select Case GameSize

            Case 1
                PB_Seat2.Visible = True
            Case 2
                PB_Seat2.Visible = True
                PB_Seat3.Visible = True
            Case 3
                PB_Seat2.Visible = True
                PB_Seat3.Visible = True
                PB_Seat4.Visible = True
            Case 4
                PB_Seat2.Visible = True
                PB_Seat3.Visible = True
                PB_Seat4.Visible = True
                PB_Seat5.Visible = True
            Case 5
                PB_Seat2.Visible = True
                PB_Seat3.Visible = True
                PB_Seat4.Visible = True
                PB_Seat5.Visible = True
                PB_Seat6.Visible = True
            Case 6
                PB_Seat2.Visible = True
                PB_Seat3.Visible = True
                PB_Seat4.Visible = True
                PB_Seat5.Visible = True
                PB_Seat6.Visible = True
                PB_Seat7.Visible = True
        End Select

        ' Built after the controls are set up so the container has a ready delegate to call on
        ' this entry.
        OnTopUpdateCallback = New ctlGamesList.UpdateTopDelegate(AddressOf Me.SetTop)


    End Sub

    ''' <summary>
    ''' An empty name is swapped for the default label text, unlike SetGameMappackName, which writes
    ''' the name as given; both fill the same label, so the later call wins.
    ''' </summary>
    Public Sub SetMapName(ByVal MName As String)
        lbl_MappackName.Text = MName  'base map name
        If MName = "" Then lbl_MappackName.Text = "The Beginning"

    End Sub

    ''' <summary>
    ''' Takes the zero-based position that HutPositionClicked sends, so 0 clears PB_Seat1. It clears
    ''' both the rank image in BackgroundImage and any alert overlay in Image, and numbers outside 0
    ''' to 6 are ignored.
    ''' </summary>
    Public Sub RemoveSeat(ByVal seatID As Integer)
        Select Case seatID
            Case 0
                PB_Seat1.BackgroundImage = Nothing
                PB_Seat1.Image = Nothing
            Case 1
                PB_Seat2.BackgroundImage = Nothing
                PB_Seat2.Image = Nothing
            Case 2
                PB_Seat3.BackgroundImage = Nothing
                PB_Seat3.Image = Nothing
            Case 3
                PB_Seat4.BackgroundImage = Nothing
                PB_Seat4.Image = Nothing
            Case 4
                PB_Seat5.BackgroundImage = Nothing
                PB_Seat5.Image = Nothing
            Case 5
                PB_Seat6.BackgroundImage = Nothing
                PB_Seat6.Image = Nothing
            Case 6
                PB_Seat7.BackgroundImage = Nothing
                PB_Seat7.Image = Nothing
        End Select

    End Sub


    Public Sub SetGameMappackName(ByVal name As String)
        lbl_MappackName.Text = name

    End Sub

    ''' <summary>
    ''' The key is looked up in the container's MyGamesBGList, not in the rank image list.
    ''' </summary>
    Public Sub SetGameBGImage(ByVal bgImageIndexName As String)
        Me.BackgroundImage = _Container.MyGamesBGList.Images(bgImageIndexName)

    End Sub

    ''' <summary>
    ''' Seat numbers here start at 1, so 1 sets PB_Seat1, one higher than the positions RemoveSeat
    ''' takes. The name goes into the tooltip and the rank key picks the background image; numbers
    ''' outside 1 to 7 fall through to Case Else and change nothing.
    ''' </summary>
    Public Sub SetSeatUsername(ByVal SeatID As Integer, ByVal UsrName As String, ByVal UsrRank As String)
        Select Case SeatID
            Case 1
                GLO_TT.SetToolTip(PB_Seat1, UsrName)
                PB_Seat1.BackgroundImage = _Container.MyImageList.Images(UsrRank)
            Case 2
                GLO_TT.SetToolTip(PB_Seat2, UsrName)
                PB_Seat2.BackgroundImage = _Container.MyImageList.Images(UsrRank)
            Case 3
                GLO_TT.SetToolTip(PB_Seat3, UsrName)
                PB_Seat3.BackgroundImage = _Container.MyImageList.Images(UsrRank)
            Case 4
                GLO_TT.SetToolTip(PB_Seat4, UsrName)
                PB_Seat4.BackgroundImage = _Container.MyImageList.Images(UsrRank)
            Case 5
                GLO_TT.SetToolTip(PB_Seat5, UsrName)
                PB_Seat5.BackgroundImage = _Container.MyImageList.Images(UsrRank)
            Case 6
                GLO_TT.SetToolTip(PB_Seat6, UsrName)
                PB_Seat6.BackgroundImage = _Container.MyImageList.Images(UsrRank)
            Case 7
                GLO_TT.SetToolTip(PB_Seat7, UsrName)
                PB_Seat7.BackgroundImage = _Container.MyImageList.Images(UsrRank)


            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Only seat 0 has an effect, writing the milliseconds into the host ping label; the integer is
    ''' turned into text when assigned to Text.
    ''' </summary>
    Public Sub SetPing(ByVal Seat As Integer, ByVal PingMS As Integer)
        Select Case Seat
            Case 0
                lblHostPing.Text = PingMS
            Case 1

            Case 2

            Case 3

        End Select

    End Sub

    ''' <summary>
    ''' Seat numbers start at 1, as in SetSeatUsername. Alert level 1 lays the "useralert" image
    ''' over the seat and 0 removes it; any other level, or a seat outside 1 to 7, leaves the
    ''' picture as it is.
    ''' </summary>
    Public Sub UpdateSeatAleart(ByVal seatid As Integer, ByVal alertlevel As Integer)
        Select Case seatid
            Case 1   'seat
                If alertlevel = 1 Then
                    PB_Seat1.Image = _Container.MyImageList.Images("useralert")
                End If
                If alertlevel = 0 Then
                    PB_Seat1.Image = Nothing
                End If
            Case 2   'seat
                If alertlevel = 1 Then
                    PB_Seat2.Image = _Container.MyImageList.Images("useralert")
                End If
                If alertlevel = 0 Then
                    PB_Seat2.Image = Nothing
                End If

            Case 3
                If alertlevel = 1 Then
                    PB_Seat3.Image = _Container.MyImageList.Images("useralert")
                End If
                If alertlevel = 0 Then
                    PB_Seat3.Image = Nothing
                End If
            Case 4
                If alertlevel = 1 Then
                    PB_Seat4.Image = _Container.MyImageList.Images("useralert")
                End If
                If alertlevel = 0 Then
                    PB_Seat4.Image = Nothing
                End If
            Case 5
                If alertlevel = 1 Then
                    PB_Seat5.Image = _Container.MyImageList.Images("useralert")
                End If
                If alertlevel = 0 Then
                    PB_Seat5.Image = Nothing
                End If
            Case 6
                If alertlevel = 1 Then
                    PB_Seat6.Image = _Container.MyImageList.Images("useralert")
                End If
                If alertlevel = 0 Then
                    PB_Seat6.Image = Nothing
                End If
            Case 7
                If alertlevel = 1 Then
                    PB_Seat7.Image = _Container.MyImageList.Images("useralert")
                End If
                If alertlevel = 0 Then
                    PB_Seat7.Image = Nothing
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Each seat handler raises the seat's picture number minus one, so listeners get a zero-based
    ''' position that matches RemoveSeat.
    ''' </summary>
    Private Sub PB_Seat1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Seat1.Click
        RaiseEvent HutPositionClicked(0, _GameID)
    End Sub
    Private Sub PB_Seat2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Seat2.Click
        RaiseEvent HutPositionClicked(1, _GameID)
    End Sub
    Private Sub PB_Seat3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Seat3.Click
        RaiseEvent HutPositionClicked(2, _GameID)
    End Sub
    Private Sub PB_Seat4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Seat4.Click
        RaiseEvent HutPositionClicked(3, _GameID)
    End Sub
    Private Sub PB_Seat5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Seat5.Click
        RaiseEvent HutPositionClicked(4, _GameID)
    End Sub
    Private Sub PB_Seat6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Seat6.Click
        RaiseEvent HutPositionClicked(5, _GameID)
    End Sub
    Private Sub PB_Seat7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Seat7.Click
        RaiseEvent HutPositionClicked(6, _GameID)
    End Sub

    ''' <summary>
    ''' Moves the entry up by one pixel from wherever it sits now, so calling it k times shifts it k
    ''' pixels.
    ''' </summary>
    Private Sub SetTop()
        Me.Top = Me.Top - 1
    End Sub


    ''' <summary>
    ''' Darkens the button while it is held, as visible press feedback.
    ''' </summary>
    Private Sub BtGameOptions_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BtGameOptions.MouseDown
        BtGameOptions.BackColor = Color.FromArgb(63, 97, 135)
    End Sub

    ''' <summary>
    ''' Restores the light colour and then raises the options event, so the event fires on mouse
    ''' release rather than on Click.
    ''' </summary>
    Private Sub BtGameOptions_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BtGameOptions.MouseUp
        BtGameOptions.BackColor = Color.FromArgb(188, 205, 224)
        RaiseEvent GameOptionsButtonClicked(_GameID)
    End Sub



End Class
