Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts a list on a shown form and acts on its rows as the mouse and the message loop would.
''' </summary>
Module Ui
    Function Host(ByVal list As Control) As Form
        Dim f As New Form With {.Width = 600, .Height = 600}
        f.Controls.Add(list)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Runs the message loop for ms milliseconds, so the movers' Invoke calls get through.</summary>
    Sub Pump(ByVal ms As Integer)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While watch.ElapsedMilliseconds < ms
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>
    ''' Runs one of Program's scenarios in a program of its own, which ends with an error where a
    ''' thread ends with an exception; the test host would keep running.
    ''' </summary>
    Sub RunsToTheEnd(ByVal scenario As String)
        Dim exe As String = New Uri(GetType(Ui).Assembly.CodeBase).LocalPath
        Dim start As New ProcessStartInfo("mono", """" & exe & """ " & scenario) With {.UseShellExecute = False, .RedirectStandardError = True}
        Using program As Process = Process.Start(start)
            Dim errors As String = program.StandardError.ReadToEnd()
            Assert.True(program.WaitForExit(60000), "still running after 60 s")
            Assert.True(program.ExitCode = 0, "exit code " & program.ExitCode & ": " & errors)
        End Using
    End Sub

    ''' <summary>Calls a control's protected OnXxx method, the way a real mouse event reaches it.</summary>
    Sub Raise(ByVal ctl As Control, ByVal onMethod As String, ByVal e As EventArgs)
        ctl.GetType().GetMethod(onMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {e})
    End Sub

    Function Mouse(ByVal button As MouseButtons, ByVal clicks As Integer) As MouseEventArgs
        Return New MouseEventArgs(button, clicks, 1, 1, 0)
    End Function

    ''' <summary>A list of solid 16x16 images, one colour per key, so a test can tell which one a picture shows.</summary>
    Function Images(ByVal ParamArray keys() As String) As ImageList
        Dim list As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
        For i As Integer = 0 To keys.Length - 1
            list.Images.Add(keys(i), Solid(i))
        Next
        Return list
    End Function

    ''' <summary>Fills a control's designer ImageList (a Friend member) with solid images in its key order.</summary>
    Sub Recolour(ByVal owner As Control, ByVal listName As String)
        Dim list As ImageList = CType(owner.GetType().GetProperty(listName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner), ImageList)
        Dim keys As String() = list.Images.Keys.Cast(Of String)().ToArray()
        list.Images.Clear()
        list.ColorDepth = ColorDepth.Depth32Bit
        For i As Integer = 0 To keys.Length - 1
            list.Images.Add(keys(i), Solid(10 + i))
        Next
    End Sub

    Private Function Solid(ByVal n As Integer) As Bitmap
        Dim b As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(b)
            g.Clear(Colour(n))
        End Using
        Return b
    End Function

    Private Function Colour(ByVal n As Integer) As Color
        Return Color.FromArgb(255, (n * 40) Mod 256, (n * 90) Mod 256, (n * 150) Mod 256)
    End Function

    ''' <summary>Which solid image (its number in Images or Recolour) a picture shows; -1 for none.</summary>
    Function Shown(ByVal img As Image) As Integer
        If img Is Nothing Then Return -1
        Dim c As Color = CType(img, Bitmap).GetPixel(8, 8)
        For n As Integer = 0 To 20
            If c.ToArgb() = Colour(n).ToArgb() Then Return n
        Next
        Return -2
    End Function
End Module
