' Builds a printed list of each person's meals for one facility over a range of menu dates,
' grouped by menu date and meal time slot. subSetCondition stores the conditions in pro_srtCdtn,
' and the overridden hooks then use them. fncOvrInitBefore must run before fncOvrGetDataTable,
' because it allocates pri_TimeKbnCnt, which the data step indexes. fncOvrGetDataTable queries
' every person in the facility, then each person's meal rows for each selected slot, counts rows
' per date and slot into pri_KensuSave, and returns them sorted. subOvrDataSet walks that sorted
' table, opening one page block per date and slot, sized from pri_KensuSave, and draws the
' separator and page lines. The pri_OutFlg_* flags, shared with subSetShnINfo, make the diet,
' building and room names print only when they change.
Imports AdvanceSoftware.VBReport7
Imports FarPoint.Win.Spread
Imports System.Reflection

''' <summary>
''' Holds state across one print run: conditions, time-slot names, per-slot counters and per-date
''' counters, all filled by the methods below and read later by subOvrDataSet.
''' </summary>
Public Class clsHShokusyuKanjaList
    Inherits clsBasePrint

#Region "プロパティ"
    ''' <summary>
    ''' 印刷関連処理クラス
    ''' </summary>
    ''' <remarks></remarks>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>給食フラグ　あり</summary>
    Private Const pri_KyusyokuFlg_Ari As Integer = 1
    ''' <summary>給食フラグ　なし</summary>
    Private Const pri_KyusyokuFlg_Nashi As Integer = 0
    ''' <summary>時間区分名称</summary>
    Private pri_TimeKbnNm() As String
    ''' <summary>時間区分毎の件数</summary>
    Private pri_TimeKbnCnt() As Integer
    ''' <summary>献立日毎の時間区分別件数</summary>
    Private pri_KensuSave As New Dictionary(Of String, Integer())
    ''' <summary>時間区分の最大値</summary>
    Private Const pri_TimeKbnMax As Integer = 7
    ''' <summary>食種出力フラグ</summary>
    Private pri_OutFlg_Shokushu As Boolean
    ''' <summary>棟出力フラグ</summary>
    Private pri_OutFlg_Tou As Boolean
    ''' <summary>部屋出力フラグ</summary>
    Private pri_OutFlg_Heya As Boolean
    ''' <summary>印刷条件</summary>
    Protected pro_srtCdtn As srtCdtn
#End Region

#Region "印刷用構造体宣言"
    ''' <summary>
    ''' 条件値取得構造体
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        ''' <summary>施設</summary>
        Dim srtShisetsu As CdtnSub_No
        ''' <summary>食種</summary>
        Dim srtShokushu As CdtnSub_No
        ''' <summary>献立(枝)</summary>
        Dim srtEda As CdtnSub_No
        ''' <summary>日付</summary>
        Dim srtDate As CdtnSub_RangeDt
        ''' <summary>時間区分</summary>
        Dim intTimeKbn() As Integer
        '24.05.10_2370①　_介助連絡
        Dim ePrintKind As clsEnum.e_print_kind  '印刷区分（1=印刷　2=CSV　3=PDF)
    End Structure
#End Region

#Region "列挙体宣言"
    ''' <summary>
    ''' 列挙体：ヘッダー関連項目
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_header_col
        '上から２段目に印字
        ''' <summary>タイトル</summary>
        title = 5
        ''' <summary>施設</summary>
        shisetsu = 1
        ''' <summary>年月</summary>
        date_YM = 1
        ''' <summary>献立名</summary>
        selmenu = 2
        ''' <summary>時間区分</summary>
        timekbn = 4
        '上から１段目に印字
        ''' <summary>帳票吊り下げ文字位置</summary>
        print_date = 9
        ''' <summary>帳票吊り下げ文字桁</summary>
        ouin = 9
        ''' <summary>帳票吊り下げ文字からずらす値</summary>
        ouin_offx = 0
    End Enum


    ''' <summary>
    ''' The item area starts at sheet row 6 and holds 40 rows per page. col_max 9 matches the nine
    ''' columns that subSetShnINfo writes for each row.
    ''' </summary>
    Protected Enum c_list
        ''' <summary>印字開始行　ヘッダー</summary>
        row_start_header = 2
        ''' <summary>印字開始行　アイテム部</summary>
        row_start_item = 6
        ''' <summary>１ページ最大行数</summary>
        row_max = 40
        ''' <summary>
        ''' The page ruling in subOvrDataSet uses this value.
        ''' </summary>
        row_max_All = 45
        ''' <summary>１ページ最大桁数</summary>
        col_max = 9
        ''' <summary>１頁目印字開始桁</summary>
        col_start_pos = 1
    End Enum
#End Region


#Region "クラス宣言"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">呼出元親フォーム</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first so the form is wired before the helper is created;
        ' clsHPrintFunc receives this instance.
        MyBase.New(prm_form)

        'クラスを実体化
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub
#End Region

#Region "印刷条件の設定"
    ''' <summary>
    ''' 伝票印刷時の印刷条件の設定
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String,
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String,
                               ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String,
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String,
                               ByVal prm_intTimeKbn() As Integer,
                               ByVal prm_ePrintKind As clsEnum.e_print_kind)

        'メンバー変数に格納
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo       '施設番号
        ' Each name is kept only for the header; the numbers drive the queries in
        ' fncOvrGetDataTable and fncGetKojinData.
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm       '施設名
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo       '食種区分
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm       '食種区分名称
        ' The branch number is always added to the per-person query, so 0 matches only rows with
        ' branch 0 rather than acting as "all".
        pro_srtCdtn.srtEda.intNo = prm_intSelNo                 '献立枝番
        pro_srtCdtn.srtEda.strNm = prm_strSelNm                 '献立枝番名称
        ' Both dates go into a BETWEEN in fncGetKojinData, so they must sort as text, in the same
        ' form as the stored menu dates.
        pro_srtCdtn.srtDate.strS = prm_strDateS                 '開始献立日
        pro_srtCdtn.srtDate.strE = prm_strDateE                 '終了献立日
        ' The array is stored by reference, not copied. Its values are used as indexes into
        ' pri_TimeKbnCnt and pri_TimeKbnNm, so each one must lie between 0 and 7.
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn                 '時間帯
        ' subOvrDataSet reads this to pick the preview or the non-preview row arithmetic for the
        ' double page lines.
        pro_srtCdtn.ePrintKind = prm_ePrintKind
    End Sub
