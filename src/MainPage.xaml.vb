' A timed game in which the player taps the numbers 1 to 30 in ascending order on a shuffled grid
' before the chosen time runs out. Choosing a limit enables Start. Start shuffles the grid and
' starts a one-second timer. Each tap and each tick check the shared counters no, myCount and
' mySecond. Either a clear or a timeout stops the timer, speaks a result and resets the counters
' for the next round.
Imports Windows.Media.SpeechSynthesis
Imports Windows.UI.Xaml
Imports Windows.UI.Xaml.Controls

''' <summary>
''' それ自体で使用できる空白ページまたはフレーム内に移動できる空白ページ。
''' </summary>
Public NotInheritable Class MainPage
    Inherits Page

    Public Sub New()
        InitializeComponent()
        '制限時間の選択肢（秒）
        ComboBox1.Items.Add(30)
        ComboBox1.Items.Add(60)
        ComboBox1.Items.Add(90)

    End Sub

    'ランダムな値を格納する変数
    Dim Rnd As Random
    'ユーザーが入力した数字
    Dim no As Integer
    '秒数を格納する変数
    Dim mySecond As Integer
    ''' <summary>
    ''' Number of timer ticks so far in the current round; DataShow resets it to 0.
    ''' </summary>
    Dim myCount As Integer = 0
    'カウントダウン中の秒数
    Dim _second As Integer = 0
    'タイマー変数
    Dim myTimer As DispatcherTimer
    '読み上げ
    Dim readingText As String

    ''' <summary>
    ''' 面倒なので自前でランダムな数字を生成
    ''' </summary>
    Private Sub DataShow()
        myCount = 0
        Rnd = New Random()

        Dim x As Integer = 0
        Dim y As Integer = 0
        ' Index 0 is never used, so positions 1 to 30 hold the values 1 to 30.
        Dim list(0 To 30) As Integer
        Dim MyRandomInfos As New List(Of RandomInfo)

        For i As Integer = 1 To 30
            list(i) = i
        Next

        ' This is a forward Fisher-Yates shuffle: each slot j swaps with a random slot from j to
        ' 30, then is fixed. For example, if x = 7 when j = 1, the value 7 moves to slot 1 and
        ' becomes the first grid item, so every number appears exactly once.
        For j As Integer = 1 To 30
            ' Next excludes its upper bound, so x runs from j to 30.
            x = Rnd.Next(j, 31)
            y = list(x)
            list(x) = list(j)
            list(j) = y

            MyRandomInfos.Add(New RandomInfo With {.乱数 = list(j)})

        Next

        GridView1.ItemsSource = MyRandomInfos

    End Sub

    ''' <summary>
    ''' 押されたら数字をひとつ進めて表示。
    ''' </summary>
    Private Sub GridView1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        Try

            ' no is advanced tentatively and stepped back on a wrong tap. From no = 4, tapping 5
            ' keeps no at 5, while tapping 7 plays the sound and returns no to 4. If SelectedItem
            ' is Nothing, reading 乱数 throws and the empty Catch discards it.
            no = no + 1

            If CType(GridView1.SelectedItem, RandomInfo).乱数 = no Then
                correctNoTextBox.Text = CStr(no)
            Else
                MediaElement1.Play()
                no = no - 1
            End If

            If myCount <= mySecond AndAlso CType(GridView1.SelectedItem, RandomInfo).乱数 = 30 AndAlso no = 30 Then
                EndMessage()
                _second = 0
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 制限時間が選ばれたら秒数を設定してスタートできるようにする。
    ''' </summary>
    Private Sub ComboBox1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBox1.SelectionChanged
        ' Resetting SelectedIndex to -1 at round end raises this handler again, so it must return
        ' early.
        If ComboBox1.SelectedIndex = -1 Then Exit Sub
        mySecond = ComboBox1.SelectedItem
        _second = mySecond
        StartButton.IsEnabled = True
    End Sub

    Private Sub StartButton_Click(sender As Object, e As RoutedEventArgs) Handles StartButton.Click
        messageTextBlock.Visibility = Windows.UI.Xaml.Visibility.Collapsed

        DataShow()

        StartButton.IsEnabled = False

        'タイマー生成
        myTimer = New DispatcherTimer()
        myTimer.Interval = New TimeSpan(0, 0, 1)
        AddHandler myTimer.Tick, AddressOf myTimer_Tick
        myTimer.Start()

    End Sub

    '毎秒自動で実行される処理
    Private Sub myTimer_Tick()
        ' The else branch runs while myCount <= mySecond. With a 30-second limit it runs 31 times,
        ' showing 30 down to 0, and the 32nd tick ends the round.
        If myCount > mySecond AndAlso
            no.Equals(30) Then
            EndMessage()
            _second = 0
            timeTextBlock.Text = "残り" & _second & "秒"

        ElseIf myCount > mySecond AndAlso Not no.Equals(30) Then
            _second = 0
            timeTextBlock.Text = "残り" & _second & "秒"
            FalseMessage()

        Else
            timeTextBlock.Text = "残り" & _second & "秒"
            _second -= 1

            myCount = myCount + 1

            myCountTextBox.Text = "myCount=" & myCount
            noTextBox.Text = "no=" & no
            mySecondTextBox.Text = "mySecond=" & mySecond
        End If
    End Sub

    '---正答時
    Private Async Sub EndMessage()
        ' The timer is stopped before the await so no tick can end the round a second time while
        ' speech is generated.
        myTimer.Stop()
        GridView1.ItemsSource = Nothing
        readingText = "おめでとうございます。時間内にクリアできました。"
        Await taltetixVoice()
        messageTextBlock.Text = "おめでとうございます！"
        messageTextBlock.Visibility = Windows.UI.Xaml.Visibility.Visible
        no = 0

        _second = 0
        timeTextBlock.Text = "残り" & _second & "秒"
        correctNoTextBox.Text = String.Empty

        ' Clearing the choice leaves Start disabled until a limit is picked again.
        ComboBox1.SelectedIndex = -1
    End Sub

    '---時間が来たときに誤答している時
    Private Async Sub FalseMessage()
        myTimer.Stop()
        GridView1.ItemsSource = Nothing
        readingText = "残念。時間内にクリアできませんでした。"
        Await taltetixVoice()
        messageTextBlock.Text = "残念でした！"
        messageTextBlock.Visibility = Windows.UI.Xaml.Visibility.Visible
        no = 0

        _second = 0
        timeTextBlock.Text = "残り" & _second & "秒"
        correctNoTextBox.Text = String.Empty

        ComboBox1.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' Speaks readingText, so callers must set it before awaiting this.
    ''' </summary>
    Private Async Function taltetixVoice() As Task
        Dim synthesizer As SpeechSynthesizer = New SpeechSynthesizer()
        Dim stream As SpeechSynthesisStream = Await synthesizer.SynthesizeTextToStreamAsync(readingText)
        synthesizer.Dispose()
        taltetixMediaElement.SetSource(stream, stream.ContentType)
        taltetixMediaElement.Play()
    End Function

End Class
