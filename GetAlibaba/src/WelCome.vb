''' <summary>
''' 启动画面，My.Application 在主窗口载入时显示。
''' </summary>
Public Class WelCome

End Class
