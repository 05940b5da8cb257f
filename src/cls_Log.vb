''' <summary>
''' ログ出力用のクラスです。（この画面からは生成されるのみで、呼ばれるメンバはありません）
''' </summary>
Public Class cls_Log
End Class
