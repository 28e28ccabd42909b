''' <summary>
''' Main window form holding one public integer flag that starts at zero.
''' </summary>
Public Class FormMain
    Inherits Form

    '再起動フラグ（ライセンス登録後の再起動前に 1 を設定）
    Public resta As Integer = 0

End Class
