' Stand-in for what the XAML compiler generates from MainPage.xaml and App.xaml.
Partial Class MainPage
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents StartButton As Button
    Friend WithEvents timeTextBlock As TextBlock
    Friend WithEvents messageTextBlock As TextBlock
    Friend WithEvents GridView1 As GridView
    Friend WithEvents correctNoTextBox As TextBox
    Friend WithEvents myCountTextBox As TextBox
    Friend WithEvents noTextBox As TextBox
    Friend WithEvents mySecondTextBox As TextBox
    Friend WithEvents MediaElement1 As MediaElement
    Friend WithEvents taltetixMediaElement As MediaElement

    Private Sub InitializeComponent()
        Application.LoadComponent(Me, New Uri("ms-appx:///MainPage.xaml"))
    End Sub
End Class

Module Program
    Sub Main()
        Application.Start(Function() New App())
        WF.Application.Run(Window.Current)
    End Sub
End Module
