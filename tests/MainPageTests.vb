' Each test starts the app as its Main does and plays on the page in the window.
Public Class MainPageTests
    ''' <summary>
    ''' The Windows Forms synchronization context lets awaits in the page resume on this thread,
    ''' which the tests pump with DoEvents. Content clears the window and adds one control, so the
    ''' page is the first control.
    ''' </summary>
    Private Shared Function Launch() As MainPage
        WF.WindowsFormsSynchronizationContext.SetSynchronizationContext(New WF.WindowsFormsSynchronizationContext())
        Application.Start(Function() New App())
        Return Window.Current.Controls(0)
    End Function

    Private Shared Sub Play(page As MainPage, timeIndex As Integer)
        page.ComboBox1.SelectedIndex = timeIndex
        page.StartButton.PerformClick()
    End Sub

    Private Shared Function Tiles(page As MainPage) As IEnumerable(Of WF.Button)
        Return page.GridView1.Controls.OfType(Of WF.Button)
    End Function

    Private Shared Sub Tap(page As MainPage, number As Integer)
        ' First throws when no tile shows the number, so tapping a tile that is gone fails the
        ' test.
        Tiles(page).First(Function(t) t.Text = CStr(number)).PerformClick()
    End Sub

    ' Pumps the window's messages until the condition holds or the seconds run out.
    Private Shared Sub WaitFor(condition As Func(Of Boolean), seconds As Integer)
        Dim deadline = Now.AddSeconds(seconds)
        ' No message loop runs under the tests, so DoEvents is what lets timer ticks and awaited
        ' continuations run.
        Do Until condition() OrElse Now > deadline
            WF.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(condition())
    End Sub

    <Fact>
    Public Sub PageIsBuiltFromItsXaml()
        Dim page = Launch()
        Assert.Equal("スタート", page.StartButton.Text)
        Assert.True(page.ComboBox1.Visible)
        Assert.True(page.GridView1.Visible)
    End Sub

    <Fact>
    Public Sub RoundClearedInTime()
        Dim page = Launch()
        Play(page, 2)
        ' Each of 1 to 30 appears exactly once, whatever the order of the tiles.
        Assert.Equal(Enumerable.Range(1, 30), Tiles(page).Select(Function(t) CInt(t.Text)).OrderBy(Function(n) n))
        Tap(page, 1)
        ' Tapping 3 while 2 is still due must not raise the count past 1.
        Tap(page, 3)
        Assert.Equal("1", page.correctNoTextBox.Text)
        For number = 2 To 30
            Tap(page, number)
        Next
        Assert.Equal("30", page.correctNoTextBox.Text)
        WaitFor(Function() page.messageTextBlock.Text = "おめでとうございます！", 20)
        Assert.Empty(Tiles(page))
        ' The stub stream holds espeak-ng's output, so more than 10000 bytes shows that speech was
        ' produced for the congratulation.
        Assert.True(page.taltetixMediaElement.Stream.Length > 10000)
    End Sub

    <Fact>
    Public Sub TimeRunsOut()
        Dim page = Launch()
        Play(page, 0)
        Tap(page, 1)
        WaitFor(Function() page.timeTextBlock.Text = "残り29秒", 5)
        WaitFor(Function() page.messageTextBlock.Text = "残念でした！", 40)
        ' When time runs out, Start stays disabled until a time is chosen again.
        Assert.False(page.StartButton.Enabled)
        page.ComboBox1.SelectedIndex = 0
        Assert.True(page.StartButton.Enabled)
    End Sub

    <Fact>
    Public Sub ThirtyDoesNotAlwaysStandLast()
        Dim page = Launch()
        Dim lastTiles As New List(Of String)
        For round = 1 To 5
            Threading.Thread.Sleep(20)
            Play(page, 0)
            lastTiles.Add(Tiles(page).Last().Text)
        Next
        ' Five rounds must not all end with 30, so a page that leaves the numbers unshuffled
        ' fails.
        Assert.Contains(lastTiles, Function(t) t <> "30")
    End Sub
End Class
