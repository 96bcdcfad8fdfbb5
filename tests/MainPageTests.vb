' Each test starts the app as its Main does and plays on the page in the window.
Public Class MainPageTests
    Private Shared Function Launch() As MainPage
        WF.WindowsFormsSynchronizationContext.SetSynchronizationContext(New WF.WindowsFormsSynchronizationContext())
        Application.Start(Function() New App())
        Return Window.Current.Controls(0)
    End Function

    <Fact>
    Public Sub PageIsBuiltFromItsXaml()
        Dim page = Launch()
        Assert.Equal("スタート", page.StartButton.Text)
        Assert.True(page.ComboBox1.Visible)
        Assert.True(page.GridView1.Visible)
    End Sub
End Class
