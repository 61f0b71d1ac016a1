''' <summary>The scenarios that RunsToTheEnd runs in a program of their own.</summary>
Module Program
    Sub Main(ByVal args() As String)
        If args(0) = "channels" Then
            Call New ChannelListTests().CloseTheFormDuringASlide()
        ElseIf args(0) = "users" Then
            Call New UserListTests().CloseTheFormDuringASlideAndWhileGaming()
        Else
            Call New GamesListTests().CloseTheFormDuringASlide()
        End If
        ' Past the slide, and past the gaming time's next update six seconds on
        Threading.Thread.Sleep(If(args(0) = "users", 6500, 2000))
    End Sub
End Module
