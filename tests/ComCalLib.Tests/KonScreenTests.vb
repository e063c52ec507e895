Imports System.Windows.Forms

''' <summary>
''' 献立画面（原案・予定・実績）のグラフ、栄養価合計、実績使用量、栄養価タブ、食数タブ、献立再利用のテスト（施設 1601、2016年）
''' </summary>
Public Class KonScreenTests

    ''' <summary>施設・食品（栄養価付き）と予定・実績献立（20160410 昼 食種1 枝番1）を入れる</summary>
    Private Shared Sub subLoadMenu()
        Dim db As New clsDbMain
        Dim lst As New List(Of String) From {
            "DELETE FROM M_施設 WHERE 施設番号 = 1601", "INSERT INTO M_施設 (施設番号, 施設名) VALUES (1601, '十六小学校')",
            "DELETE FROM M_食品 WHERE 食品群 = 16", "DELETE FROM M_食品成分 WHERE 食品成分群 = 16",
            "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 呼び名, 単位1, 換算1, 単価1) VALUES (16, 1601, '', 16, 1601, '十六米', 'g', 1, 0.4)",
            "INSERT INTO M_食品成分 (食品成分群, 食品成分コード, 食品成分枝番, 食品名, 栄養価1, 栄養価2, 栄養価3, 栄養価4) VALUES (16, 1601, '', '十六米', 350, 6, 1, 77)"}
        For Each strKind In {"予定", "実績"}
            lst.AddRange({"DELETE FROM T_献立" & strKind & " WHERE 施設番号 = 1601", "DELETE FROM T_献立" & strKind & "料理 WHERE 施設番号 = 1601", "DELETE FROM T_献立" & strKind & "食品 WHERE 施設番号 = 1601",
                          "INSERT INTO T_献立" & strKind & " (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数) VALUES (1601, 2, 1, 1, '20160410', 1)",
                          "INSERT INTO T_献立" & strKind & "料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 明細数, 料理名) VALUES (1601, 2, 1, 1, '20160410', 1, 1, '十六ごはん')",
                          "INSERT INTO T_献立" & strKind & "食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 使用量1, 料理内表示番号) " &
                          "VALUES (1601, 2, 1, 1, '20160410', 1, 0, 1, 16, 1601, '', 1, 1, 80, 80, 8, 1)"})
        Next
        db.fncDbExec(lst.ToArray)
    End Sub

    <Fact>
    Public Sub PlannedMenuSumsTheNutrientsInTheMonthlyPlan()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subLoadMenu()
        Dim db As New clsDbMain
        db.fncDbExec({"INSERT INTO M_出力栄養価設定 (画面帳票番号, デフォルト区分, 出力栄養価番号, 表示順序, 栄養価番号, 略称, 表示単位, 小数桁) VALUES (510, 1, 1601, 1, 2, '十六たんぱく', 'g', 1)"})
        Try
            key.gmn_prt_no = clsEnum.e_gmn_prt_no.p_KondatePlanList : key.time_div = 2 : key.shokusyu_kbn = 1
            Dim rows = ReportTests.fncPrintBook(key, "clsPrintKonPlanList", "1601", "十六小学校", "1", "", "201604")
            '予定献立の栄養価合計（80 g × 6 g/100 g）
            Assert.Contains("Page1!4.8||g", rows)
        Finally
            db.fncDbExec({"DELETE FROM M_出力栄養価設定 WHERE 出力栄養価番号 = 1601"})
        End Try
    End Sub

End Class
