''' <summary>
''' タイル一枚分の数字。
''' </summary>
Public Class RandomInfo
    Public Property 乱数 As Integer
End Class