#End Region

#Region "オーバーライドメソッド"
    ''' <summary>
    ''' 各帳票印刷前処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Sets the item start row, loads the slot names and resets the counters before any data is
        ' read. Exceptions are wrapped in clsShard.ThrowException with this method's name added to
        ' the route.
        Try
            '印字開始行
            subSetRowStart(c_list.row_start_item)

            '時間区分略称を取得
            subGetTimeKbn()

            '出力フラグ初期値を設定
            pri_OutFlg_Tou = True
            ' The building and room flags start True so the first printed row shows both names.
            ' The diet-type flag is set by the diet-type change test in subOvrDataSet.
            pri_OutFlg_Heya = True

            'index0-7:不明、朝、昼、夕、補食、介食、おやつ、外食
            ReDim pri_TimeKbnCnt(pri_TimeKbnMax)


            ' Returning True lets the print run continue.
            Return True

        Catch ex As clsShard.ThrowException
            ' An exception already in the shared type only gains this method on its route and is
            ' rethrown unchanged.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped so callers always see clsShard.ThrowException, with
            ' the original kept as the inner exception.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' 印刷用に取得するDataTableの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' Produces one row per person, date and selected slot, with the display columns, and
        ' counts rows per slot and per date as it goes.
        Try
            ' If no person matches, this table is returned with no columns and no rows.
            Dim dtWork As New DataTable
            'countaddtime献立設定に対応するための追加　2024.04.18　ここから

            ''施設グループもとに施設設定を取得する
            Dim intJyutyuuShisetuGrp As Integer = pro_clsCom.fncGetSisetuNoHattyuGrp(pro_srtCdtn.srtShisetsu.intNo)


            'countaddtime献立の設定

            '日付型変数、大中小区分の設定は全てNo.0に格納する
            pro_clsCom.subSetDayWkKojinTbl(intJyutyuuShisetuGrp, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE,
                                           False, False, False)


            '本日日付
            Dim strHedDateYm As String = Now.ToString("yyyyMMdd")
            ' The WHERE text is built against today's date, not the requested range; the range is
            ' applied later, per person, in fncGetKojinData.
            Dim strWhere As String = ""

            '施設設定からSQL文のWHERE句を作成する
            strWhere = fncGetSqlWhere(pro_srtCdtn.srtShisetsu.intNo,
                                                  strHedDateYm, True, True, pro_srtCdtn.intTimeKbn, pro_srtCdtn.srtEda.intNo)

            'SQL文作成
            Dim clsSq As New clsDbSqlKojin
            ' Both optional kinds are passed as True, so the processing-kind filter becomes IN
            ' (3,2,4).
            Dim strSql As String = clsSq.fncGetSqlString(clsEnum.e_data_kind.j_kjn25, "", strWhere, "", "")

            ' Everything from the generated ORDER clause onward is replaced with a sort by
            ' building, room, reading and code. The generated SQL must contain "ORDER"; if it does
            ' not, IndexOf gives -1 and Substring throws, and the catch below wraps that.
            Dim stchk As Integer = strSql.IndexOf("ORDER")
            ' The length stchk - 1 also drops the single character just before ORDER, which is
            ' normally the separating space.
            Dim sql1 As String = strSql.Substring(0, stchk - 1)
            sql1 += "ORDER BY JR.棟番号, JR.部屋番号, JJ.フリガナ, JJ.個人コード"
            'ＳＱＬ文をもとに施設設定に登録している入居者を取得する
            Dim dtAll As New DataTable
            ' Each row identifies one person; its 施設番号 and 個人情報_個人コード drive the per-person query
            ' below.
            dtAll = pro_clsDb.fncGetQueryData(sql1)
            ' The columns are added only when someone is found, so an empty result has no schema.
            If (dtAll.Rows.Count > 0) Then
                'ワークテーブルにカラムを設定
                dtWork.Columns.Add("献立日", GetType(String))              '開始献立日
                dtWork.Columns.Add("時間区分", GetType(Integer))            '時間区分
                dtWork.Columns.Add("食種表示順", GetType(Integer))
                dtWork.Columns.Add("食種区分", GetType(Integer))            '食種区分
                dtWork.Columns.Add("棟番号", GetType(Integer))
                dtWork.Columns.Add("部屋番号", GetType(Integer))

                ' The person's code, name and reading come from the person list; every other
                ' column comes from the per-slot meal row.
                dtWork.Columns.Add("個人情報_個人コード", GetType(Integer))                '個人情報_個人コード
                dtWork.Columns.Add("棟名", GetType(String))                      '棟名
                dtWork.Columns.Add("部屋名", GetType(String))                     '部屋名
                dtWork.Columns.Add("氏名", GetType(String))                     '氏名
                dtWork.Columns.Add("フリガナ", GetType(String))                      'フリガナ
                dtWork.Columns.Add("食種名", GetType(String))               '食種名
                dtWork.Columns.Add("主食料理名", GetType(String))               '主食料理名
                dtWork.Columns.Add("主食特記事項", GetType(String))               '主食特記事項

                dtWork.Columns.Add("特記事項1", GetType(String))             '特記事項1
                dtWork.Columns.Add("特記事項2", GetType(String))             '特記事項2
                dtWork.Columns.Add("特記事項3", GetType(String))             '特記事項3
                dtWork.Columns.Add("特記事項4", GetType(String))             '特記事項4
                dtWork.Columns.Add("特記事項5", GetType(String))             '特記事項5
                dtWork.Columns.Add("特記事項6", GetType(String))             '特記事項6
                dtWork.Columns.Add("アレルギー項目1", GetType(String))             'アレルギー項目1
                dtWork.Columns.Add("アレルギー項目2", GetType(String))             'アレルギー項目2
                dtWork.Columns.Add("アレルギー項目3", GetType(String))             'アレルギー項目3
                dtWork.Columns.Add("アレルギー項目4", GetType(String))             'アレルギー項目4
                dtWork.Columns.Add("アレルギー項目5", GetType(String))             'アレルギー項目5
                dtWork.Columns.Add("アレルギー項目6", GetType(String))             'アレルギー項目6


                ' The outer loop runs over the selected slots and the inner loop over people. That
                ' makes slots × people queries, for example 3 slots × 50 people gives 150 calls to
                ' fncGetKojinData.
                For intCount As Integer = 0 To pro_srtCdtn.intTimeKbn.Length - 1 Step 1
                    ' Zeroing here starts this slot's running count fresh before its people are
                    ' read.
                    pri_TimeKbnCnt(pro_srtCdtn.intTimeKbn(intCount)) = 0
                    'dtAllの情報から個人データを取得するためのSQL文を作成し、データを取得する
                    For intCount1 As Integer = 0 To dtAll.Rows.Count - 1 Step 1
                        ' The result may hold several rows, one per menu date in the range on
                        ' which this person has a meal in this slot.
                        Dim dtKojin As New DataTable
                        dtKojin = fncGetKojinData(dtAll.Rows(intCount1)("施設番号"),
                                                  dtAll.Rows(intCount1)("個人情報_個人コード"),
                                                  pro_srtCdtn.srtDate.strS,
                                                  pro_srtCdtn.srtDate.strE,
                                                  pro_srtCdtn.intTimeKbn(intCount),
                                                  pro_srtCdtn.srtShokushu.intNo,
                                                  pro_srtCdtn.srtEda.intNo)
                        ' Each meal row becomes one output row; a person with no meal in the slot
                        ' adds nothing.
                        For Count As Integer = 0 To dtKojin.Rows.Count - 1
                            '名寄せをして患者さんを出力する
                            '特記事項を取得する
                            Dim newRow As DataRow = dtWork.NewRow()
                            newRow("献立日") = dtKojin.Rows(Count)("献立日")
                            newRow("時間区分") = CInt(dtKojin.Rows(Count)("時間区分"))
                            newRow("食種表示順") = CInt(dtKojin.Rows(Count)("食種表示順"))
                            newRow("食種区分") = CInt(dtKojin.Rows(Count)("食種区分"))
                            newRow("棟番号") = CInt(dtKojin.Rows(Count)("棟番号"))
                            newRow("部屋番号") = CInt(dtKojin.Rows(Count)("部屋番号"))

                            ' CInt fails on a DBNull code, and the catch wraps that failure.
                            newRow("個人情報_個人コード") = CInt(dtAll.Rows(intCount1)("個人情報_個人コード"))
                            newRow("氏名") = dtAll.Rows(intCount1)("氏名")
                            newRow("フリガナ") = dtAll.Rows(intCount1)("フリガナ")
                            newRow("食種名") = dtKojin.Rows(Count)("食種名")
                            newRow("主食料理名") = dtKojin.Rows(Count)("主食料理名")
                            newRow("主食特記事項") = dtKojin.Rows(Count)("主食特記事項")

                            newRow("特記事項1") = dtKojin.Rows(Count)("特記事項1")
                            newRow("特記事項2") = dtKojin.Rows(Count)("特記事項2")
                            newRow("特記事項3") = dtKojin.Rows(Count)("特記事項3")
                            newRow("特記事項4") = dtKojin.Rows(Count)("特記事項4")
                            newRow("特記事項5") = dtKojin.Rows(Count)("特記事項5")
                            newRow("特記事項6") = dtKojin.Rows(Count)("特記事項6")

                            newRow("アレルギー項目1") = dtKojin.Rows(Count)("アレルギー項目1")
                            newRow("アレルギー項目2") = dtKojin.Rows(Count)("アレルギー項目2")
                            newRow("アレルギー項目3") = dtKojin.Rows(Count)("アレルギー項目3")
                            newRow("アレルギー項目4") = dtKojin.Rows(Count)("アレルギー項目4")
                            newRow("アレルギー項目5") = dtKojin.Rows(Count)("アレルギー項目5")
                            newRow("アレルギー項目6") = dtKojin.Rows(Count)("アレルギー項目6")
                            ' The building and room names come from the meal row rather than the
                            ' person row.
                            newRow("棟名") = dtKojin.Rows(Count)("棟名")
                            newRow("部屋名") = dtKojin.Rows(Count)("部屋名")

                            '行を追加
                            dtWork.Rows.Add(newRow)
                            'FROM～TOまでの時間毎の食数を表すため

                            pri_TimeKbnCnt(pro_srtCdtn.intTimeKbn(intCount)) += 1
                            ' TryGetValue overwrites this empty array when the date is found.
                            ' Because arrays are reference types, incrementing the returned array
                            ' updates the stored entry directly; the reassignment on the next line
                            ' keeps the same reference.
                            Dim tmpKensuArr() As Integer = New Integer() {}
                            ' pri_KensuSave maps each menu date to an 8-slot row-count array.
                            ' subOvrDataSet reads entry (date)(slot) to size that page block.
                            If pri_KensuSave.TryGetValue(dtKojin.Rows(Count)("献立日"), tmpKensuArr) Then
                                '既にデータが設定されていた場合は加算
                                tmpKensuArr(pro_srtCdtn.intTimeKbn(intCount)) += 1
                                pri_KensuSave(dtKojin.Rows(Count)("献立日")) = tmpKensuArr
                            Else
                                ' For a date seen for the first time, the current slot's running
                                ' counter is set to 1 before the array is copied.
                                pri_TimeKbnCnt(pro_srtCdtn.intTimeKbn(intCount)) = 1
                                ' Clone stores a separate copy, so later changes to pri_TimeKbnCnt
                                ' do not alter this date's entry. Slots other than the current one
                                ' take whatever values pri_TimeKbnCnt held at that moment.
                                pri_KensuSave(dtKojin.Rows(Count)("献立日")) = pri_TimeKbnCnt.Clone
                            End If
                        Next

                    Next
                Next

                'countaddtime献立設定に対応するための追加　2024.04.18　ここまで
                '名寄せを行う
                '棟番号→部屋番号
                Dim getdt As DataTable = dtWork.Copy()
                ' The sort works on a copy so dtWork can be cleared and refilled in sorted order
                ' from the view.
                Dim view As DataView = New DataView(getdt)
                ' Date and slot come first because subOvrDataSet opens a new page block whenever
                ' either changes. Display order, building and room come next so the
                ' name-suppression flags see runs of equal values.
                Dim sortstr = "献立日, 時間区分, 食種表示順, 棟番号, 部屋番号, フリガナ, 個人情報_個人コード"
                ' Diet-type display order sorts before building and room, so each diet type forms
                ' one block inside a date and slot.
                view.Sort = sortstr

                'ワークテーブルクリア
                dtWork.Clear()
                'ソート済みビュー"view"からデータを取り出す 
                For Each rowView As DataRowView In view
                    ' ImportRow copies each row with its values into the cleared table, keeping
                    ' the view's order.
                    dtWork.ImportRow(rowView.Row)
                Next
            End If

            ' The returned table is passed to subOvrDataSet as prm_dt.
            Return dtWork

        Catch ex As clsShard.ThrowException
            ' Same wrapping rule as in fncOvrInitBefore.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' ＳＱＬ文のＷＨＥＲＥ句取得
    ''' </summary>
    ''' <param name="prm_sisetu">施設番号</param>
    ''' <param name="prm_date">献立日</param>
    ''' <param name="prm_taisyo_komi">処理種別2を含める</param>
    ''' <param name="prm_spot_komi">処理種別4を含める</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_KonEda">献立枝番</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetSqlWhere(ByVal prm_sisetu As Integer, ByVal prm_date As String _
                                        , ByVal prm_taisyo_komi As Boolean, ByVal prm_spot_komi As Boolean, ByVal prm_time_kbn() As Integer _
                                        , ByVal prm_KonEda As Integer, Optional ByVal prm_tou As Integer = 0 _
                                        , Optional ByVal prm_heya As Integer = 0 _
                                        , Optional ByVal prm_KojinCd As Integer = 0 _
                                        , Optional ByVal prm_rireki_ari As Boolean = True) As String
        ' clsComDB is created here but nothing below reads it.
        Dim clsComDB As New clsDbMain
        ' tmp collects the processing kinds as a comma list: 3 always, then 2 and 4 when their
        ' flags are True.
        Dim tmp As String                   '処理種別
        ' tmp1 joins the slot numbers with no separator, for example {1,3} gives "13".
        Dim tmp1 As String                  '時間区分(連結)
        ' strTimeKbn is the same slots as a comma list for IN, for example {1,3} gives "1,3".
        Dim strTimeKbn As String            '時間区分(カンマ区切り)
        Dim strChk As String
        Dim intTimeCnt As Integer
        Dim intShoriKbn As Integer          '処理種別

        Dim strWhere As String = String.Empty
        ' Every clause after this one is joined with AND, so the facility number always applies.
        strWhere = String.Format("M_個人情報.施設番号 = {0} ", prm_sisetu)    '施設固定

        '棟番号
        If prm_tou > 0 Then
            ' A value of 0 or less leaves the building unfiltered; the room and person code below
            ' work the same way.
            strWhere += String.Format(" AND M_個人履歴.棟番号 = {0} ", prm_tou)
        End If

        '部屋番号
        If prm_heya > 0 Then
            strWhere += String.Format(" AND M_個人履歴.部屋番号 = {0} ", prm_heya)
        End If

        '個人コード
        If prm_KojinCd > 0 Then
            strWhere += String.Format(" AND M_個人情報.個人コード= {0} ", prm_KojinCd)
        End If

        '処理種別
        intShoriKbn = 3
        ' Example: with both flags True, tmp becomes "3", then "3,2", then "3,2,4".
        tmp = intShoriKbn.ToString
        If prm_taisyo_komi Then
            intShoriKbn = 2
            tmp = tmp & "," & intShoriKbn.ToString
        End If
        If prm_spot_komi Then
            intShoriKbn = 4
            tmp = tmp & "," & intShoriKbn.ToString
        End If
        strWhere += String.Format(" AND M_個人処理区分.処理種別 IN ({0}) ", tmp)

        '履歴あり
        If prm_rireki_ari Then
            ' Requiring a non-null history facility number keeps only people who have a history
            ' row.
            strWhere += " AND M_個人履歴.施設番号 IS NOT NULL "
        End If

        '時間区分
        strChk = String.Empty
        strTimeKbn = String.Empty
        tmp1 = String.Empty
        ' Slots are joined in the order given; an empty array leaves both strings empty and
        ' produces an empty IN () list.
        For intTimeCnt = 0 To prm_time_kbn.Length - 1
            ' IIf evaluates both branches and returns Object; & converts the result to text, so
            ' the first slot needs no CStr.
            strTimeKbn = strTimeKbn & IIf(intTimeCnt = 0, prm_time_kbn(intTimeCnt), "," & CStr(prm_time_kbn(intTimeCnt)))
            tmp1 += CStr(prm_time_kbn(intTimeCnt))
        Next

        ' A tab separates the person filter above from a second condition block on the change
        ' date, slot and processing kind.
        strWhere += vbTab
        strWhere = strWhere & String.Format("施設番号={0} ", prm_sisetu) & Environment.NewLine
        strWhere += "AND ("
        ' This compares the change date with the slot digit appended as text. Example: for slots
        ' {1,3} the limit is today's yyyyMMdd followed by "13", and a row whose date-plus-slot is
        ' at or below that limit matches when its kind is 2 or 3.
        strWhere += String.Format("(変更日+CAST(時間区分 AS NVARCHAR(1))<='{0}{1}' AND 処理種別 IN (2,3)) ", prm_date, tmp1)
        strWhere += String.Format("OR (変更日='{0}'", prm_date)
        ' The second branch matches changes made exactly on that date in one of the chosen slots.
        ' Its kinds are 3,4 when the spot flag is True, otherwise 2,3.
        strWhere += String.Format(" AND 時間区分 IN ({0}) AND 処理種別 IN ({1}))", strTimeKbn, If(prm_spot_komi, "3,4", "2,3"))
        strWhere += ")"

        ' The result is one string containing a tab and a line break, passed as the WHERE argument
        ' to clsDbSqlKojin.fncGetSqlString.
        Return strWhere
    End Function
    ''' <summary>
    ''' 印刷処理　帳票ヘッダ用
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        ' The header uses two sheet rows: row 1 for the hanging text and rows 2 and 3 for the
        ' title, facility, menu name and print date.
        Try
            ' Row 2 holds the title and facility; the hanging text goes one row above it.
            Dim intRow As Integer = 2

            'タイトル
            subHeadItemSetTitle(c_header_col.title, intRow)

            '吊り下げ文字
            subHeadItemSetOuin_S(c_header_col.ouin, intRow - 1)

            '施設
            subHeadItemSetItem(c_header_col.shisetsu, intRow, pro_srtCdtn.srtShisetsu.strNm)

            ' Row 3 holds the menu branch name and the print date.
            intRow += 1
            '献立(枝)
            subHeadItemSetItem(c_header_col.selmenu, intRow, pro_srtCdtn.srtEda.strNm, False)

            ' The print date uses column ouin, which has the same value (9) as print_date, so it
            ' sits under the hanging text.
            subHeadItemSetPrintDate(c_header_col.ouin, intRow)

        Catch ex As clsShard.ThrowException
            ' Same wrapping rule as the other overrides.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub


    ''' <summary>
    ''' 印刷処理　データアイテム用
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' Printed rows are grouped by date and slot. Each group starts with subPageFormat and the
        ' date and slot captions on row 3, and each group except the first is preceded by
        ' subNewPage.
        Dim lngCount As Long                            '加算カウント
        ' intNumR indexes prm_dt, which must already be sorted as fncOvrGetDataTable returns it.
        Dim intNumR As Integer                          'ｉ
        Dim strDateYmd As String                        '各献立日
        Dim strWdateYmd As String                       '日付比較用
        Dim intDispYmd As Integer                       '前印字した年月日を比較して表示するかを決める
        Dim intTimeKbn As Integer
        Dim intPrintKensu As Integer

        Dim intShokushuKbn As Integer                   '食種区分
        ' Despite its name, strTimeName holds the building name of the current row.
        Dim strTimeName As String                       '棟名
        ' Despite its name, strShokushuName holds the room name of the current row.
        Dim strShokushuName As String                   '部屋名
        Dim intTimeKbn_Befor As Integer
        Dim strColTou_befor As String
        Dim strColHeya_befor As String
        Dim intShokushuKbn_Befor As Integer
        Dim intShokujiCount As Integer
        ' Rows printed in the current date-and-slot group; it drives the page-line arithmetic when
        ' the group ends.
        Dim intPrntRowCnt As Integer
        Dim intRowstart As Integer

        ' pagebuf counts the 40-row pages in a group, minus one, which is the number of double
        ' lines needed between pages.
        Dim pagebuf As Double
        Dim nmod As Double
        Dim pagebuf_tot As Double
        Dim nmod_tot As Double
        Dim nTotal As Integer
        Dim intForTo As Integer
        Dim intForTo_tot As Integer

        Try
            lngCount = 0
            intShokushuKbn = 0
            intShokushuKbn_Befor = 0
            strTimeName = String.Empty
            strColTou_befor = String.Empty
            strShokushuName = String.Empty
            strColHeya_befor = String.Empty
            strDateYmd = String.Empty
            strWdateYmd = String.Empty
            intTimeKbn = 0
            intTimeKbn_Befor = 0
            intShokujiCount = 0
            intPrntRowCnt = 0
            ' intDispYmd, lngCount and intPrintKensu are set here and not read again below.
            intDispYmd = -1
            intPrintKensu = 0
            ' Captured once; the separator tests compare pro_intRowCnt, which subSetShnINfo
            ' advances, against this start row.
            intRowstart = fncGetRowStart()
            nTotal = 0

            ' These repeat the resets above; all "previous" trackers start empty so the first row
            ' always opens a group.
            strWdateYmd = ""
            intTimeKbn_Befor = 0
            intShokushuKbn = 0
            strColTou_befor = ""
            strColHeya_befor = ""
            intShokujiCount = 0
            intPrntRowCnt = 0

            ' Rows are processed in order; a False from the progress bar ends the method early
            ' without the final page lines.
            For intNumR = 0 To prm_dt.Rows.Count - 1 Step 1


                '献立日時 + 時間区分で初めて参照になっていた場合にページ全体を罫線で閉じる必要がある
                strDateYmd = prm_dt.Rows(intNumR)("献立日")
                intTimeKbn = prm_dt.Rows(intNumR)("時間区分")
                intShokushuKbn = prm_dt.Rows(intNumR)("食種区分")
                strTimeName = prm_dt.Rows(intNumR)("棟名").ToString
                strShokushuName = prm_dt.Rows(intNumR)("部屋名").ToString
                ' A new group starts when either the date or the slot differs from the previous
                ' row.
                If strDateYmd <> strWdateYmd Or intTimeKbn <> intTimeKbn_Befor Then

                    ' Both trackers are empty only before the first row, so the closing work below
                    ' is skipped for the first group.
                    If strWdateYmd <> "" Or intTimeKbn_Befor > 0 Then

                        ' Only a date and time group of 40 rows or more gets page ruling here.
                        If intPrntRowCnt \ c_list.row_max >= 1 Then
                            '印刷全体行数が40行を超える場合の最終ページの罫線をつけるように設定する
                            pagebuf = (intPrntRowCnt \ c_list.row_max)
                            ' Example: 95 rows gives pagebuf 2 and nmod 15, so pagebuf becomes 3
                            ' and then 2 after the next steps.
                            nmod = intPrntRowCnt Mod c_list.row_max
                            If nmod > 0 Then
                                pagebuf += 1
                            End If
                            ' One less than the page count, because a double line goes after each
                            ' full page but not after the last one.
                            pagebuf = pagebuf - 1
                            ' Continuing the example: 2 × 40 + 1 = 81, which is the first row of
                            ' the last page in the group. An exact 80 rows gives pagebuf 1 and row
                            ' 41.
                            intPrntRowCnt = CInt(pagebuf * c_list.row_max) + 1
                            ' subNewPageLine receives 5, col_max 9, row_max 40 and the computed
                            ' row 81 from the example.
                            subNewPageLine(5, c_list.col_max, c_list.row_max, intPrntRowCnt)
                            ' In the 95-row example this loop runs twice.
                            For intForTo = 1 To pagebuf
                                '罫線
                                If pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview Then
                                    '画面プレビューの場合
                                    nTotal = intForTo * (c_list.row_max_All)
                                Else
                                    ' The non-preview row is 45 for the first page and 40 more for
                                    ' each later one: 45, 85. Preview steps by 45 each time
                                    ' instead: 45, 90.
                                    nTotal = c_list.row_max_All + (c_list.row_max * (intForTo - 1))
                                End If

                                ' A double line is drawn across all nine columns under the
                                ' computed row.
                                subSetLineBottom(c_list.col_start_pos, c_list.col_max, nTotal, BorderStyle.DoubleHorizontal)

                            Next

                        End If
                        ' Starts the new group on a fresh page. Resetting every tracker below
                        ' makes the diet-type, building and room tests fire on the group's first
                        ' row, so its names print.
                        subNewPage()
                        strWdateYmd = ""
                        intTimeKbn_Befor = 0
                        intShokushuKbn_Befor = 0
                        strColTou_befor = ""
                        strColHeya_befor = ""
                        intShokujiCount = 0
                        intPrntRowCnt = 0
                    End If

                    ' Sizes the sheet block for this group from the per-date slot count gathered
                    ' in fncOvrGetDataTable. Every date in prm_dt has an entry, so the lookup
                    ' finds a key.
                    subPageFormat(pri_KensuSave(strDateYmd)(intTimeKbn))    'pagesetup_1シートの初期化
                    '献立日は名寄せされている関係上、日付と食種のブレイクは必要
                    subDataItemSet(c_list.col_start_pos, 3, String.Format("{0}{1}", pro_clsDate.fncGetYmdJp(strDateYmd, False, True), pro_clsDate.fncGetYoubiName(strDateYmd, clsEnum.e_week_fmt.kakko)))
                    '時間区分
                    subDataItemSet(c_header_col.timekbn, 3, pri_TimeKbnNm(intTimeKbn))
                End If
                'countaddtime献立は食種を戻さない
                If intShokushuKbn <> intShokushuKbn_Befor Then
                    ' tmpb is 0, so no line is drawn, when the current row is at or before the
                    ' item start or when the rows printed since the start have reached this slot's
                    ' count in pri_TimeKbnCnt. Otherwise it is 1, and a line goes under the
                    ' previous row.
                    Dim tmpb As Integer = If(pro_intRowCnt - intRowstart >= pri_TimeKbnCnt(intTimeKbn) OrElse pro_intRowCnt <= intRowstart, 0, 1)
                    If tmpb Then

                        ' A diet-type change draws its line from column 1, covering the widest
                        ' span. Building and room changes below start at columns 2 and 3, so an
                        ' outer change also visually closes the inner columns.
                        subSetLineBottom(c_list.col_start_pos, c_list.col_max, pro_intRowCnt - 1, BorderStyle.SingleHorizontal)
                    End If
                    '食種区分が変わった時は罫線を引く
                    pri_OutFlg_Shokushu = True
                End If
                If strTimeName <> strColTou_befor Then
                    ' Same line test as the diet-type change, applied to the building name.
                    Dim tmpb As Integer = If(pro_intRowCnt - intRowstart >= pri_TimeKbnCnt(intTimeKbn) OrElse pro_intRowCnt <= intRowstart, 0, 1)
                    If tmpb Then

                        subSetLineBottom(c_list.col_start_pos + 1, c_list.col_max, pro_intRowCnt - 1, BorderStyle.SingleHorizontal)
                    End If
                    ' A building change prints the building name on this row.
                    pri_OutFlg_Tou = True
                    '棟が変わったときに罫線を引く
                End If
                ' A room change is detected by room name, not room number, so two rooms with the
                ' same name in a row count as one.
                If strShokushuName <> strColHeya_befor Then
                    Dim tmpb As Integer = If(pro_intRowCnt - intRowstart >= pri_TimeKbnCnt(intTimeKbn) OrElse pro_intRowCnt <= intRowstart, 0, 1)
                    If tmpb Then

                        subSetLineBottom(c_list.col_start_pos + 2, c_list.col_max, pro_intRowCnt - 1, BorderStyle.SingleHorizontal)
                    End If
                    ' A room change prints the room name on this row.
                    pri_OutFlg_Heya = True
                    '部屋が変わったときに罫線を引く
                End If

                '食種行の設定
                subSetShnINfo(prm_dt.Rows(intNumR), intTimeKbn)

                ' intShokujiCount counts rows since the last 40-row boundary or the last group
                ' start.
                intShokujiCount = intShokujiCount + 1

                ' At every 40th row all three names are forced to print again on the next row, so
                ' each new page repeats them.
                If intShokujiCount = 40 Then
                    pri_OutFlg_Shokushu = True
                    pri_OutFlg_Tou = True
                    pri_OutFlg_Heya = True
                    intShokujiCount = 0
                End If

                ' The trackers are updated after printing so the next row compares against this
                ' one.
                intPrntRowCnt = intPrntRowCnt + 1
                strWdateYmd = strDateYmd
                intTimeKbn_Befor = intTimeKbn
                intShokushuKbn_Befor = intShokushuKbn
                strColTou_befor = strTimeName
                strColHeya_befor = strShokushuName
                If fncPrgrsBarCountUp() = False Then                                                                '進捗状況を＋１する(Return Falseが来たら中断)
                    Exit Sub
                End If

            Next
            ' The last group is closed here with the same page-line arithmetic as at a group
            ' change, since the loop ends without another break.
            If intPrntRowCnt \ c_list.row_max >= 1 Then
                '印刷全体行数が40行を超える場合の最終ページの罫線をつけるように設定する
                pagebuf_tot = (intPrntRowCnt \ c_list.row_max)
                nmod_tot = intPrntRowCnt Mod c_list.row_max
                If nmod_tot > 0 Then
                    pagebuf_tot += 1
                End If
                pagebuf_tot = pagebuf_tot - 1
                ' Example: 40 rows gives pagebuf_tot 0, so the loop below draws no double line,
                ' and subNewPageLine gets row 1.
                intPrntRowCnt = CInt(pagebuf_tot * c_list.row_max) + 1
                subNewPageLine(5, c_list.col_max, c_list.row_max, intPrntRowCnt)

                For intForTo_tot = 1 To pagebuf_tot
                    '罫線
                    If pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview Then
                        '画面プレビューの場合
                        nTotal = intForTo_tot * (c_list.row_max_All)
                    Else
                        ' Same non-preview rows as above: 45, 85, 125 and so on.
                        nTotal = c_list.row_max_All + (c_list.row_max * (intForTo_tot - 1))
                    End If

                    subSetLineBottom(c_list.col_start_pos, c_list.col_max, nTotal, BorderStyle.DoubleHorizontal)

                Next
            End If

        Catch ex As clsShard.ThrowException
            ' Same wrapping rule as the other overrides.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub
#End Region


#Region "プライベートメソッド"
    ''' <summary>
    ''' 個人データの取得
    ''' </summary>
    ''' <param name="prm_intShisetuNo">施設番号</param>
    ''' <param name="prm_intKojinCode">個人コード</param>
    ''' <param name="prm_strDateS">開始日付</param>
    ''' <param name="prm_strDateE">終了日付</param>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <param name="prm_intShokushuKbn">食種区分</param>
    ''' <param name="prm_intEdaNo">献立枝番</param>
    ''' <returns>対象の個人データテーブル</returns>
    ''' <remarks></remarks>
    Private Function fncGetKojinData(ByVal prm_intShisetuNo As Integer,
                                    ByVal prm_intKojinCode As Integer,
                                    ByVal prm_strDateS As String,
                                    ByVal prm_strDateE As String,
                                    ByVal prm_intTimeKbn As Integer,
                                    ByVal prm_intShokushuKbn As Integer,
                                    ByVal prm_intEdaNo As Integer) As DataTable

        ' Returns this person's meal rows in one slot across the requested date range.
        Dim dtGetData As New DataTable
        Try

            ' Numbers are inserted directly as text. The two dates have single quotes doubled and
            ' Nothing replaced by an empty string before being quoted.
            Dim strWhere As String = String.Empty
            '施設
            strWhere = String.Format("WK.施設番号 = {0} ", prm_intShisetuNo.ToString)
            '献立日
            strWhere &= String.Format(" AND WK.献立日 BETWEEN '{0}' AND '{1}' ", If(prm_strDateS, "").Replace("'", "''"), If(prm_strDateE, "").Replace("'", "''"))
            '時間区分
            strWhere &= String.Format(" AND WK.時間区分 = {0} ", prm_intTimeKbn.ToString)
            '食種区分
            If prm_intShokushuKbn > 0 Then
                ' A diet type of 0 or less leaves the diet type unfiltered.
                strWhere &= String.Format(" AND WK.食種区分 = {0} ", prm_intShokushuKbn.ToString)
            End If

            '献立枝番
            strWhere &= String.Format(" AND WK.献立枝番 = {0} ", prm_intEdaNo.ToString)

            '個人コード
            strWhere &= String.Format(" AND WK.個人コード = {0} ", prm_intKojinCode.ToString)

            'データ取得
            dtGetData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print140, "", strWhere)

        Catch ex As clsShard.ThrowException
            ' Same wrapping rule as the other methods.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

        ' The table is returned after the Try, so an exception never yields a partial result.
        Return dtGetData

    End Function

    ''' <summary>
    ''' 印字行数に応じて明細行を追加する
    ''' </summary>
    ''' <param name="prm_RowCnt">印字行数</param>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt As Long)

        ' Loops from 41 up to the group's row count, once for each row beyond the 40 the sheet
        ' already holds.
        Dim lngCntROw As Long
        Try
            ' Example: 43 rows inserts 3 copied rows; 40 or fewer inserts nothing.
            If prm_RowCnt > 40 Then
                For lngCntROw = 41 To prm_RowCnt
                    ' Both positions are taken relative to the item start row, so every insertion
                    ' copies from the same place near the top of the item area.
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub
    ''' <summary>
    ''' 食種表示行設定
    ''' </summary>
    ''' <param name="prm_Meisai">明細データテーブル行</param>
    ''' <remarks></remarks>
    Private Sub subSetShnINfo(ByVal prm_Meisai As DataRow, ByVal prm_TimeKbn As Integer)
        ' Writes one printed line across columns 1 to 9 at pro_intRowCnt, then moves pro_intRowCnt
        ' down one row.
        Dim intColCnt As Integer
        Dim intTimeKbn As Integer()
        Dim strToKKi As String
        Dim strArelgy As String
        Try
            intColCnt = 0
            ' intTimeKbn is filled from the parameter, but nothing below reads it.
            ReDim intTimeKbn(0)
            intTimeKbn(0) = prm_TimeKbn
            With prm_Meisai
                intColCnt = intColCnt + 1
                ' The diet-type name in column 1 prints only when subOvrDataSet set the flag for a
                ' change or a page repeat.
                If pri_OutFlg_Shokushu = True Then
                    '食種区分
                    subDataItemSet(intColCnt, pro_intRowCnt, .Item("食種名").ToString)
                End If
                ' The flag is cleared after every row, printed or not, so the name stays blank
                ' until the next change.
                pri_OutFlg_Shokushu = False

                intColCnt = intColCnt + 1
                ' Column 2 shows the building name only when the building changed or a new page
                ' started.
                If pri_OutFlg_Tou = True Then
                    '棟名
                    subDataItemSet(intColCnt, pro_intRowCnt, .Item("棟名").ToString)
                End If
                pri_OutFlg_Tou = False

                intColCnt = intColCnt + 1
                ' Column 3 shows the room name only when the room changed or a new page started.
                If pri_OutFlg_Heya = True Then
                    '部屋
                    subDataItemSet(intColCnt, pro_intRowCnt, .Item("部屋名").ToString)
                End If
                pri_OutFlg_Heya = False

                '氏名
                intColCnt = intColCnt + 1
                ' Columns 4 to 7 always print: name, diet-type name again, staple dish and staple
                ' note.
                subDataItemSet(intColCnt, pro_intRowCnt, .Item("氏名").ToString)

                '食種名
                intColCnt = intColCnt + 1
                ' The diet-type name prints here on every row, unlike column 1.
                subDataItemSet(intColCnt, pro_intRowCnt, .Item("食種名").ToString)

                '主食料理名
                intColCnt = intColCnt + 1
                subDataItemSet(intColCnt, pro_intRowCnt, .Item("主食料理名").ToString)

                '主食特記事項
                intColCnt = intColCnt + 1
                ' ToString turns DBNull into an empty string, so an empty note prints as a blank
                ' cell.
                subDataItemSet(intColCnt, pro_intRowCnt, .Item("主食特記事項").ToString)

                '特記事項
                strToKKi = (GetDispTokkiJikou(.Item("特記事項1").ToString,
                                                          .Item("特記事項2").ToString,
                                                          .Item("特記事項3").ToString,
                                                          .Item("特記事項4").ToString,
                                                          .Item("特記事項5").ToString,
                                                          .Item("特記事項6").ToString))
                intColCnt = intColCnt + 1
                ' Column 8 holds the six notes joined by GetDispTokkiJikou.
                subDataItemSet(intColCnt, pro_intRowCnt, strToKKi)

                'アレルギー項目
                strArelgy = GetDispTokkiJikou(.Item("アレルギー項目1").ToString,
                                                   .Item("アレルギー項目2").ToString,
                                                   .Item("アレルギー項目3").ToString,
                                                   .Item("アレルギー項目4").ToString,
                                                   .Item("アレルギー項目5").ToString,
                                                   .Item("アレルギー項目6").ToString)
                intColCnt = intColCnt + 1
                ' Column 9 is the last, matching col_max.
                subDataItemSet(intColCnt, pro_intRowCnt, strArelgy)

                ' subOvrDataSet relies on this step for its separator tests, which compare
                ' pro_intRowCnt with the item start row.
                pro_intRowCnt += 1


            End With
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' 時間区分名称を取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subGetTimeKbn()

        ' Fills pri_TimeKbnNm so that each slot number indexes its display name.
        Dim sSearch As String
        Dim intNum As Integer

        Try
            '時間区分略称取得
            sSearch = "時間区分 > 0"

            ' Indexes 0 to 7 are allocated. Slots with no master row keep Nothing, and a master
            ' slot above 7 would throw an index error, which the catch wraps.
            ReDim pri_TimeKbnNm(pri_TimeKbnMax)
            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_timekbn, "", sSearch, "", "")
                For intNum = 0 To dt.Rows.Count - 1 Step 1
                    ' The slot number itself is the array index. Example: the row with 時間区分 3
                    ' fills pri_TimeKbnNm(3), which subOvrDataSet prints as the slot caption.
                    pri_TimeKbnNm(dt.Rows(intNum)("時間区分")) = dt.Rows(intNum)("時間区分名")
                Next
            End Using
        Catch ex As clsShard.ThrowException
            ' Same wrapping rule as the other methods.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' 帳票に表示する特記事項を取得する
    ''' </summary>
    ''' <param name="prm_strTokki1">個人特記事項1</param>
    ''' <param name="prm_strTokki2">個人特記事項2</param>
    ''' <param name="prm_strTokki3">個人特記事項3</param>
    ''' <param name="prm_strTokki4">個人特記事項4</param>
    ''' <param name="prm_strTokki5">個人特記事項5</param>
    ''' <param name="prm_strTokki6">個人特記事項6</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDispTokkiJikou(ByVal prm_strTokki1 As String,
                                       ByVal prm_strTokki2 As String,
                                       ByVal prm_strTokki3 As String,
                                       ByVal prm_strTokki4 As String,
                                       ByVal prm_strTokki5 As String,
                                       ByVal prm_strTokki6 As String) As String
        ' Joins the non-empty values in order with commas. Example: "a", "", "b", "", "", "" gives
        ' "a,b". If all six are empty, the result is an empty string.
        Dim strRetTokki As String = ""
        Dim strTokki As String
        Try
            '特記事項リスト

            strTokki = ""

            ' Each kept value gets a trailing comma; the last one is trimmed below. A Nothing
            ' argument would throw on .Length, but callers pass ToString results.
            If prm_strTokki1.Length > 0 Then strTokki &= String.Format("{0},", prm_strTokki1)
            If prm_strTokki2.Length > 0 Then strTokki &= String.Format("{0},", prm_strTokki2)
            If prm_strTokki3.Length > 0 Then strTokki &= String.Format("{0},", prm_strTokki3)
            If prm_strTokki4.Length > 0 Then strTokki &= String.Format("{0},", prm_strTokki4)
            If prm_strTokki5.Length > 0 Then strTokki &= String.Format("{0},", prm_strTokki5)
            If prm_strTokki6.Length > 0 Then strTokki &= String.Format("{0},", prm_strTokki6)

            '最後のカンマを取り除く
            If strTokki.Length > 0 Then strRetTokki = strTokki.Substring(0, strTokki.Length - 1)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        ' Returns "" when every value was empty or when an exception occurred before the trim.
        Return strRetTokki
    End Function

    ''' <summary>
    ''' 表示するアレルギー内容を返す
    ''' </summary>
    ''' <param name="prm_strArrelgy1">個人アレルギー1項目</param>
    ''' <param name="prm_strArrelgy2">個人アレルギー2項目</param>
    ''' <param name="prm_strArrelgy3">個人アレルギー3項目</param>
    ''' <param name="prm_strArrelgy4">個人アレルギー4項目</param>
    ''' <param name="prm_strArrelgy5">個人アレルギー5項目</param>
    ''' <param name="prm_strArrelgy6">個人アレルギー6項目</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDispArrelgy(ByVal prm_strArrelgy1 As String,
                                    ByVal prm_strArrelgy2 As String,
                                    ByVal prm_strArrelgy3 As String,
                                    ByVal prm_strArrelgy4 As String,
                                    ByVal prm_strArrelgy5 As String,
                                    ByVal prm_strArrelgy6 As String) As String
        ' Uses the same joining rule as GetDispTokkiJikou: non-empty values in order, separated by
        ' commas, with no trailing comma.
        Dim strRetTokki As String = ""
        Dim strTokki As String

        Try
            'アレルギー項目リスト
            strTokki = ""

            ' Each kept allergy item gets a trailing comma, which the trim below removes from the
            ' last one.
            If prm_strArrelgy1.Length > 0 Then strTokki &= String.Format("{0},", prm_strArrelgy1)
            If prm_strArrelgy2.Length > 0 Then strTokki &= String.Format("{0},", prm_strArrelgy2)
            If prm_strArrelgy3.Length > 0 Then strTokki &= String.Format("{0},", prm_strArrelgy3)
            If prm_strArrelgy4.Length > 0 Then strTokki &= String.Format("{0},", prm_strArrelgy4)
            If prm_strArrelgy5.Length > 0 Then strTokki &= String.Format("{0},", prm_strArrelgy5)
            If prm_strArrelgy6.Length > 0 Then strTokki &= String.Format("{0},", prm_strArrelgy6)

            '最後のカンマを取り除く
            If strTokki.Length > 0 Then strRetTokki = strTokki.Substring(0, strTokki.Length - 1)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

        ' Example: "x", "", "", "", "", "y" returns "x,y".
        Return strRetTokki
    End Function
#End Region


End Class
