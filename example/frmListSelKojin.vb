''' <summary>
''' ホストの個人一覧画面
''' 処理概要 : 個人帳票の個人一覧ボタンが開く名前で、ライブラリの個人一覧（frmHListSelKojin）をそのまま使う。
''' </summary>
Public Class frmListSelKojin
    Inherits ComCalLib.frmHListSelKojin
End Class
