Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 印刷条件画面（料理一覧・食品一覧・報告・支払分類別）のテスト：名前で開き、条件の欄が試験データ（TestData.sql の印刷条件画面の行、コード 29xx）から
''' 埋まること、画面の入力チェックが断る場合と通す場合
''' </summary>
Public Class PrintScreenTests

    ''' <summary>表示されたメッセージの本文</summary>
    Private pri_msgs As New List(Of String)

    ''' <summary>メッセージは本文を読んで先頭のボタンで答える</summary>
    Private Sub subAnswer(sender As Object, e As EventArgs)
        ' Passes pri_pick along so the same tick that answers message boxes can also act on the
        ' food list dialog.
        ScreenTests.subAnswerAll(pri_msgs, pri_pick)
    End Sub

    ''' <summary>メッセージ以外の画面に行うこと（食品一覧での選択）</summary>
    Private pri_pick As Action(Of Form)

    ''' <summary>食品コード範囲の開始側の一覧検索を押し、開いた食品一覧で呼び名 prm_strName を探してその行をクリックする</summary>
    Private Sub subPickFrom(ByVal prm_shn As uscShnCodeFromTo, ByVal prm_strName As String)
        ' Ignores every form but a visible food list, and clears itself first so the pick runs
        ' once even if the timer ticks again.
        pri_pick = Sub(f)
                       If Not (TypeOf f Is frmBaseListSelShn AndAlso f.Visible) Then Return
                       pri_pick = Nothing
                       Dim txt = ScreenTests.fncFind(Of uscComText)(f, "uscName")
                       f.ActiveControl = txt
                       txt.Prp_Text = prm_strName
                       Dim lst = ScreenTests.fncFind(Of uscComList)(f, "spdList")
                       ' Clicks column 3 of the first row whose name column equals the wanted
                       ' name; First throws if the search did not list it.
                       GridTests.subClick(ScreenTests.fncFind(Of FarPoint.Win.Spread.FpSpread)(lst, "spdList"), Enumerable.Range(0, lst.Prp_RowCnt).First(Function(r) lst.fncGetText(r, 3) = prm_strName), 3)
                   End Sub
        Dim usc = ScreenTests.fncFind(Of uscShnCode)(prm_shn, "uscFrom")
        ' Presses whichever list button is visible, btnList or btnListDown.
        usc.Controls.Find("btnList", True).Concat(usc.Controls.Find("btnListDown", True)).OfType(Of Button).First(Function(b) b.Visible).PerformClick()
    End Sub

    ''' <summary>試験データを入れ（prm_strSql があればその後に流し）、画面を名前で開き、メッセージに答えながら prm_sub を行う</summary>
    Private Sub subRun(Of T As Form)(ByVal prm_strName As String, ByVal prm_sub As Action(Of T), Optional ByVal prm_strSql As String = "")
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        ' Extra SQL runs after the standard data is loaded, so it only changes that data.
        If prm_strSql <> "" Then Call New clsDbMain().fncDbExec({prm_strSql})
        ' The Using block disposes the timer after the form is closed, so messages raised while
        ' closing are still answered.
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick, AddressOf subAnswer
            tmr.Start()
            Dim frm = ScreenTests.fncOpen(Of T)(prm_strName, key)
            Try
                prm_sub(frm)
            Finally
                frm.Close()
                ' Reloads the standard data after a run with extra SQL, so its deletions do not
                ' reach later tests.
                If prm_strSql <> "" Then ReportTests.subLoadData()
            End Try
        End Using
    End Sub

    ''' <summary>コンボの表示文字列</summary>
    Private Shared Function fncTexts(ByVal prm_cmb As ComboBox) As List(Of String)
        ' GetItemText gives the shown text, honouring any display member, rather than the item
        ' object itself.
        Return prm_cmb.Items.Cast(Of Object)().Select(Function(o) prm_cmb.GetItemText(o)).ToList()
    End Function

    ''' <summary>画面の Protected の関数（ホストの派生画面が呼ぶもの）を呼ぶ</summary>
    Private Shared Function fncCall(ByVal prm_frm As Form, ByVal prm_strName As String) As Object
        ' Looks up a parameterless non-public instance method on the form's runtime type and
        ' invokes it. A name that is not found leaves GetMethod returning Nothing, so Invoke
        ' fails.
        Return prm_frm.GetType().GetMethod(prm_strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(prm_frm, Nothing)
    End Function

    Private Shared Function fncCmb(ByVal prm_frm As Form, ByVal prm_strName As String) As uscComCmb
        Return ScreenTests.fncFind(Of uscComCmb)(prm_frm, prm_strName)
    End Function

    ''' <summary>料理一覧：大分類が一つなら開いた時から、一つに絞ってもその小分類が、小分類を一つに絞るとその料理が並び、料理のない小分類は断られる</summary>
    <Fact>
    Public Sub DishPrintNarrowsCategoriesToDishes()
        ' The SQL removes every major-category row (minor 0) except 2901. With one major left, the
        ' minor combos are shown from the start, with 2903 as the end.
        subRun(Of frmBasePrintMasRyo)("frmPrintMasRyo",
            Sub(frm) Assert.True(fncCmb(frm, "uscChoriShoFrom").Visible AndAlso fncCmb(frm, "uscChoriShoTo").Prp_SelectedValue = 2903),
            "DELETE FROM M_調理形態 WHERE 調理形態小分類 = 0 AND 調理形態大分類 <> 2901")
        subRun(Of frmBasePrintMasRyo)("frmPrintMasRyo",
            Sub(frm)
                Dim daiF = fncCmb(frm, "uscChoriDaiFrom"), shoF = fncCmb(frm, "uscChoriShoFrom"), shoT = fncCmb(frm, "uscChoriShoTo")
                Assert.Contains("試験二九大", fncTexts(daiF.cmbCom))
                ' Before a major is chosen, the minor range stays hidden.
                Assert.False(shoF.Visible)
                Assert.Equal({"たんぱく質"}, ScreenTests.fncFind(Of ListBox)(frm, "lstEiyo").Items.Cast(Of String)())
                daiF.Prp_SelectedValue = 2901
                fncCmb(frm, "uscChoriDaiTo").Prp_SelectedValue = 2901
                Assert.True(shoF.Visible)
                Assert.Equal({"試験二九汁", "試験二九空"}, fncTexts(shoF.cmbCom))
                shoT.Prp_SelectedValue = 2902
                Assert.True(fncCmb(frm, "uscRyoriTo").Visible)
                Assert.Contains(fncTexts(fncCmb(frm, "uscRyoriFrom").cmbCom), Function(s) s.Contains("291:試験二九汁物"))
                ' Raising the start minor to 2903 drags the end up to 2903. Since that minor has
                ' no dishes, the screen reports that none are registered.
                shoF.Prp_SelectedValue = 2903
                Assert.Equal(2903, shoT.Prp_SelectedValue)
                Assert.Contains("料理が登録されていません。", pri_msgs)
            End Sub)
    End Sub

    ''' <summary>料理一覧：料理まで絞った後で大分類を広げると、隠れた料理の範囲は条件に残らない（料理は 0～0 で全て）</summary>
    <Fact>
    Public Sub DishPrintDropsTheHiddenDishRangeWhenTheMajorWidens()
        subRun(Of frmBasePrintMasRyo)("frmPrintMasRyo",
            Sub(frm)
                Dim daiF = fncCmb(frm, "uscChoriDaiFrom")
                daiF.Prp_SelectedValue = 2901
                fncCmb(frm, "uscChoriDaiTo").Prp_SelectedValue = 2901
                fncCmb(frm, "uscChoriShoTo").Prp_SelectedValue = 2902
                Assert.NotEqual(0, CInt(fncCall(frm, "fncGetRyouriS")))
                ' Index 0 widens the major again, which must also discard the dish range chosen
                ' while narrowed.
                daiF.cmbCom.SelectedIndex = 0
                Assert.NotEqual(2901, daiF.Prp_SelectedValue)
                ' 0 to 0 is the "all dishes" range.
                Assert.Equal({0, 0}, {CInt(fncCall(frm, "fncGetRyouriS")), CInt(fncCall(frm, "fncGetRyouriE"))})
            End Sub)
    End Sub

    ''' <summary>食品一覧：食品群の範囲は 1～99、出力栄養価は様式５でだけ選べ、様式が印刷の番号を決める。一覧検索で選んだ食品が範囲に入る</summary>
    <Fact>
    Public Sub FoodListPrintOffersNutrientsForFormat5()
        subRun(Of frmBasePrintMasShnList)("frmPrintMasShnList",
            Sub(frm)
                Dim eiyo = ScreenTests.fncFind(Of uscEiyokaSel)(frm, "uscEiyoSelList")
                Dim shn = ScreenTests.fncFind(Of uscShnCodeFromTo)(frm, "uscShnCode")
                Assert.Equal({1, 99}, {shn.Prp_FromGunValue, shn.Prp_ToGunValue})
                Assert.Equal({"脂質"}, ScreenTests.fncFind(Of ListBox)(eiyo, "lstEiyo").Items.Cast(Of String)())
                Assert.False(eiyo.Enabled)
                Dim rdo = ScreenTests.fncFind(Of uscRadioGrpEx)(frm, "UscRadioGrpEx")
                ' The radio index is zero-based: index 4 is format 5, which enables the nutrient
                ' choice and sets p_ShnList5; index 5 is format 6, which disables it and sets
                ' p_ShnList6.
                rdo.Prp_BtnSelectedIdx = 4
                Assert.True(eiyo.Enabled)
                Assert.Equal(clsEnum.e_gmn_prt_no.p_ShnList5, frm.fncGetPrmkey().gmn_prt_no)
                rdo.Prp_BtnSelectedIdx = 5
                Assert.False(eiyo.Enabled)
                Assert.Equal(clsEnum.e_gmn_prt_no.p_ShnList6, frm.fncGetPrmkey().gmn_prt_no)
                ' 開始側に選んだ食品：枝番表示を True にしても枝番が入り、群が上限 99 を超える製造食品で断られた後も終了側の群は開始側より下がらない
                Dim db As New clsDbMain
                ' Group 45 gets a food with branch 'a'; group 450 holds a manufactured food whose
                ' group is above the 99 limit.
                db.fncDbExec({"DELETE FROM M_食品 WHERE 食品群 IN (45, 450)",
                              "INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 呼び名) VALUES (45, 45, 'a', '試験四五枝'), (450, 45, '', '試験四五製造')"})
                Try
                    shn.Prp_VisibleEda = True
                    subPickFrom(shn, "試験四五枝")
                    Assert.Equal({"45", "45", "a"}, {CStr(shn.Prp_FromGunValue), CStr(shn.Prp_FromCodeValue), shn.Prp_FromEdaValue})
                    subPickFrom(shn, "試験四五製造")
                    ' Picking the group-450 food produces exactly one refusal message, and the
                    ' start range stays at 45.
                    Assert.Equal(1, pri_msgs.Count)
                    shn.Prp_ToGunValue = 10
                    ' Setting the end group to 10, below the start group 45, is pushed back to 45.
                    Assert.Equal(45, shn.Prp_ToGunValue)
                Finally
                    ' subRun reloads data only when it was given SQL, so these rows are removed
                    ' here, even when an assertion fails.
                    db.fncDbExec({"DELETE FROM M_食品 WHERE 食品群 IN (45, 450)"})
                End Try
            End Sub)
    End Sub

    ''' <summary>報告：学校が並び、日付の条件は今日からの１週間（年月日）</summary>
    <Fact>
    Public Sub ReportPrintOffersSchoolsAndThisWeek()
        subRun(Of frmBasePrintHoukoku)("frmPrintHoukoku",
            Sub(frm)
                Assert.Contains("20:二十小学校", fncTexts(fncCmb(frm, "uscSchoolCmb").cmbCom))
                'ホストの派生画面が読む条件（fncGetDateS / fncGetDateE）
                Assert.Equal({Date.Today.ToString("yyyyMMdd"), Date.Today.AddDays(6).ToString("yyyyMMdd")}, {fncCall(frm, "fncGetDateS"), fncCall(frm, "fncGetDateE")})
            End Sub)
    End Sub

    ''' <summary>支払分類別：支払分類がなければ印刷実行で断られ、あれば並び、逆の範囲は断られ、正しい範囲は通る。日付は年月</summary>
    <Fact>
    Public Sub PaymentClassPrintChecksTheRange()
        ' With every payment class deleted, pressing print must stop with the not-registered
        ' message and nothing else.
        subRun(Of frmBasePrintSStkin)("frmPrintSStkin",
            Sub(frm)
                ScreenTests.fncFind(Of Button)(frm, "btnPrint").PerformClick()
                Assert.Equal({"支払分類が登録されていません。"}, pri_msgs)
            End Sub, "DELETE FROM M_支払分類")
        ' pri_msgs is an instance field shared by both runs, so it is emptied between them.
        pri_msgs.Clear()
        subRun(Of frmBasePrintSStkin)("frmPrintSStkin",
            Sub(frm)
                Dim cmb = ScreenTests.fncFind(Of uscComCmbFromTo)(frm, "uscShiharaiCmb")
                Dim lst = fncTexts(ScreenTests.fncFind(Of ComboBox)(cmb, "cmbComF"))
                Assert.Contains("試験二九主食", lst)
                Assert.Contains("試験二九副食", lst)
                ' A start of 2902 and an end of 2901 form a reversed range, which printing must
                ' refuse.
                cmb.Prp_SelectedValueF = 2902
                cmb.Prp_SelectedValueT = 2901
                ScreenTests.fncFind(Of Button)(frm, "btnPrint").PerformClick()
                Assert.Contains("範囲が正しくありません。", pri_msgs)
                cmb.Prp_SelectedValueT = 2902
                ' With the end set back to 2902, the screen's own input check passes.
                Assert.True(CBool(fncCall(frm, "fncOvrChkInputData")))
                '日付は年月だけ（来月、１～３月なら年度の年）
                Dim dtm = Date.Today.AddMonths(1).AddYears(If(Date.Today.AddMonths(1).Month <= 3, -1, 0))
                Assert.Equal(dtm.ToString("yyyyMM"), fncCall(frm, "fncGetDateS"))
                ' The day spinner is hidden because the date is year and month only.
                Assert.False(ScreenTests.fncFind(Of Control)(ScreenTests.fncFind(Of Control)(frm, "uscDateFrom"), "nudDText").Visible)
            End Sub)
    End Sub

End Class
