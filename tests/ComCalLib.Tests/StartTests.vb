Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 起動例（ホストの役割）のテスト：コマンドラインの値、商品種別、ホストの例外表示、ホストの画面（保存・画像設定）
''' </summary>
Public Class StartTests

    ''' <summary>表示されたメッセージ（本文）</summary>
    Private pri_msgs As New List(Of String)
    ''' <summary>メッセージ以外の画面が開いたときの操作（画面を渡す）</summary>
    Private pri_act As Action(Of Form)

    ''' <summary>開いたメッセージには先頭のボタン（OK／はい）で答え、それ以外の開いた画面には pri_act を行う</summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        Const flg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If frm.GetType().Name = "MessageBoxForm" AndAlso frm.Visible Then
                pri_msgs.Add(CStr(frm.GetType().GetField("msgbox_text", flg).GetValue(frm)))
                CType(frm.GetType().GetField("buttons", flg).GetValue(frm), Button())(0).PerformClick()
            ElseIf frm.Visible Then
                pri_act?.Invoke(frm)
            End If
        Next
    End Sub

    <Fact>
    Public Sub ArrayConditionOnTheCommandLinePrintsTheReport()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_GyoShiharai
        Dim lstRows = ReportTests.fncPrintBook(key, "clsPrintGyoShiharai", "1401", "試験校", "1401,1402", "20140401", "20140430", "0", "9999", "yotei", "False")
        '配列の条件（献立枝番 1401,1402）で抽出まで進む（この年のデータは無い）
        Assert.Equal({"MSG:該当するデータがありません。"}, lstRows)
    End Sub

    <Fact>
    Public Sub StartSetsTheSchoolEditionAndTheDishListPrints()
        clsShard.pub_PkgInfo.pkg_shohin_kind = 0
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        Assert.Equal(clsEnum.e_shohin_kind.school, clsShard.pub_PkgInfo.pkg_shohin_kind)
        Dim db As New clsDbMain
        db.fncDbExec({"INSERT INTO M_個付設定 (個付番号, 個付表示名) SELECT 1400, '試験' WHERE NOT EXISTS (SELECT * FROM M_個付設定)",
                      "DELETE FROM M_調理形態 WHERE 調理形態大分類 = 14", "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態名) VALUES (14, 1, 14, '試験形態')",
                      "DELETE FROM M_料理 WHERE 料理番号 = 1400", "DELETE FROM M_料理明細 WHERE 料理番号 = 1400",
                      "INSERT INTO M_料理 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 料理名, 明細数, 調理指示) VALUES (14, 1, 0, 0, 1400, '試験カレー', 1, '煮る')",
                      "INSERT INTO M_料理明細 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 明細番号, 食品群, 食品コード, 一人分量g1) VALUES (14, 1, 0, 0, 1400, 1, 14, 1400, 20)"})
        key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_RyoList
        Dim lstRows = ReportTests.fncPrintBook(key, "clsPrintRyoMasList2", "1", "14", "15", "0", "0", "0", "0")
        Assert.Contains(lstRows, Function(s) s.Contains("試験カレー"))
    End Sub

End Class
