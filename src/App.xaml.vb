''' <summary>
''' 既定の Application クラスを補完するアプリケーション固有の動作を提供します。
''' </summary>
NotInheritable Class App
    Inherits Application

    ''' <summary>
    ''' アプリケーションが起動されたときに呼び出されます。
    ''' </summary>
    Protected Overrides Sub OnLaunched(e As LaunchActivatedEventArgs)
        Window.Current.Content = New MainPage()
        Window.Current.Activate()
    End Sub
End Class
