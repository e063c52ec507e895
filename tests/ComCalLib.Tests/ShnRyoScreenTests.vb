Imports System.Reflection
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' 食品・料理の画面（食品の一覧検索、複合食品設定、食品一括設定、料理移動、料理マスタ食品変換、料理一覧）のテスト。
''' 試験の食品は群 21 の 1～3、料理は調理形態 21 の料理 1・2
''' </summary>
Public Class ShnRyoScreenTests

    Private Const pri_flg As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>試験の食品（21-1 ～ 21-3）を入れ直す</summary>
    Private Shared Sub subFoods()
        Dim lst As New List(Of String) From {"DELETE FROM M_食品 WHERE 食品群 = 21",
            "DELETE FROM M_食品成分 WHERE 食品成分群 = 21",
            "DELETE FROM M_複合食品 WHERE 食品群 = 21"}
        For i As Integer = 1 To 3
            lst.Add(String.Format("INSERT INTO M_食品成分 (食品成分群, 食品成分コード, 食品成分枝番, 食品名, 成分表フラグ, 栄養価1) VALUES (21, {0}, '_', '試験食品{0}', 0, {0}00)", i))
            lst.Add(String.Format("INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 食品成分枝番, 週報用食品名, 献立表用食品名, 呼び名, 規格, 単位1, 換算1, 単位2, 換算2, 発注単位, 戻し率, 消費税率区分) " &
                                  "VALUES (21, {0}, '_', 21, {0}, '_', '試験食品{0}', '試験食品{0}', '試験食品{0}', '1kg', 'g', 1, '袋', 500, 1, 1, 1)", i))
        Next
        Call New clsDbMain().fncDbExec(lst.ToArray)
    End Sub

    ''' <summary>試験の料理：調理形態 21-1 に料理 1（食品 21-1）と料理 2（食品 21-2）</summary>
    Private Shared Sub subDishes(ByVal prm_shokusyu As Integer)
        subFoods()
        Call New clsDbMain().fncDbExec({"DELETE FROM M_調理形態 WHERE 調理形態大分類 = 21", "DELETE FROM M_料理 WHERE 調理形態大分類 = 21", "DELETE FROM M_料理明細 WHERE 調理形態大分類 = 21",
            "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名, 調理形態名) VALUES (21, 0, 2100, '試験大', '試験大')",
            "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名, 調理形態名) VALUES (21, 1, 2101, '試験小1', '試験小1')",
            String.Format("INSERT INTO M_料理 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 料理名, 明細数) VALUES (21, 1, {0}, 0, 1, '試験料理1', 1)", prm_shokusyu),
            String.Format("INSERT INTO M_料理 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 料理名, 明細数) VALUES (21, 1, {0}, 0, 2, '試験料理2', 1)", prm_shokusyu),
            String.Format("INSERT INTO M_料理明細 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 明細番号, 食品群, 食品コード, 食品枝番, 一人分量1, 一人分量g1) VALUES (21, 1, {0}, 0, 1, 1, 21, 1, '_', 10, 10)", prm_shokusyu),
            String.Format("INSERT INTO M_料理明細 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 明細番号, 食品群, 食品コード, 食品枝番, 一人分量1, 一人分量g1) VALUES (21, 1, {0}, 0, 2, 1, 21, 2, '_', 20, 20)", prm_shokusyu)})
    End Sub

    ''' <summary>調理形態の木で名前の節を選ぶ</summary>
    Private Shared Sub subSelectNode(ByVal prm_ctl As Control, ByVal prm_trv As String, ByVal prm_text As String)
        Dim trv = prm_ctl.Controls.Find(prm_trv, True).OfType(Of TreeView)().First()
        trv.SelectedNode = trv.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = prm_text)
        Application.DoEvents()
    End Sub

    ''' <summary>画面の保護メソッドを呼ぶ（メニュー・ボタンから呼ばれる処理）</summary>
    Private Shared Function fncCall(ByVal prm_obj As Object, ByVal prm_name As String, ByVal ParamArray prm_args() As Object) As Object
        Return prm_obj.GetType().GetMethods(BindingFlags.Public Or pri_flg).First(Function(m) m.Name = prm_name AndAlso m.GetParameters.Length = prm_args.Length).Invoke(prm_obj, prm_args)
    End Function

    ''' <summary>出たメッセージを閉じて（確認には「はい」）、その本文を prm_msgs に残すタイマー</summary>
    Private Shared Function fncMsgTimer(ByVal prm_msgs As List(Of String)) As Timer
        Dim tmrMsg As New Timer With {.Interval = 200}
        AddHandler tmrMsg.Tick, Sub()
                                    For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                        prm_msgs.Add(CStr(box.GetType().GetField("msgbox_text", pri_flg).GetValue(box)))
                                        ' 確認には「はい」で答える
                                        Dim btnYes = box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                        If btnYes IsNot Nothing Then btnYes.PerformClick() Else box.Close()
                                    Next
                                End Sub
        tmrMsg.Start()
        Return tmrMsg
    End Function

    ''' <summary>モーダルに開く画面 T が出たら prm_act を行う（出たメッセージは閉じて prm_msgs に残す）</summary>
    Private Shared Function fncOnModal(Of T As Form)(ByVal prm_act As Action(Of T), ByVal prm_msgs As List(Of String)) As Timer
        Dim tmrMsg As Timer = fncMsgTimer(prm_msgs)
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Disposed, Sub() tmrMsg.Dispose()
        AddHandler tmr.Tick, Sub()
                                 Dim frm = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                 If frm IsNot Nothing AndAlso frm.Visible Then
                                     tmr.Stop()
                                     prm_act(frm)
                                 End If
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    ''' <summary>画面の一覧（uscComList の spdList）</summary>
    Private Shared Function fncList(ByVal prm_frm As Control, Optional ByVal prm_name As String = "spdList") As uscComList
        Return prm_frm.Controls.Find(prm_name, True).OfType(Of uscComList)().First()
    End Function

    ''' <summary>一覧の行（列 0～prm_cols を | で結ぶ）</summary>
    Private Shared Function fncRows(ByVal prm_lst As uscComList, ByVal prm_cols As Integer) As List(Of String)
        Return Enumerable.Range(0, prm_lst.Prp_RowCnt).Select(Function(r) String.Join("|", Enumerable.Range(0, prm_cols + 1).Select(Function(c) prm_lst.fncGetText(r, c)))).ToList()
    End Function

    <Fact>
    Public Sub FoodPickedInTheListIsReadIntoTheFoodEdit()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subFoods()
        key.shnGun = 21
        Dim msgs As New List(Of String)
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditShn)("frmEditShn", key)
        ' 食品一覧で 21-2 の行をクリックする
        Using tmr = fncOnModal(Of frmBaseListSelShn)(Sub(f)
                                                          Dim lst = fncList(f)
                                                          Dim intRow = fncRows(lst, 1).FindIndex(Function(s) s.Replace(" ", "").EndsWith("|21-2"))
                                                          GridTests.subClick(ScreenTests.fncFind(Of FpSpread)(lst, "spdList"), intRow, 3)
                                                      End Sub, msgs)
            Try
                ' 選択ボタンで検索に切り替え、一覧検索ボタンを押す
                ScreenTests.fncFind(Of Button)(frm, "btnSelect").PerformClick()
                ScreenTests.fncFind(Of uscShnCode)(frm, "uscShnCode").Controls.Find("btnList", True).Concat(frm.Controls.Find("btnListDown", True)).OfType(Of Button).First(Function(b) b.Visible).PerformClick()
                Assert.Equal("試験食品2", ScreenTests.fncFind(Of uscComText)(frm, "uscShnNameSyuho").Prp_Text)
            Finally
                frm.Close()
            End Try
        End Using
        Assert.Equal("", String.Join(vbLf, msgs))
    End Sub

    <Fact>
    Public Sub CompoundFoodIsEnteredThroughItsButtonAndSaved()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subFoods()
        key.shnGun = 21
        key.shnCode = 3
        Dim msgs As New List(Of String)
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditShn)("frmEditShn", key)
        ' 複合食品登録で 21-1 を 100% として登録する
        Using tmr = fncOnModal(Of frmBaseEditShnFukugo)(Sub(f)
                                                             Assert.Equal("試験食品3", ScreenTests.fncFind(Of uscComText)(f, "uscShnNm").Prp_Text)
                                                             Dim lst = fncList(f)
                                                             lst.subSetValue(0, 1, "21-1-_")
                                                             lst.subSetValue(0, 4, "試験食品1")
                                                             lst.subSetValue(0, 5, 50D)
                                                             fncCall(f, "ucpSpd_Change", 0, 5)
                                                             fncCall(f, "subOvrUpdateMain", False, True)
                                                         End Sub, msgs)
            Try
                fncCall(frm, "subOvrReadMain", True)
                ScreenTests.fncFind(Of Button)(frm, "btnFukugo").PerformClick()
                Assert.Equal("設定済み", ScreenTests.fncFind(Of Label)(frm, "lblFukugou").Text)
                fncCall(frm, "subOvrUpdateMain", False, True)
            Finally
                frm.Close()
            End Try
        End Using
        Assert.Equal("", String.Join(vbLf, msgs))
        Dim dt = New clsDbMain().fncGetQueryData("SELECT 構成食品コード, 構成比率 FROM M_複合食品 WHERE 食品群 = 21 AND 食品コード = 3")
        Assert.Equal("1|100", String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & CDec(r(1)).ToString("0"))))
    End Sub

    <Fact>
    Public Sub BulkFoodSettingsOpenAndSaveAChangedSpec()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subFoods()
        ' 画面のアレルギー列は項目コード 1～50（他の試験が入れる 900 番台の項目は除く）
        Call New clsDbMain().fncDbExec({"DELETE FROM M_アレルギー項目 WHERE アレルギー項目コード > 50"})
        Dim msgs As New List(Of String)
        Dim tmr = fncMsgTimer(msgs)
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditShnIkkatsu)("frmEditShnIkkatsu", key)
        Try
            Dim usc = ScreenTests.fncFind(Of uscShnCode)(frm, "uscShnCode")
            usc.Prp_uscGunValue = 21
            usc.Prp_uscCodeValue = 1
            fncCall(frm, "subOvrReadMain", True)
            ' 規格（8 列）を書き換えて登録する
            Dim lst = fncList(frm)
            lst.subSetText(0, 8, "2kg")
            fncCall(frm, "spdList_evtEditModeOff", 0, 8, "2kg")
            fncCall(frm, "subOvrUpdateMain", False, True)
        Finally
            frm.Close()
            tmr.Dispose()
        End Try
        Assert.Equal("", String.Join(vbLf, msgs))
        Assert.Equal("2kg", New clsDbMain().fncGetQueryData("SELECT 規格 FROM M_食品 WHERE 食品群 = 21 AND 食品コード = 1").Rows(0)(0))
    End Sub

    ''' <summary>食品一括設定：群 21 を読み込んだすぐ後から、横のバーの右矢印で最後の列まで送れる</summary>
    <Fact>
    Public Sub BulkFoodSettingsScrollWithTheBarToTheLastColumnRightAfterReading()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subFoods()
        Call New clsDbMain().fncDbExec({"DELETE FROM M_アレルギー項目 WHERE アレルギー項目コード > 50"})
        Dim msgs As New List(Of String)
        Dim tmr = fncMsgTimer(msgs)
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditShnIkkatsu)("frmEditShnIkkatsu", key)
        Try
            ScreenTests.fncFind(Of uscShnCode)(frm, "uscShnCode").Prp_uscGunValue = 21
            ScreenTests.fncFind(Of Button)(frm, "btnRead").PerformClick()
            Application.DoEvents()
            Dim spd = ScreenTests.fncFind(Of FpSpread)(fncList(frm), "spdList")
            Dim intLast As Integer = Enumerable.Range(0, spd.ActiveSheet.ColumnCount).Last(Function(c) spd.ActiveSheet.GetColumnVisible(c))
            GridTests.subClickBarRight(spd, 40)
            Assert.True(GridTests.fncColShown(spd, intLast))
        Finally
            frm.Close()
            tmr.Dispose()
        End Try
        Assert.Equal("", String.Join(vbLf, msgs))
    End Sub

    <Fact>
    Public Sub DishMoveMovesADishAndAClickShowsItsFoods()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subDishes(key.shokusyu_kbn)
        Dim msgs As New List(Of String)
        Dim tmr = fncMsgTimer(msgs)
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditRyoKanri)("frmEditRyoKanri", key)
        Try
            Dim usc = ScreenTests.fncFind(Of uscRyoriSel)(frm, "uscRyoriSel")
            subSelectNode(usc, "trvTkt", "試験小1")
            ' 料理 1 をクリックすると、横の一覧にその食品が出る
            Dim lst = fncList(usc, "spdListRyo")
            GridTests.subClick(ScreenTests.fncFind(Of FpSpread)(lst, "spdList"), fncRows(lst, 3).FindIndex(Function(r) r.Contains("試験料理1")), 3)
            Assert.Equal("試験食品1", fncList(usc, "spdListShn").fncGetText(0, 2))
            ' 料理移動で No 10 の行へ移す
            ScreenTests.fncFind(Of Button)(frm, "btnRyoMove").PerformClick()
            Dim lstMove = fncList(frm, "spdListRyoMoveA")
            GridTests.subClick(ScreenTests.fncFind(Of FpSpread)(lstMove, "spdList"), 9, 2)
            Application.DoEvents()
        Finally
            frm.Close()
            tmr.Dispose()
        End Try
        Assert.DoesNotContain(msgs, Function(m) m.Contains("クラス："))
        Dim dt = New clsDbMain().fncGetQueryData("SELECT M.料理番号, M.料理名, D.食品コード FROM M_料理 M LEFT JOIN M_料理明細 D ON D.調理形態大分類 = M.調理形態大分類 AND D.調理形態小分類 = M.調理形態小分類 AND D.食種区分 = M.食種区分 AND D.料理番号 = M.料理番号 WHERE M.調理形態大分類 = 21 ORDER BY M.料理番号")
        Assert.Equal("2|試験料理2|2;10|試験料理1|1", String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray))))
    End Sub

    <Fact>
    Public Sub DishNameSearchOpensTheCategoryOfTheHit()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ' 調理形態 1 は木の先頭（名前検索は 大分類 - 1 番目の節へ移る）。他の試験の木を変えないよう終わりに消す
        Dim strDelete = {"DELETE FROM M_調理形態 WHERE 調理形態大分類 = 1", "DELETE FROM M_料理 WHERE 調理形態大分類 = 1"}
        Call New clsDbMain().fncDbExec(strDelete.Concat({
            "INSERT INTO M_調理形態 (調理形態大分類, 調理形態小分類, 表示順, 調理形態表示名, 調理形態名) VALUES (1, 0, 0, '試験一大', '試験一大'), (1, 1, 0, '試験一小1', '試験一小1'), (1, 2, 0, '試験一小2', '試験一小2')",
            String.Format("INSERT INTO M_料理 (調理形態大分類, 調理形態小分類, 食種区分, 代替番号, 料理番号, 料理名, 明細数) VALUES (1, 1, {0}, 0, 1, '試験探す料理', 0), (1, 2, {0}, 0, 1, '試験別料理', 0)", key.shokusyu_kbn)}).ToArray)
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Dim msgs As New List(Of String)
        Dim tmr = fncMsgTimer(msgs)
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditRyoKanri)("frmEditRyoKanri", key)
        Try
            Dim usc = ScreenTests.fncFind(Of uscRyoriSel)(frm, "uscRyoriSel")
            subSelectNode(usc, "trvTkt", "試験一小1")
            ScreenTests.fncFind(Of Button)(frm, "btnRyoNmChg").PerformClick()
            usc.Controls.Find("txtRyoNameSearch", True)(0).Text = "探す"
            Dim btnSearch = ScreenTests.fncFind(Of Button)(usc, "btnRyoNameSearch")
            btnSearch.PerformClick()
            ' 戻って別の分類を開き、もう一度探すと、当たった料理の分類へ戻ってその料理を指す
            ScreenTests.fncFind(Of Button)(frm, "btnBack").PerformClick()
            subSelectNode(usc, "trvTkt", "試験一小2")
            ScreenTests.fncFind(Of Button)(frm, "btnRyoNmChg").PerformClick()
            btnSearch.PerformClick()
            Application.DoEvents()
            Assert.Equal("試験一小1", usc.Controls.Find("trvTkt", True).OfType(Of TreeView)().First().SelectedNode.Text)
            Dim lst = fncList(usc, "spdListRyo")
            Assert.Equal("試験探す料理", lst.fncGetText(lst.fncGetActiveRowIndex(), 3))
        Finally
            frm.Close()
            tmr.Dispose()
            clsShard.pub_PkgInfo.pkg_shohin_kind = kind
            Call New clsDbMain().fncDbExec(strDelete)
        End Try
        Assert.Equal("", String.Join(vbLf, msgs))
    End Sub

    <Fact>
    Public Sub DishListShowsSearchesPointsAndPicksOnANewDatabase()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subDishes(key.shokusyu_kbn)
        Call New clsDbMain().fncDbExec({"DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 = 100"})
        Dim msgs As New List(Of String)
        Dim tmr = fncMsgTimer(msgs)
        Dim frm = ScreenTests.fncOpen(Of frmBaseListSelRyo)("frmListSelRyo", key)
        Try
            Dim usc = ScreenTests.fncFind(Of uscRyoriSel)(frm, "uscRyoriSel")
            subSelectNode(usc, "trvTkt", "試験小1")
            Dim lst = fncList(usc, "spdListRyo")
            Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")
            Dim intRow = fncRows(lst, 3).FindIndex(Function(r) r.Contains("試験料理2"))
            ' 料理を指すと食品が出る
            Dim rc = spd.GetCellRectangle(0, 0, intRow, 3)
            GridTests.subSend(spd, &H200, 0, ((rc.Y + rc.Height \ 2) << 16) Or (rc.X + rc.Width \ 2))
            Assert.Equal("試験食品2", fncList(usc, "spdListShn").fncGetText(0, 2))
            ' 名前で探して何も無い
            usc.Controls.Find("txtSerchText", True)(0).Text = "zz"
            Application.DoEvents()
            Assert.Equal(0, lst.Prp_RowCnt)
            usc.Controls.Find("txtSerchText", True)(0).Text = ""
            Application.DoEvents()
            ' 料理を選ぶ
            intRow = fncRows(lst, 3).FindIndex(Function(r) r.Contains("試験料理2"))
            GridTests.subClick(spd, intRow, 3)
            Dim fld = GetType(frmBaseOrg).GetField("pro_srtPrmkey", pri_flg)
            Dim srtKey = CType(fld.GetValue(frm), clsShard.srtPrmKey)
            Assert.True(srtKey.selected)
            Assert.Equal("2", srtKey.select_inf(4))
        Finally
            frm.Close()
            tmr.Dispose()
        End Try
        Assert.Equal("", String.Join(vbLf, msgs))
    End Sub

    <Fact>
    Public Sub DishFoodConversionReplacesTheFoodOfADish()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        subDishes(key.shokusyu_kbn)
        key.shnGun = 21
        Dim msgs As New List(Of String)
        Dim frm = ScreenTests.fncOpen(Of frmBaseEditRyoMstCnv)("frmEditRyoMstCnv", key)
        ' 置き換える食品は一覧で 21-3 を選ぶ
        Using tmr = fncOnModal(Of frmBaseListSelShn)(Sub(f)
                                                          Dim lstShn = fncList(f)
                                                          GridTests.subClick(ScreenTests.fncFind(Of FpSpread)(lstShn, "spdList"), fncRows(lstShn, 1).FindIndex(Function(r) r.Replace(" ", "").EndsWith("|21-3")), 3)
                                                      End Sub, msgs)
            Try
                ' 食品名「試験食品」で料理 1（食品 21-1）と料理 2（食品 21-2）を読み込む
                ScreenTests.fncFind(Of uscRadioGrpEx12)(frm, "uscSelectSitei").Prp_BtnSelectedIdx = 1
                ScreenTests.fncFind(Of uscComText)(frm, "uscSerchText").Prp_Text = "試験食品"
                fncCall(frm, "subOvrReadMain", True)
                Dim lst = fncList(frm)
                Dim spd = ScreenTests.fncFind(Of FpSpread)(lst, "spdList")
                Dim intRow1 = fncRows(lst, 23).FindIndex(Function(r) r.EndsWith("|試験料理1"))
                Dim intRow2 = fncRows(lst, 23).FindIndex(Function(r) r.EndsWith("|試験料理2"))
                ' 料理 1：変更後の食品（26 列）をダブルクリックして 21-3 を選ぶ（量はそのまま）
                fncCall(frm, "spdList_evtCellDoubleClick", intRow1, 26, False)
                Assert.Equal("試験食品3", lst.fncGetText(intRow1, 26))
                ' 料理 2：g のまま一人分量 30 を入れてから、単位（28 列）をクリックして「袋」を選ぶ
                lst.subSetActiveCell(intRow2, 27, clsEnum.e_focus_set.fcs_none)
                lst.subSetValue(intRow2, 27, 30D)
                fncCall(frm, "spdList_evtEditModeOff", intRow2, 27, 30D)
                GridTests.subClick(spd, intRow2, 28)
                Dim lstTani = fncList(frm, "spdTani")
                GridTests.subClick(ScreenTests.fncFind(Of FpSpread)(lstTani, "spdList"), fncRows(lstTani, 1).FindIndex(Function(r) r.Contains("袋")), 1)
                Assert.Equal("袋", lst.fncGetText(intRow2, 28))
                ' 変換
                fncCall(frm, "subOvrUpdateMain", True, True)
            Finally
                frm.Close()
            End Try
        End Using
        Assert.DoesNotContain(msgs, Function(m) m.Contains("クラス："))
        Dim dt = New clsDbMain().fncGetQueryData("SELECT 料理番号, 食品コード, 一人分量単位, 一人分量1, 一人分量g1 FROM M_料理明細 WHERE 調理形態大分類 = 21 ORDER BY 料理番号")
        Assert.Equal("1|3|0|10|10;2|2|2|0.06|30", String.Join(";", dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(o) CDec(o).ToString("0.##"))))))
    End Sub

End Class
