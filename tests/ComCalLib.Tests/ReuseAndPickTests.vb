Imports System.Windows.Forms
Imports FarPoint.Win.Spread

''' <summary>
''' 献立再利用（frmEditRcy）と施設版の個人一覧・料理選択一覧：ホストと同じく名前でモーダルに開き、主な仕事をして、返ったキーを確かめる。
''' 試験データは TestData.sql の学校 20（2020年6月の献立）・原案 2101、施設 2201 の入所者、料理 2050 試験粥
''' </summary>
Public Class ReuseAndPickTests

    ''' <summary>表示されたメッセージ（本文）</summary>
    Private ReadOnly pri_msgs As New List(Of String)

    ''' <summary>
    ''' 画面を名前でモーダルに開き、入力できるようになったら prm_sub をする。出たメッセージには先頭のボタンで答えて本文を残し、
    ''' 画面が残っていれば閉じる。返ったキーを返す
    ''' </summary>
    Private Function fncShow(Of T As Form)(ByVal prm_strName As String, ByVal prm_key As clsShard.srtPrmKey, ByVal prm_sub As Action(Of T), Optional ByVal prm_blnSisetsu As Boolean = False) As clsShard.srtPrmKey
        Dim blnDone As Boolean = False
        Dim kind = clsShard.pub_PkgInfo.pkg_shohin_kind
        '施設版の画面は施設版のホスト（商品種別 sisetsu）が開く
        If prm_blnSisetsu Then clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu
        Using tmr As New Timer With {.Interval = 200}
            AddHandler tmr.Tick,
                Sub(s, e)
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If ScreenTests.fncAnswerMsg(box, pri_msgs) Then Exit Sub
                    Next
                    Dim frm = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f.Enabled)
                    If frm Is Nothing Then Exit Sub
                    If blnDone Then frm.Close() : Exit Sub
                    blnDone = True
                    frm.BeginInvoke(New Action(Sub() prm_sub(frm)))
                End Sub
            tmr.Start()
            Try
                Call New clsCommon().subShowNextForm(New Form, prm_strName, prm_key, False, True, True, GetType(clsCommon).Assembly.GetType("ComCalLib." & prm_strName) Is Nothing)
            Finally
                clsShard.pub_PkgInfo.pkg_shohin_kind = kind
            End Try
        End Using
        Return prm_key
    End Function

    ''' <summary>一覧 prm_lst で prm_strText を含む行の prm_intCol 列をクリックする</summary>
    Private Shared Sub subClickRow(ByVal prm_lst As uscComList, ByVal prm_strText As String, ByVal prm_intCol As Integer)
        Dim intRow = Enumerable.Range(0, prm_lst.Prp_RowCnt).First(Function(r) Enumerable.Range(0, prm_lst.Prp_ColCnt).Any(Function(c) prm_lst.fncGetText(r, c) = prm_strText))
        GridTests.subClick(ScreenTests.fncFind(Of FpSpread)(prm_lst, "spdList"), intRow, prm_intCol)
    End Sub

    ''' <summary>学校 20・枝番 20 の献立画面（2020年7月）から開いた再利用の画面に、再利用先の日を入れたキー</summary>
    Private Shared Function fncRcyKey(ByVal prm_mode As clsEnum.e_kon_kind, ByVal prm_strSaki As String, Optional ByVal prm_strKonDay As String = "20200701") As clsShard.srtPrmKey
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        key.kon_day = prm_strKonDay : key.sisetu = "20" : key.eda = "20" : key.time_div = 0 : key.shokusyu_kbn = 0 : key.kon_gen_no = 2101
        key.prm_ary_key = {CInt(prm_mode), prm_strSaki}
        Return key
    End Function

    ''' <summary>予定献立の再利用：前月（2020年6月）の学校 20 の予定献立を元に、再利用先の日と元の範囲を呼び出し元へ返す</summary>
    <Fact>
    Public Sub MenuReuseHandsThePlannedSourceRangeAndTheTargetDayToTheCaller()
        Dim key = fncShow(Of frmBaseEditRcy)("frmEditRcy", fncRcyKey(clsEnum.e_kon_kind.yotei, "20300708"),
                                            Sub(f) ScreenTests.fncFind(Of Button)(f, "btnExecute").PerformClick())
        Assert.Empty(pri_msgs)
        key.prm_ary_key(1) = CInt(key.prm_ary_key(1)) '再利用元の種別（列挙値）は番号で比べる
        Assert.Equal("20300708|2|20|20200601|20200630|20", String.Join("|", key.prm_ary_key))
    End Sub

    ''' <summary>原案の再利用：原案 2101 の 2020年6月の献立番号 1～99 を元に、再利用先の番号を返す</summary>
    <Fact>
    Public Sub DraftReuseHandsTheDraftNumbersAndTheTargetNumberToTheCaller()
        Dim key = fncShow(Of frmBaseEditRcy)("frmEditRcy", fncRcyKey(clsEnum.e_kon_kind.genan, "5"),
                                            Sub(f) ScreenTests.fncFind(Of Button)(f, "btnExecute").PerformClick())
        Assert.Empty(pri_msgs)
        key.prm_ary_key(1) = CInt(key.prm_ary_key(1))
        Assert.Equal("5|1|20|1|99|202006", String.Join("|", key.prm_ary_key))
    End Sub

    ''' <summary>再利用元に献立が無い月、再利用先の日から月末まで休日だけの日では、メッセージを出して何も返さない</summary>
    <Fact>
    Public Sub MenuReuseStopsWithoutSourceMenusOrWithOnlyHolidaysLeft()
        Dim subExec As Action(Of frmBaseEditRcy) = Sub(f) ScreenTests.fncFind(Of Button)(f, "btnExecute").PerformClick()
        '2020年8月には学校 20 の献立が無い
        Dim key = fncShow("frmEditRcy", fncRcyKey(clsEnum.e_kon_kind.yotei, "20300708", "20200901"), subExec)
        Assert.Null(key.prm_ary_key)
        '2030年8月31日は土曜日
        key = fncShow("frmEditRcy", fncRcyKey(clsEnum.e_kon_kind.yotei, "20300831"), subExec)
        Assert.Null(key.prm_ary_key)
        Assert.Equal({"再利用元に献立が存在しません。", "再利用先の指定日以降は全て休日の為、再利用出来ません。" & Environment.NewLine & "再度献立日を設定して下さい。"}, pri_msgs)
    End Sub

    ''' <summary>施設版の個人一覧：施設 2201 の入所者を ID で探して選ぶと、個人コードと氏名が返る</summary>
    <Fact>
    Public Sub FacilityResidentListHandsThePickedResidentToTheCaller()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        key.sisetu = "2201"
        Dim strRows As String = ""
        key = fncShow(Of frmHListSelKojin)("frmHListSelKojin", key,
                                           Sub(f)
                                               Dim lst = ScreenTests.fncFind(Of uscComList)(f, "spdList")
                                               strRows = String.Join(",", Enumerable.Range(0, lst.Prp_RowCnt).Select(Function(r) lst.fncGetText(r, 2)))
                                               ScreenTests.fncFind(Of Control)(f, "txtSerchText").Text = "ID2202"
                                               subClickRow(lst, "試験花子", 2)
                                           End Sub, True)
        Assert.Equal("試験一郎,試験花子", strRows)
        Assert.True(key.selected)
        Assert.Equal({"2202", "試験花子", "2201"}, {key.select_inf(0), CStr(key.prm_ary_key(0)), key.sisetu})
    End Sub

    ''' <summary>施設版の料理選択一覧：全ての調理形態から「粥」で探した料理 2050 試験粥を選ぶと、その料理のキーが返る</summary>
    <Fact>
    Public Sub FacilityDishListHandsThePickedDishToTheCaller()
        Dim key As clsShard.srtPrmKey = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
        key.sisetu = "2201" : key.shokusyu_kbn = 2201
        key = fncShow(Of frmHListSelRyo)("frmHListSelRyo", key,
                                         Sub(f)
                                             ScreenTests.fncFind(Of CheckBox)(f, "chkSerchAll").Checked = True
                                             ScreenTests.fncFind(Of Control)(f, "txtSerchText").Text = "粥"
                                             subClickRow(ScreenTests.fncFind(Of uscComList)(f, "spdListRyo"), "試験粥", 7)
                                         End Sub, True)
        Assert.True(key.selected)
        Assert.Equal("2050|1|0|0|2050", String.Join("|", key.select_inf.Take(5)))
        Assert.Equal("試験粥", key.ryori.name)
    End Sub

End Class
