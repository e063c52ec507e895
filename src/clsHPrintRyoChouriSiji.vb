' Builds a two-variant cooking-instruction report for one facility and date range. The stored
' conditions drive one SQL query over work tables, and the query's rows arrive sorted by date,
' time division and dish. subOvrDataSet groups those rows into per-date, per-time-division blocks,
' each holding dish groups under a padded display-order key, and subSetTimekbnInfo merges
' identical dish groups so their head counts and usage amounts are combined. When the date
' changes, fncKensuCount predicts the rows needed, subPageFormat grows the sheet, subOutputData
' writes the cells, page-end borders are drawn and a new page starts. pro_srtCdtn must be filled
' by subSetCondition before the query is built, and pro_PrintInfo only holds the blocks of the
' date being written.
Imports AdvanceSoftware.VBReport7
Imports System.Reflection

''' <summary>
''' Two print variants share this class: when fncGetPrintNo is p_hRyoChouriShiji, resident-category
''' headings and five per-category usage columns are printed, and when it is p_hRyoChouriShiji3,
''' cooking-instruction lines go into the same column range instead.
''' </summary>
Public Class clsHPrintRyoChouriSiji
    Inherits clsBasePrint

    '************************************************************************************************
    '機能：両調理指示書コンストラクタ
    '
    '返送値：なし
    '
    '引数：prm_form----------------フォームクラス
    '
    '機能説明：フォームクラスの設定を行う。
    '************************************************************************************************
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first, and only then is the helper object created and handed
        ' this instance.
        MyBase.New(prm_form)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    '************************************************************************************************
    '機能：集計表抽出条件設定処理
    '
    '返送値：なし
    '
    '引数：prm_intShisetsuNo--------------施設コード
    '      prm_strShisetsuNm--------------施設名
    '      prm_strDateS-------------------範囲指定開始日
    '      prm_strDateE-------------------範囲指定終了日
    '      prm_intShokushuNo--------------食種番号
    '      prm_strShokushuNm--------------食種名
    '      prm_intSelNo-------------------選択肢番号
    '      prm_strSelNm-------------------選択肢名
    '      prm_intTimeKbn-----------------時間区分
    '      prm_blnAlrMark-----------------アレルギーマーク
    '      prm_intOutputType--------------出力範囲
    '      prm_printkind------------------プレビュー区分
    '
    '機能説明：引数の内容を抽出条件として保持する。
    '************************************************************************************************
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, _
                               ByVal prm_strShisetsuNm As String, _
                               ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String, _
                               ByVal prm_intShokushuNo As Integer, _
                               ByVal prm_strShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, _
                               ByVal prm_strSelNm As String, _
                               ByVal prm_intTimeKbn() As Integer, _
                               ByVal prm_blnAlrMark As Boolean, _
                               ByVal prm_intOutputType As Integer, _
                               ByVal prm_printkind As clsEnum.e_print_kind)

        '抽出条件の保持
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        ' Every argument is copied into pro_srtCdtn, which fncOvrGetDataTable, subOvrHeadItemSet,
        ' subOutputData and subOvrDataSet read later, so this has to be called before the report
        ' is built.
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        ' The time-division array is stored as the same array reference, so later changes by the
        ' caller to its contents also change the query's IN list.
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn
        pro_srtCdtn.blnAlrMark = prm_blnAlrMark
        pro_srtCdtn.intOutputType = prm_intOutputType
        ' ePrintKind decides where subOvrDataSet puts the page-end double borders: preview uses
        ' multiples of 66 rows, other kinds use 66 and then every 60 rows after that.
        pro_srtCdtn.ePrintKind = prm_printkind
    End Sub


    '************************************************************************************************
    '機能：両調理指示書 拡張初期処理
    '
    '返送値：なし
    '
    '引数：なし
    '
    '機能説明：両調理指示書帳票の拡張初期処理を実施する。
    '************************************************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Sets the detail start row and loads the resident-category names that subOvrHeadItemSet
        ' writes as column headings; the only result is True, and any failure is rethrown rather
        ' than returned as False.
        Try
            '明細行開始位置
            subSetRowStart(pro_conTimekbnMax)

            '入所者区分情報の設定
            Using data As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_nyusyosya)
                ' An empty table gives ReDim (-1), which is an empty array, so no headings are
                ' written; otherwise there is one slot per row, in table order.
                ReDim pro_Nyusyosha(data.Rows.Count - 1)
                For i As Integer = 0 To data.Rows.Count - 1
                    Dim row As DataRow = data.Rows(i)
                    pro_Nyusyosha(i) = CStr(row.Item("入所者区分名"))
                Next i
            End Using

            Return True

        Catch ex As clsShard.ThrowException
            ' An exception that is already the wrapper type gets this class and method added to
            ' its route and is rethrown unchanged; any other exception is wrapped with the same
            ' location. Each method below follows this pattern.
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '************************************************************************************************
    '機能：帳票表示用データの取得
    '
    '返送値：DataTable---------------データテーブル
    '
    '引数：なし
    '
    '機能説明：帳票表示用データを取得する。
    '************************************************************************************************
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try

            ' Runs with the stored facility and date range before the SQL is built; the remaining
            ' arguments are fixed for this report.
            pro_clsCom.subInsUseRyoCalc( _
                            pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE,
                                  "", clsEnum.e_hacchu_kbn.none, True, False, True)

            ' Alias of the work table in the FROM clause; it is passed into the placeholders of
            ' each WHERE fragment.
            Dim strHdKbn As String = "UC"
            Dim Where As String = ""
            Dim Wstr As String = ""
            Dim SQLstr As String

            '----------------------------------------
            '----WHERE 節---------------------------
            '----------------------------------------

            'SQL文の条件節作成
            Wstr = " {2}.使用日 BETWEEN '{0}' AND '{1}' " & System.Environment.NewLine
            ' The filter is on the usage date. Single quotes in the stored dates are doubled so
            ' the values stay inside their SQL string literals.
            Where = Where & String.Format(Wstr, Replace(pro_srtCdtn.srtDate.strS, "'", "''"), Replace(pro_srtCdtn.srtDate.strE, "'", "''"), strHdKbn)

            '食種が選択された
            If pro_srtCdtn.srtShokushu.intNo >= 1 Then
                Wstr = "AND {1}.食種区分 = {0} " & System.Environment.NewLine
                Where = Where & String.Format(Wstr, pro_srtCdtn.srtShokushu.intNo, strHdKbn)
                'すべての食種が選択された
            Else
                Wstr = "AND {0}.食種区分 > 0 " & System.Environment.NewLine
                Where = Where & String.Format(Wstr, strHdKbn)
            End If

            '献立の選択が１つ
            If pro_srtCdtn.srtEda.intNo >= 0 Then
                Wstr = "AND {1}.献立枝番 = {0} " & System.Environment.NewLine
                'すべての献立の選択
            Else
                Wstr = "AND {1}.献立枝番 > {0} " & System.Environment.NewLine
            End If
            Where = Where & String.Format(Wstr, pro_srtCdtn.srtEda.intNo, strHdKbn)

            '時間区分
            If Not IsNothing(pro_srtCdtn.intTimeKbn) Then
                ' Joins the codes with commas, e.g. {1, 3} becomes IN (1,3); a Nothing or empty
                ' array adds no time-division filter at all.
                Dim strTimekbn As String = String.Join(",", pro_srtCdtn.intTimeKbn)
                If strTimekbn <> "" Then
                    Wstr = "AND {1}.使用時間区分 IN ({0}) " & System.Environment.NewLine
                    Where = Where & String.Format(Wstr, strTimekbn, strHdKbn)
                End If
            End If

            ' Cleared so that an output type other than 1 or 2 adds nothing and keeps both
            ' same-day and other-day rows.
            Wstr = ""
            Select Case pro_srtCdtn.intOutputType
                Case 1
                    '1:出力範囲が「通常食のみ」で選択された場合
                    Wstr = "AND UC.使用日 = UC.献立日 " & System.Environment.NewLine
                Case 2
                    '2:出力範囲が「両食のみ」で選択された場合
                    Wstr = "AND UC.使用日 <> UC.献立日 " & System.Environment.NewLine
            End Select
            Where = Where & Wstr

            '----------------------------------------
            '----SELECT 節-------------------------
            '----------------------------------------
            SQLstr = ""
            SQLstr = "SELECT UC.施設番号 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.使用時間区分 [時間区分] " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.食種区分 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.献立枝番 " & System.Environment.NewLine
            ' The usage date is returned under the name 献立日, so the date grouping, the printed
            ' date and the page breaks in subOvrDataSet follow the usage date, not UC.献立日.
            SQLstr = SQLstr & ", UC.使用日 [献立日] " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.連番 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.調理形態大分類 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.調理形態小分類 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.料理番号" & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.料理名 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.食品群 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.食品コード " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.食品枝番 " & System.Environment.NewLine
            SQLstr = SQLstr & ", CASE WHEN SM.呼び名 IS NULL THEN '' ELSE SM.呼び名 END [呼び名] " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.一人分量単位 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.一人分量 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.一人分量g " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.使用量単位 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.合計使用量 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.合計使用量g " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.使用量g1 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.使用量g2 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.使用量g3 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.使用量g4 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.使用量g5 " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.人数1,UC.人数2,UC.人数3,UC.人数4,UC.人数5 " & System.Environment.NewLine
            ' The sum of the five counts becomes the dish's head count in
            ' srtShokusuInfo.intShokusuu.
            SQLstr = SQLstr & ", UC.人数1+UC.人数2+UC.人数3+UC.人数4+UC.人数5 [人数計] " & System.Environment.NewLine
            SQLstr = SQLstr & ", CASE WHEN SKS.食種名 IS NULL THEN '' ELSE SKS.食種名 END [食種名]" & System.Environment.NewLine

            '２０１３／２／８　アレルギーフラグの絞り込み追加------------------
            SQLstr &= ", CASE WHEN EXISTS( "
            ' The flag is '1' when the food itself is listed against an allergy item whose 表示フラグ
            ' is 1; fncCreatePrintInfoRow marks the line if this flag or the composite-food flag
            ' is 1.
            SQLstr &= "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA "
            SQLstr &= "     INNER JOIN M_アレルギー項目 MAK ON MA.アレルギー項目コード = MAK.アレルギー項目コード "
            SQLstr &= "     WHERE UC.食品群 = MA.食品群 AND UC.食品コード = MA.食品コード AND UC.食品枝番 = MA.食品枝番 AND MAK.表示フラグ = 1) "
            SQLstr = SQLstr & "     THEN '1' ELSE '0' END [アレルギーフラグ] " & System.Environment.NewLine

            ' Same test, applied to the component foods of a composite food, joined through M_複合食品
            ' on the component keys.
            SQLstr &= ", CASE WHEN EXISTS( "
            SQLstr &= "     SELECT MA.アレルギー項目コード FROM M_複合食品 FS "
            SQLstr &= "     INNER JOIN M_アレルギー食品 MA ON MA.食品群=FS.構成食品群 AND MA.食品コード=FS.構成食品コード AND MA.食品枝番=FS.構成食品枝番 "
            SQLstr &= "     INNER JOIN M_アレルギー項目 MAK ON MA.アレルギー項目コード = MAK.アレルギー項目コード "
            SQLstr &= "     WHERE  UC.食品群 = FS.食品群 AND UC.食品コード = FS.食品コード AND UC.食品枝番 = FS.食品枝番 AND MAK.表示フラグ = 1) "
            SQLstr = SQLstr & "     THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " & System.Environment.NewLine

            ' Unit names are picked by unit code from the food master's four unit columns; a code
            ' outside 1 to 4 or a missing master row gives an empty string.
            SQLstr = SQLstr & ", CASE WHEN UC.一人分量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.一人分量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.一人分量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.一人分量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "  ELSE '' END [一人分量単位名] " & System.Environment.NewLine
            SQLstr = SQLstr & ", CASE WHEN UC.使用量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.使用量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.使用量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.使用量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "  ELSE '' END [使用量単位名] " & System.Environment.NewLine

            ' Conversion factor for the usage unit. It falls back to 1 when missing or when the
            ' code is outside 1 to 4, and subOutputData divides the summed grams by it, so 1
            ' leaves the grams unchanged.
            SQLstr = SQLstr & ", CASE WHEN UC.使用量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 1 ELSE SM.換算1 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.使用量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 1 ELSE SM.換算2 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.使用量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 1 ELSE SM.換算3 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "       WHEN UC.使用量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 1 ELSE SM.換算4 END)" & System.Environment.NewLine
            SQLstr = SQLstr & "  ELSE 1 END [使用量換算] " & System.Environment.NewLine

            SQLstr = SQLstr & ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" & System.Environment.NewLine
            ' A row used on its own menu day gets 0 and any other row 4000, plus the master
            ' display order, or 2000 plus the major class when no named master row joined. For
            ' example, an other-day row of major class 5 with no master gives 4000 + 2005 = 6005.
            ' subOvrDataSet pads this to four digits and uses it as the sorted grouping key.
            SQLstr = SQLstr & ", CASE WHEN UC.使用日=UC.献立日 THEN 0 ELSE 4000 END + CASE WHEN CK.調理形態名 IS NULL THEN (2000 + UC.調理形態大分類) ELSE CK.表示順 END [調理形態表示順]" & System.Environment.NewLine
            ' Instruction from the per-day dish work table; fncGetChouriShijiInfo uses it when
            ' 個人主食料理番号 is 0 and uses 調理指示_料理 otherwise.
            SQLstr = SQLstr & ", CASE WHEN RCD.調理指示 IS NULL THEN '' ELSE RCD.調理指示 END [調理指示] " & System.Environment.NewLine
            SQLstr = SQLstr & ", CASE WHEN RM.調理指示 IS NULL THEN '' ELSE RM.調理指示 END [調理指示_料理] " & System.Environment.NewLine
            SQLstr = SQLstr & ", UC.個人主食料理番号 " & System.Environment.NewLine

            '----------------------------------------
            '----FROM 節---------------------------
            '----------------------------------------
            SQLstr = SQLstr & " FROM [{0}W_使用量計算] UC " & System.Environment.NewLine

            ' 食品マスタは他の結合句より上にしないと、アクセスのSQLマニアだと怒られる
            SQLstr = SQLstr & " LEFT JOIN M_食品 SM " & System.Environment.NewLine
            SQLstr = SQLstr & "       ON UC.食品群 = SM.食品群" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.食品コード = SM.食品コード" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.食品枝番 = SM.食品枝番" & System.Environment.NewLine
            SQLstr = SQLstr & " LEFT JOIN M_食種 SKS " & System.Environment.NewLine
            SQLstr = SQLstr & "       ON UC.食種区分 = SKS.食種区分" & System.Environment.NewLine
            SQLstr = SQLstr & " LEFT JOIN M_時間区分 JKN " & System.Environment.NewLine
            SQLstr = SQLstr & "       ON UC.使用時間区分 = JKN.時間区分" & System.Environment.NewLine
            SQLstr = SQLstr & " LEFT JOIN M_調理形態 CK " & System.Environment.NewLine
            ' Only the master row with 小分類 0 and a non-empty name joins, so the display order
            ' comes from the major class alone, and CK.調理形態名 IS NULL marks a missing match.
            SQLstr = SQLstr & "       ON UC.調理形態大分類 = Ck.調理形態大分類" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND CK.調理形態小分類 = 0" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND CK.調理形態名 <> '' " & System.Environment.NewLine

            '調理指示をつなげる（料理単位はＵＣにくっつけているのだが、そのファイルには主食料理の物は反映にしていないので、個別に入れる）
            SQLstr = SQLstr & " LEFT JOIN [{0}W_料理調理日] RCD " & System.Environment.NewLine
            SQLstr = SQLstr & "        ON UC.施設番号     = RCD.施設番号" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.時間区分     = RCD.時間区分" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.食種区分     = RCD.食種区分" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.献立枝番     = RCD.献立枝番" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.献立日       = RCD.献立日" & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.献立料理番号 = RCD.料理番号" & System.Environment.NewLine

            '主食料理の場合は、調理指示を個別に取得
            SQLstr = SQLstr & " LEFT JOIN M_料理 RM " & System.Environment.NewLine
            ' Joins only when 個人主食料理番号 is above 0, and only against M_料理 rows with 食種区分 0 and 代替番号
            ' 0.
            SQLstr = SQLstr & "        ON UC.調理形態大分類 = RM.調理形態大分類 " & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.調理形態小分類 = RM.調理形態小分類 " & System.Environment.NewLine
            SQLstr = SQLstr & "       AND RM.食種区分       = 0 " & System.Environment.NewLine
            SQLstr = SQLstr & "       AND RM.代替番号       = 0 " & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.個人主食料理番号 = RM.料理番号 " & System.Environment.NewLine
            SQLstr = SQLstr & "       AND UC.個人主食料理番号 > 0 " & System.Environment.NewLine

            '----------------------------------------
            '----WHERE 節---------------------------
            '----------------------------------------
            SQLstr = SQLstr & "WHERE " & Where

            '合計使用量が「００」以外
            SQLstr = SQLstr & " AND (UC.使用量g1 + UC.使用量g2 + UC.使用量g3 + UC.使用量g4 + UC.使用量g5) > 0 " & System.Environment.NewLine

            '----------------------------------------
            '----ORDER BY 節----------------------
            '----------------------------------------
            SQLstr = SQLstr & " ORDER BY UC.使用日 " & System.Environment.NewLine
            ' This ordering keeps all rows of one dish together and in display order.
            ' subOvrDataSet relies on that, because it starts a new dish group whenever facility,
            ' date, time division, diet, branch, dish number or dish name differs from the
            ' previous row.
            SQLstr = SQLstr & "        , UC.使用時間区分 " & System.Environment.NewLine
            SQLstr = SQLstr & "        , UC.献立日 " & System.Environment.NewLine
            '↓ソート方法を時間区分で行うと翌日以降を取得した場合、昼と次の日の朝がまざってしまう。
            '8/9のお昼と8/10朝を取得した場合、 (1:8/9 12:00) (2:8/10 7:30) (1:8/9 18:00) という順番になってしまう。
            '(1:8/9 12:00) (1:8/9 18:00) (2:8/10 7:30) お昼と次の日の朝の間に自分の夜が入る。
            SQLstr = SQLstr & "        , UC.時間区分 " & System.Environment.NewLine
            SQLstr = SQLstr & "        , UC.施設番号 " & System.Environment.NewLine
            SQLstr = SQLstr & "        , UC.献立枝番 " & System.Environment.NewLine
            SQLstr = SQLstr & "        , UC.食種区分 " & System.Environment.NewLine
            ' Uses the master display order, or 9900 plus the major class when no named master row
            ' joined.
            SQLstr = SQLstr & "        , CASE WHEN CK.調理形態名 IS NULL THEN (9900 + UC.調理形態大分類) ELSE CK.表示順 END " & System.Environment.NewLine
            SQLstr = SQLstr & "        , UC.料理番号 " & System.Environment.NewLine
            SQLstr = SQLstr & "        , UC.料理内表示番号 " & System.Environment.NewLine

            ' The WHERE fragments were already formatted when they were built, so only the
            ' table-name placeholders are left; each {0} becomes the work-table prefix.
            SQLstr = String.Format(SQLstr, clsShard.pub_strWkPlace)

            ' The column aliases in this result are the names that fncCreatePrintInfoRow and
            ' subOvrDataSet read.
            Return pro_clsDb.fncGetQueryData(SQLstr)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '************************************************************************************************
    '機能：帳票項目セット
    '
    '返送値：なし
    '
    '引数：なし
    '
    '機能説明：帳票の固定部分、集計表抽出条件をセットする。
    '************************************************************************************************
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer = 0
            Dim intcol As Integer

            '１行目
            intRow = 1
            ' Row 1 holds the title and the seal box; the seal box is shifted by ouin_offx from
            ' its column.
            subHeadItemSetTitle(c_header_col.title, intRow)

            subHeadItemSetOuin_S(c_header_col.ouin, intRow, c_header_col.ouin_offx, 0)

            '２行目
            intRow = intRow + 1
            ' Row 2 carries the facility name from the conditions.
            subHeadItemSetItem(c_header_col.shisetsu, intRow, pro_srtCdtn.srtShisetsu.strNm)

            '３行目
            intRow = intRow + 1
            ' Row 3 has the print date in column 14 and the selection name in column 5.
            subHeadItemSetPrintDate(c_header_col.print_date, intRow)

            subHeadItemSetItem(c_header_col.sel, intRow, pro_srtCdtn.srtEda.strNm)


            '６行目
            If fncGetPrintNo() = clsEnum.e_gmn_prt_no.p_hRyoChouriShiji Then
                ' Row 3 + 3 = 6 gets one resident-category name per column from column 10, in the
                ' order loaded by fncOvrInitBefore. These names head the five usage columns that
                ' subOutputData fills for the same print number.
                intRow = intRow + 3
                intcol = c_list_col.nyuusyosha_1
                For i As Integer = 0 To pro_Nyusyosha.Length - 1
                    '入所者区分名
                    subHeadItemSetItem(intcol, intRow, pro_Nyusyosha(i))
                    intcol = intcol + 1
                Next i

            Else
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Starts an empty time-division block. strKey is the time-division code, strHeader is the
    ''' abbreviation printed in the first column, and PrintInfoGD is a fresh sorted list, so the
    ''' groups come out in ascending string order of their keys. The structure is returned by value,
    ''' but the list is a reference, so every copy shares it.
    ''' </summary>
    Protected Function fncCreatePrintInfo(ByVal prm_strKey As String, ByVal prm_strHeader As String) As srtPrintInfo
        Try
            Dim udtrecord As srtPrintInfo

            udtrecord.strKey = prm_strKey
            udtrecord.strHeader = prm_strHeader
            udtrecord.PrintInfoGD = New SortedList(Of String, System.Collections.ArrayList)


            Return udtrecord
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Turns one query row into a report line. A ryo line carries the dish name, one head-count
    ''' entry and the instruction lines. A shn line carries the food's display name, the per-person
    ''' amounts, the five usage gram values and the conversion factor. Fields of the other kind stay
    ''' at their defaults, so a shn line's two lists are Nothing, and only ryo lines have their
    ''' lists read elsewhere.
    ''' </summary>
    Protected Function fncCreatePrintInfoRow(ByVal prm_intKbn As c_data_kbn, ByVal prm_dtRow As DataRow) As srtPrintInfoRow
        Try
            Dim udtrecord As srtPrintInfoRow = New srtPrintInfoRow
            udtrecord.intKbn = prm_intKbn
            Select Case prm_intKbn
                Case clsHPrintRyoChouriSiji.c_data_kbn.ryo
                    udtrecord.strKonNm = prm_dtRow.Item("料理名").ToString
                    Dim ShokusuInfo As srtShokusuInfo = New srtShokusuInfo
                    ' The list starts with a single entry; subSetTimekbnInfo appends the entries
                    ' of matching dishes, so a merged dish ends up with one entry per merged
                    ' source group.
                    ShokusuInfo.intShisetsu = Integer.Parse(prm_dtRow.Item("施設番号"))
                    ShokusuInfo.intShokushu = Integer.Parse(prm_dtRow.Item("食種区分"))
                    ShokusuInfo.intTimeKbn = Integer.Parse(prm_dtRow.Item("時間区分"))
                    ShokusuInfo.intShokusuu = Integer.Parse(prm_dtRow.Item("人数計"))
                    udtrecord.arrShokushuLIst = New ArrayList
                    udtrecord.arrShokushuLIst.Add(ShokusuInfo)
                    ' The instruction list is always replaced with a new list, which stays empty
                    ' unless the print number is p_hRyoChouriShiji3.
                    Call fncGetChouriShijiInfo(prm_dtRow, udtrecord.arrChouriShiji)

                Case clsHPrintRyoChouriSiji.c_data_kbn.shn
                    udtrecord.strKonNm = prm_dtRow.Item("呼び名").ToString
                    udtrecord.intHitoriTaniCd = Integer.Parse(prm_dtRow.Item("一人分量単位"))
                    ' Amount and unit name are joined, e.g. 1.5 with the unit name 個 gives 1.5個;
                    ' subOutputData prints this text only when the unit code is above 0.
                    udtrecord.strHitoriTaniNm = String.Format("{0}{1}", Double.Parse(prm_dtRow.Item("一人分量")).ToString, prm_dtRow.Item("一人分量単位名").ToString)
                    udtrecord.dblHitoriBunG = Double.Parse(prm_dtRow.Item("一人分量g"))
                    udtrecord.strShiyouTani = prm_dtRow.Item("使用量単位名").ToString
                    udtrecord.dblJyunSiyouryo1 = Double.Parse(prm_dtRow.Item("使用量g1"))
                    udtrecord.dblJyunSiyouryo2 = Double.Parse(prm_dtRow.Item("使用量g2"))
                    udtrecord.dblJyunSiyouryo3 = Double.Parse(prm_dtRow.Item("使用量g3"))
                    udtrecord.dblJyunSiyouryo4 = Double.Parse(prm_dtRow.Item("使用量g4"))
                    udtrecord.dblJyunSiyouryo5 = Double.Parse(prm_dtRow.Item("使用量g5"))
                    udtrecord.dblKanzan = Double.Parse(prm_dtRow.Item("使用量換算"))
                    udtrecord.blnAlrFlg = False
                    ' Either allergy flag of 1 marks the line; the mark is shown only when the
                    ' blnAlrMark condition is also set.
                    If Integer.Parse(prm_dtRow.Item("アレルギーフラグ")) = 1 Or Integer.Parse(prm_dtRow.Item("複合食品アレルギーフラグ")) = 1 Then
                        udtrecord.blnAlrFlg = True
                    End If
            End Select
            Return udtrecord
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' Files one finished dish group, a ryo line followed by its shn lines, under its display-order
    ''' key. A stored group under that key is merged with the new one when it has the same line
    ''' count, starts with a dish of the same name, and has every food line matched by name, usage
    ''' unit and per-person grams. Otherwise the new group is kept as a separate group. The caller's
    ''' list is cleared at the end so it can collect the next group.
    ''' </summary>
    Protected Sub subSetTimekbnInfo(ByVal prm_intShisetsu As Integer, ByVal prm_intTimeKbn As Integer, _
                                     ByVal prm_intShokushu As Integer, ByVal prm_strChouriBrnD As String, _
                                     ByRef prm_ListPrintInfoRow As ArrayList, _
                                     ByRef prm_PrintInfoGD As SortedList(Of String, System.Collections.ArrayList))
        Try
            Dim blnHantei As Boolean = False
            Dim flgIsAdd As Boolean = False
            Dim cnt As Integer = 0
            Dim forCnt As Integer = 0
            Dim listPrintLine As New ArrayList
            Dim ListPr As New ArrayList

            If prm_PrintInfoGD.ContainsKey(prm_strChouriBrnD) Then
                Dim ItemsV As ArrayList = prm_PrintInfoGD(prm_strChouriBrnD)
                For iw As Integer = 0 To ItemsV.Count - 1
                    Dim PrintInfoRowSaki As srtPrintInfoRow
                    listPrintLine = ItemsV.Item(iw)
                    flgIsAdd = False
                    cnt = 0
                    ' Only stored groups with the same number of lines are compared.
                    If listPrintLine.Count = prm_ListPrintInfoRow.Count Then
                        forCnt = 0
                        ' Marks which stored lines have been counted, indexed from 1 by stored
                        ' position, so a stored food line adds to cnt at most once.
                        Dim tmp() As Integer = New Integer(listPrintLine.Count) {}
                        For Each PrintInfoRowMoto As srtPrintInfoRow In listPrintLine
                            forCnt = forCnt + 1
                            For Each PrintInfoRowSaki In prm_ListPrintInfoRow
                                ' The first new ryo line settles the dish comparison, and the
                                ' inner loop stops there. flgIsAdd is set only by a dish-name
                                ' match and is reset once per stored group, so a stored group
                                ' whose first line is not that dish stops being checked at once.
                                If PrintInfoRowMoto.intKbn = c_data_kbn.ryo And PrintInfoRowSaki.intKbn = c_data_kbn.ryo Then
                                    ' 料理単位で、料理名が同じ物の場合
                                    If PrintInfoRowMoto.strKonNm = PrintInfoRowSaki.strKonNm Then
                                        flgIsAdd = True
                                        cnt = cnt + 1
                                    End If
                                    Exit For
                                ElseIf PrintInfoRowMoto.intKbn = c_data_kbn.shn And PrintInfoRowSaki.intKbn = c_data_kbn.shn Then
                                    ' 食品単位で、食品名、使用量単位、一人分量gがおなじ物の場合
                                    If PrintInfoRowMoto.strKonNm = PrintInfoRowSaki.strKonNm And _
                                       PrintInfoRowMoto.strShiyouTani = PrintInfoRowSaki.strShiyouTani And _
                                       PrintInfoRowMoto.dblHitoriBunG = PrintInfoRowSaki.dblHitoriBunG Then
                                        If tmp(forCnt) = 0 Then
                                            tmp(forCnt) = 1
                                            cnt = cnt + 1
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                            If Not flgIsAdd Then Exit For
                        Next
                        ' prm_ListPrintInfoRowとカウントが一致する場合すべてを比較できているのでデータが入っていると判断
                        If prm_ListPrintInfoRow.Count = cnt Then
                            blnHantei = True
                            Exit For
                        End If
                    End If
                Next
                ' listPrintLine still refers to the matched stored group, because the search loop
                ' exits right after the match.
                If blnHantei Then
                    Dim intRow As Integer = 0
                    ' New per-line markers so that each stored food line takes the amounts of only
                    ' one new line.
                    Dim tmp() As Integer = New Integer(listPrintLine.Count) {}
                    For iMoto As Integer = 0 To listPrintLine.Count - 1
                        intRow = intRow + 1
                        Dim PrintInfoRowMoto As srtPrintInfoRow = listPrintLine.Item(iMoto)
                        For forCnt = 0 To prm_ListPrintInfoRow.Count - 1
                            Dim PrintInfoRowSaki As srtPrintInfoRow = prm_ListPrintInfoRow.Item(forCnt)
                            If PrintInfoRowMoto.intKbn = c_data_kbn.ryo And PrintInfoRowMoto.intKbn = PrintInfoRowSaki.intKbn Then
                                ' Adds the new dish's single head-count entry, so the printed diet
                                ' list and total cover both groups; instructions are copied over
                                ' only when the stored dish has none.
                                PrintInfoRowMoto.arrShokushuLIst.Add(PrintInfoRowSaki.arrShokushuLIst.Item(0))
                                If PrintInfoRowMoto.arrChouriShiji.Count = 0 Then
                                    If PrintInfoRowSaki.arrChouriShiji.Count > 0 Then
                                        PrintInfoRowMoto.arrChouriShiji = PrintInfoRowSaki.arrChouriShiji.Clone
                                    End If
                                End If
                                Exit For
                            ElseIf PrintInfoRowMoto.intKbn = c_data_kbn.shn And PrintInfoRowMoto.intKbn = PrintInfoRowSaki.intKbn Then
                                '食品名、使用量単位、一人分量gがおなじ物の場合
                                If PrintInfoRowMoto.strKonNm = PrintInfoRowSaki.strKonNm And _
                                   PrintInfoRowMoto.strShiyouTani = PrintInfoRowSaki.strShiyouTani And _
                                   PrintInfoRowMoto.dblHitoriBunG = PrintInfoRowSaki.dblHitoriBunG Then
                                    If tmp(intRow) = 0 Then
                                        ' Example: stored g1 = 500 and new g1 = 300 give 800; the
                                        ' per-person grams stay as stored, since they were equal.
                                        PrintInfoRowMoto.dblJyunSiyouryo1 = PrintInfoRowMoto.dblJyunSiyouryo1 + PrintInfoRowSaki.dblJyunSiyouryo1
                                        PrintInfoRowMoto.dblJyunSiyouryo2 = PrintInfoRowMoto.dblJyunSiyouryo2 + PrintInfoRowSaki.dblJyunSiyouryo2
                                        PrintInfoRowMoto.dblJyunSiyouryo3 = PrintInfoRowMoto.dblJyunSiyouryo3 + PrintInfoRowSaki.dblJyunSiyouryo3
                                        PrintInfoRowMoto.dblJyunSiyouryo4 = PrintInfoRowMoto.dblJyunSiyouryo4 + PrintInfoRowSaki.dblJyunSiyouryo4
                                        PrintInfoRowMoto.dblJyunSiyouryo5 = PrintInfoRowMoto.dblJyunSiyouryo5 + PrintInfoRowSaki.dblJyunSiyouryo5
                                        tmp(intRow) = 1
                                    End If
                                End If
                            End If
                        Next
                        ' srtPrintInfoRow is a Structure, so PrintInfoRowMoto is a copy; storing
                        ' it back is what keeps the summed amounts and any copied instruction
                        ' list.
                        listPrintLine.Item(iMoto) = PrintInfoRowMoto
                    Next
                Else

                    Dim punt As ArrayList = prm_PrintInfoGD(prm_strChouriBrnD)
                    ' With no matching group, the new group is stored as another entry under the
                    ' same key and is printed after the existing ones.
                    punt.Add(prm_ListPrintInfoRow.Clone)

                End If
            Else
                ' The clone is a separate list that holds the same lines, so the Clear below does
                ' not empty the stored group.
                ListPr.Add(prm_ListPrintInfoRow.Clone)
                prm_PrintInfoGD.Add(prm_strChouriBrnD, ListPr)
            End If

            ' The caller reuses this same list for the next dish group.
            prm_ListPrintInfoRow.Clear()


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the blocks in pro_PrintInfo for one date onto the sheet, starting at the detail start
    ''' row. Each block gets its header; then each group, in key order, gets its dish line, food
    ''' lines, diet counts, total and, for p_hRyoChouriShiji3, instruction lines. A group takes as
    ''' many rows as the largest of its line count, its number of distinct diets and its number of
    ''' instruction lines. The method stops early when fncPrgrsBarCountUp returns False.
    ''' </summary>
    Protected Sub subOutputData(Optional prm_strDateH As String = "", Optional prm_lngMeisaiCnt As Long = 0)
        Try
            Dim intDataCol As Integer = 0
            Dim intTimekbnline As Integer = 0
            Dim intKonnoDataRow As Integer = 0
            Dim intDataRow As Integer = 0
            Dim intKonnoDataCol As Integer = 0
            Dim listTmp As New ArrayList()
            Dim isSameShokusu As Boolean = False
            Dim intSyokusuCd As Integer = 0
            Dim intSyokusuSum As Integer = 0
            Dim intShou As Integer = 0
            Dim intRyoDataRow As Integer = 0
            Dim strTimekbn As String = ""
            Dim strnameraiten As String = ""
            Dim strState As String = ""
            Dim stryobi As String = ""
            Dim ListShokusu() As srtRyoShokusu = {}

            '---帳票に抽出日付を表示----------------------
            subDataItemSet(1, 3, pro_clsDate.fncGetYmdJp(prm_strDateH, True, True), False)

            '出力行数の設定
            pro_intRowCnt = fncGetRowStart()

            '調理時間区分ループ----------------------------------
            For Each PrintInfo As srtPrintInfo In pro_PrintInfo
                ' The header goes on the same row as the block's first dish, so a block adds no
                ' row of its own; this keeps fncKensuCount's total matching.
                intTimekbnline = pro_intRowCnt
                intDataCol = c_list_col.time
                strTimekbn = PrintInfo.strHeader
                subDataItemSet(intDataCol, intTimekbnline, strTimekbn, False)

                If Not fncPrgrsBarCountUp() Then Exit Sub

                ' Line above the block across every column up to col_max.
                subSetLineTop(intDataCol, c_list.col_max, intTimekbnline, BorderStyle.ThinBorder, c_Line_Col)

                For Each RyouTani As KeyValuePair(Of String, System.Collections.ArrayList) In PrintInfo.PrintInfoGD
                    For iRyouTani As Integer = 0 To RyouTani.Value.Count - 1
                        intSyokusuCd = 0
                        intShou = 0
                        Dim resultList As ArrayList = RyouTani.Value(iRyouTani)
                        For Each PrintInfoRow As srtPrintInfoRow In resultList
                            Select Case PrintInfoRow.intKbn
                                Case clsHPrintRyoChouriSiji.c_data_kbn.ryo
                                    intDataCol = c_list_col.kon_nm
                                    strnameraiten = "【" & PrintInfoRow.strKonNm & "】"
                                    strnameraiten = fncConvMaeRyoName(strnameraiten)
                                    subDataItemSet(intDataCol, intTimekbnline, strnameraiten, False)

                                    ' Sums head counts per diet: e.g. entries (diet 1, 10), (diet
                                    ' 2, 5) and (diet 1, 3) give diet 1 = 13 and diet 2 = 5.
                                    listTmp = PrintInfoRow.arrShokushuLIst

                                    ' One slot more than there are entries; unused slots keep diet
                                    ' 0 and are skipped when printing, which relies on the query
                                    ' returning only diets above 0.
                                    ReDim ListShokusu(listTmp.Count)
                                    intSyokusuCd = 0

                                    For Each shokusu As srtShokusuInfo In listTmp
                                        isSameShokusu = False

                                        For A As Integer = 0 To ListShokusu.Length - 1
                                            If ListShokusu(A).intShokushuKbn = shokusu.intShokushu Then
                                                isSameShokusu = True
                                                ListShokusu(A).intShokusu = ListShokusu(A).intShokusu + shokusu.intShokusuu
                                            End If
                                        Next

                                        If Not isSameShokusu Then
                                            ListShokusu(intSyokusuCd).intShokushuKbn = shokusu.intShokushu
                                            ListShokusu(intSyokusuCd).strShokushuNm = pro_clsCom.fncGetShokushuNm(shokusu.intShokushu)
                                            ListShokusu(intSyokusuCd).intShokusu = shokusu.intShokusuu
                                            intSyokusuCd = intSyokusuCd + 1
                                        End If
                                    Next

                                    ' Instruction lines start on the dish row in column 10 and
                                    ' move down one row per line; intShou keeps their count for
                                    ' the row advance after the group.
                                    If fncGetPrintNo() = clsEnum.e_gmn_prt_no.p_hRyoChouriShiji3 Then
                                        intShou = PrintInfoRow.arrChouriShiji.Count
                                        If intShou > 0 Then
                                            intDataCol = c_list_col.chourishiji
                                            For iw As Integer = 0 To PrintInfoRow.arrChouriShiji.Count - 1
                                                strState = CStr(PrintInfoRow.arrChouriShiji(iw))
                                                subDataItemSet(intDataCol, intTimekbnline + iw, strState, False)
                                                subNewPageTimeKbn(intTimekbnline + iw, c_list_col.time, PrintInfo.strHeader)
                                            Next
                                        End If
                                    End If
                                    ' Row of the dish line, where the diet list and the group
                                    ' total start.
                                    intRyoDataRow = intTimekbnline

                                Case clsHPrintRyoChouriSiji.c_data_kbn.shn
                                    intDataCol = c_list_col.kon_nm
                                    ' Food names are indented with an ideographic space (U+3000),
                                    ' or begin with the allergy mark when both the condition and
                                    ' the line's flag are set.
                                    Dim stryobinm As String = ChrW(12288)
                                    If pro_srtCdtn.blnAlrMark And PrintInfoRow.blnAlrFlg Then
                                        stryobinm = clsShard.pub_strAryMark
                                    End If
                                    strnameraiten = stryobinm & PrintInfoRow.strKonNm
                                    subDataItemSet(intDataCol, intTimekbnline, strnameraiten, False)

                                    intDataCol = c_list_col.hitori_tani
                                    stryobi = PrintInfoRow.strHitoriTaniNm
                                    ' Unit code 0 leaves the per-person unit cell blank.
                                    If PrintInfoRow.intHitoriTaniCd > 0 Then
                                        subDataItemSet(intDataCol, intTimekbnline, stryobi, False)
                                    End If

                                    intDataCol = c_list_col.hitori_g
                                    subDataItemSet(intDataCol, intTimekbnline, PrintInfoRow.dblHitoriBunG)

                                    intDataCol = c_list_col.siyou_ryo
                                    Dim baisuu As Double = PrintInfoRow.dblJyunSiyouryo1 + PrintInfoRow.dblJyunSiyouryo2 + PrintInfoRow.dblJyunSiyouryo3 + PrintInfoRow.dblJyunSiyouryo4 + PrintInfoRow.dblJyunSiyouryo5
                                    ' The grams summed over the five categories are divided by the
                                    ' conversion factor, e.g. 1234.5 / 50 = 24.69. A result above
                                    ' 0 but below 0.005, such as 0.2 / 50 = 0.004, is shown as
                                    ' 0.01 rather than 0; other results go through fncHasuShori to
                                    ' two decimals.
                                    Dim decKosuu As Decimal = Decimal.Parse(CStr(baisuu)) / Decimal.Parse(CStr(PrintInfoRow.dblKanzan))
                                    If CDbl(decKosuu) < 0.005 And decKosuu > 0 Then
                                        decKosuu = 0.01D
                                    Else
                                        decKosuu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decKosuu, 2)
                                    End If

                                    subDataItemSet(intDataCol, intTimekbnline, CDbl(decKosuu))

                                    intDataCol = c_list_col.siyou_tani
                                    subDataItemSet(intDataCol, intTimekbnline, PrintInfoRow.strShiyouTani, False)

                                    ' Only this variant prints the five gram amounts, unconverted,
                                    ' under the headings set by subOvrHeadItemSet.
                                    If fncGetPrintNo() = clsEnum.e_gmn_prt_no.p_hRyoChouriShiji Then
                                        intDataCol = c_list_col.nyuusyosha_1
                                        subDataItemSet(intDataCol, intTimekbnline, PrintInfoRow.dblJyunSiyouryo1)

                                        intDataCol = c_list_col.nyuusyosha_2
                                        subDataItemSet(intDataCol, intTimekbnline, PrintInfoRow.dblJyunSiyouryo2)

                                        intDataCol = c_list_col.nyuusyosha_3
                                        subDataItemSet(intDataCol, intTimekbnline, PrintInfoRow.dblJyunSiyouryo3)

                                        intDataCol = c_list_col.nyuusyosha_4
                                        subDataItemSet(intDataCol, intTimekbnline, PrintInfoRow.dblJyunSiyouryo4)

                                        intDataCol = c_list_col.nyuusyosha_5
                                        subDataItemSet(intDataCol, intTimekbnline, PrintInfoRow.dblJyunSiyouryo5)
                                    Else
                                    End If
                            End Select
                            ' Repeats the time-division header when this row begins a continued
                            ' page.
                            subNewPageTimeKbn(intTimekbnline, c_list_col.time, PrintInfo.strHeader)
                            intTimekbnline = intTimekbnline + 1
                            If Not fncPrgrsBarCountUp() Then Exit Sub
                        Next
                        ' Diet rows are written from the dish row downward in columns 3 and 4,
                        ' alongside the food lines in the other columns.
                        intKonnoDataRow = intRyoDataRow
                        intSyokusuSum = 0
                        For I As Integer = 0 To ListShokusu.Length - 1
                            If ListShokusu(I).intShokushuKbn > 0 Then
                                intDataCol = c_list_col.syo_syo
                                subDataItemSet(intDataCol, intKonnoDataRow, ListShokusu(I).intShokusu.ToString, False)
                                intSyokusuSum = intSyokusuSum + ListShokusu(I).intShokusu

                                intDataCol = c_list_col.syokusyu
                                subDataItemSet(intDataCol, intKonnoDataRow, ListShokusu(I).strShokushuNm, False)
                                If Not fncPrgrsBarCountUp() Then Exit Sub
                                subNewPageTimeKbn(intKonnoDataRow, c_list_col.time, PrintInfo.strHeader)
                                intKonnoDataRow = intKonnoDataRow + 1
                            End If
                        Next

                        'ある料理単位の食種総数表示
                        intDataCol = c_list_col.subt_syo
                        ' The group total is the sum of the printed diet counts only.
                        subDataItemSet(intDataCol, intRyoDataRow, intSyokusuSum.ToString, False)

                        ' The next group starts below whichever is lowest: the last food line, the
                        ' last diet line or the last instruction line. For example, a dish on row
                        ' 10 with 3 food lines gives 14, 5 diets give 15 and 6 instruction lines
                        ' give 16, so the next group starts on row 16.
                        If intKonnoDataRow > intTimekbnline Then
                            intTimekbnline = intKonnoDataRow
                        End If

                        intShou = intRyoDataRow + intShou
                        If intShou > intTimekbnline Then
                            intTimekbnline = intShou
                        End If

                        If Not fncPrgrsBarCountUp() Then Exit Sub
                        ' A separator line goes above the next group only while that row is still
                        ' inside the detail rows counted for this date.
                        If prm_lngMeisaiCnt + fncGetRowStart() > intTimekbnline Then
                            subSetLineTop(c_list_col.subt_syo, c_list.col_max, intTimekbnline, BorderStyle.ThinBorder, c_Line_Col, True)
                        End If
                    Next

                    If Not fncPrgrsBarCountUp() Then Exit Sub
                    intDataRow = intDataRow + 1

                    ' The next block carries on from the row where this one ended.
                    pro_intRowCnt = intTimekbnline

                Next
            Next
            ' Closing line under the last group when it ends above row 66.
            If pro_intRowCnt < c_list.row_max Then
                intDataCol = c_list_col.time
                subSetLineTop(intDataCol, c_list.col_max, pro_intRowCnt, BorderStyle.ThinBorder, c_Line_Col, False)
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Predicts how many sheet rows subOutputData will use for the blocks in pro_PrintInfo. Each
    ''' group counts as the largest of its line count, its number of distinct diets and its number
    ''' of instruction lines, the same height subOutputData gives it; e.g. 4 lines, 5 diets and 2
    ''' instruction lines count as 5 rows. subOvrDataSet uses the total to grow the sheet and to
    ''' place page borders.
    ''' </summary>
    Protected Function fncKensuCount() As Long
        Try
            Dim cntShokusu As Integer = 0
            Dim cntRyou As Integer = 0
            Dim cntChouri As Integer = 0

            Dim result As Long = 0

            ' これは後で他の帳票に展開されるのか、居宅用に表示が変わるやつらなのかちょっとこの関数からはわかりかねる。 2013/11/11
            ' ここで正確な行数を知って、改ページツイ後にさせばデータのまたがりはなくなるはず
            For Each PrintInfo As srtPrintInfo In pro_PrintInfo
                For Each RyouTani As KeyValuePair(Of String, System.Collections.ArrayList) In PrintInfo.PrintInfoGD
                    For iRyouTani As Integer = 0 To RyouTani.Value.Count - 1
                        cntShokusu = 0
                        cntRyou = 0
                        cntChouri = 0
                        Dim resultList As ArrayList = RyouTani.Value(iRyouTani)
                        For Each PrintInfoRow As srtPrintInfoRow In resultList
                            Select Case PrintInfoRow.intKbn
                                Case clsHPrintRyoChouriSiji.c_data_kbn.ryo
                                    cntRyou = cntRyou + 1
                                    ' Counts distinct diet codes only, matching the per-diet merge
                                    ' that subOutputData performs.
                                    Dim hash As New Hashtable()
                                    For Each shokusu As srtShokusuInfo In PrintInfoRow.arrShokushuLIst
                                        If Not hash.Contains(shokusu.intShokushu) Then
                                            hash.Add(shokusu.intShokushu, 0)
                                        End If
                                    Next
                                    cntShokusu = hash.Count

                                    cntChouri = PrintInfoRow.arrChouriShiji.Count
                                Case clsHPrintRyoChouriSiji.c_data_kbn.shn
                                    cntRyou = cntRyou + 1
                            End Select
                        Next

                        If cntShokusu > cntRyou Then
                            cntRyou = cntShokusu
                        End If

                        If cntChouri > cntRyou Then
                            cntRyou = cntChouri
                        End If
                        result = result + cntRyou
                    Next
                Next
            Next
            Return result
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Writes the time-division header again when a row is the first row of a continued page. The
    ''' first page holds 66 rows and each later page 60. Rows below 66 do nothing, rows up to 126
    ''' test row Mod 66, and later rows test (row - 66) Mod 60; a result of 1 marks a page start.
    ''' For example, 67 Mod 66 = 1 and (127 - 66) Mod 60 = 1 both print the header.
    ''' </summary>
    Protected Sub subNewPageTimeKbn(ByVal prm_intRowCnt As Integer, _
                                    ByVal prm_intPrintCol As Integer, _
                                    ByVal prm_strTimeKbn As String)
        Try
            Dim intRow As Integer = 0
            Dim intWark As Integer = 0
            If prm_intRowCnt < c_list.row_max Then
                Exit Sub
            Else
                If prm_intRowCnt > c_list.row_max + c_list.row_max_m Then
                    intRow = prm_intRowCnt - c_list.row_max
                    intWark = intRow Mod c_list.row_max_m
                Else
                    intRow = prm_intRowCnt
                    intWark = intRow Mod c_list.row_max
                End If
            End If
            If intWark = 1 Then
                subDataItemSet(prm_intPrintCol, prm_intRowCnt, prm_strTimeKbn, False)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '************************************************************************************************
    '機能：データテーブルを集計単位でセット
    '
    '返送値：なし
    '
    '引数：prm_dt-----------------抽出した全データテーブル
    '
    '機能説明：データテーブルの明細を単位別に帳票にセットする。
    '************************************************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' Walks the sorted query rows once, keeping the previous row's keys to detect breaks. A
        ' change of facility, date, time division, diet, branch, dish number or dish name closes
        ' the current dish group and files it through subSetTimekbnInfo. A change of date or time
        ' division closes the block, and a change of date also writes the finished date to the
        ' sheet and opens a new page. After the loop, the last group, block and date are flushed
        ' the same way, but without a new page.
        Try
            Dim prevShisetsu As Integer = -1
            Dim prevKjsDate As String = ""
            Dim prevTimeDiv As Integer = -1
            Dim prevSyokusyu As Integer = -1
            Dim prevEdaN As Integer = -1
            Dim prevRNo As Integer = -1
            Dim prevKonnm As String = ""
            Dim prevRno_Syo As String = ""
            Dim prevRno_Kei As String = ""

            Dim prtPrintInfo As New srtPrintInfo
            Dim prtPrintInfoRow As New srtPrintInfoRow
            Dim arrChouriShiji As New ArrayList
            Dim KensuCount As Long = 0

            Dim ShokusuHash As New Hashtable

            Dim ListCount As Integer = -1
            Dim prevDtHead As String = ""


            '*** 抽出内容のスプレッドセット ***
            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dtRow As DataRow = prm_dt.Rows(i)
                Dim intShisetsu As Integer = Int32.Parse(dtRow.Item("施設番号"))
                Dim strKjsDate As String = dtRow.Item("献立日").ToString
                Dim intTimeDiv As Integer = Int32.Parse(dtRow.Item("時間区分"))
                Dim intSyokusyu As Integer = Int32.Parse(dtRow.Item("食種区分"))

                Dim intEdan As Integer = Int32.Parse(dtRow.Item("献立枝番"))
                Dim intRno As Integer = Int32.Parse(dtRow.Item("料理番号"))
                Dim strKonnm As String = dtRow.Item("料理名").ToString
                Dim strRno_Syo As String = dtRow.Item("調理形態大分類").ToString.PadLeft(2, "0"c)
                Dim strRno_Kei As String = dtRow.Item("調理形態小分類").ToString.PadLeft(2, "0"c)
                ' Padded to four digits so the string keys of PrintInfoGD sort like numbers, e.g.
                ' 12 becomes 0012 and sorts before 0105.
                Dim strRno_Dou As String = dtRow.Item("調理形態表示順").ToString.PadLeft(4, "0"c)

                If intShisetsu <> prevShisetsu _
                Or strKjsDate <> prevKjsDate _
                Or intTimeDiv <> prevTimeDiv _
                Or intSyokusyu <> prevSyokusyu _
                Or intEdan <> prevEdaN _
                Or intRno <> prevRNo _
                Or strKonnm <> prevKonnm Then

                    '初めて時間区分以外 中身がある時は

                    If prevKjsDate <> "" Then
                        '進捗状況バー表示
                        If Not fncPrgrsBarCountUp() Then Exit Sub
                        ' The first row has prevKjsDate empty, so nothing is flushed then;
                        ' otherwise the group collected so far is filed into the current block
                        ' under the previous row's display-order key.
                        Call subSetTimekbnInfo(prevShisetsu, prevTimeDiv, prevSyokusyu, prevDtHead, arrChouriShiji, prtPrintInfo.PrintInfoGD)
                    End If
                End If
                ' The flush above must run first, so the finished group is in the block before the
                ' block is added to pro_PrintInfo.
                If strKjsDate <> prevKjsDate Or intTimeDiv <> prevTimeDiv Then
                    '設定行があれば
                    If prevTimeDiv <> -1 Then
                        ' prevTimeDiv is -1 only before the first row, so no empty block is added
                        ' at the start.
                        pro_PrintInfo.Add(prtPrintInfo)
                    End If

                    If strKjsDate <> prevKjsDate Then
                        If prevKjsDate <> "" Then
                            ' A date change outputs everything gathered for the previous date:
                            ' count the rows, grow the sheet, then write the cells.
                            KensuCount = fncKensuCount()
                            Call subPageFormat(KensuCount)
                            Call subOutputData(prevKjsDate, KensuCount)

                            '進捗状況バー表示
                            If Not fncPrgrsBarCountUp() Then Exit Sub
                            subNewPageLine(6, c_list.col_max, c_list.row_max_m, KensuCount)

                            ' Double borders mark the end of every page except the last:
                            ' KensuCount \ 60 pages, plus 1 for any remainder, minus 1. For
                            ' example, 130 rows give 2 + 1 - 1 = 2 borders, which preview places
                            ' at rows 66 and 132 and other print kinds at rows 66 and 126.
                            If KensuCount \ c_list.row_max_m >= 1 Then
                                Dim decPageCount As Double = KensuCount \ c_list.row_max_m
                                Dim decZan As Double = KensuCount Mod c_list.row_max_m
                                If decZan > 0 Then
                                    decPageCount += 1
                                End If
                                decPageCount -= 1
                                Dim intRowEnd As Integer = 0
                                For k As Integer = 1 To decPageCount
                                    If pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview Then
                                        intRowEnd = k * c_list.row_max
                                    Else
                                        intRowEnd = c_list.row_max + (c_list.row_max_m * (k - 1))
                                    End If
                                    subSetLineBottom(c_list.row_start_header, c_list.col_max, intRowEnd, BorderStyle.DoubleBorder, c_Line_Col)
                                Next
                            End If

                            ' Clearing pro_PrintInfo makes the next date start with no blocks, so
                            ' fncKensuCount counts only that date.
                            subNewPage("Sheet1")
                            pro_PrintInfo.Clear()
                            KensuCount = 0
                        End If
                    End If
                End If

                If strKjsDate <> prevKjsDate Or intTimeDiv <> prevTimeDiv Then
                    ' The new block takes its key and header from the current row, which is the
                    ' first row of the new date or time division.
                    prtPrintInfo = fncCreatePrintInfo(dtRow.Item("時間区分").ToString, dtRow.Item("時間区分略称").ToString)
                End If

                If strKjsDate <> prevKjsDate Or intTimeDiv <> prevTimeDiv Or intShisetsu <> prevShisetsu Or intTimeDiv <> prevTimeDiv Or intSyokusyu <> prevSyokusyu Or intEdan <> prevEdaN Or intRno <> prevRNo Or strKonnm <> prevKonnm Then
                    ' The dish line is added only on a group's first row. Every row, including
                    ' that first one, also adds a food line, so a group is one dish line followed
                    ' by one food line per row.
                    prtPrintInfoRow = fncCreatePrintInfoRow(c_data_kbn.ryo, dtRow)
                    arrChouriShiji.Add(prtPrintInfoRow)
                End If

                prtPrintInfoRow = fncCreatePrintInfoRow(c_data_kbn.shn, dtRow)
                arrChouriShiji.Add(prtPrintInfoRow)


                prevShisetsu = intShisetsu
                prevKjsDate = strKjsDate
                prevTimeDiv = intTimeDiv
                prevSyokusyu = intSyokusyu
                prevEdaN = intEdan
                prevRNo = intRno
                prevKonnm = strKonnm
                prevRno_Syo = strRno_Syo
                prevRno_Kei = strRno_Kei
                ' The previous row's display order becomes the key when that row's group is filed.
                prevDtHead = strRno_Dou

            Next

            '進捗状況バー表示
            If Not fncPrgrsBarCountUp() Then Exit Sub
            ' The last group and block are flushed here, because no later row triggers a break.
            Call subSetTimekbnInfo(prevShisetsu, prevTimeDiv, prevSyokusyu, prevDtHead, arrChouriShiji, prtPrintInfo.PrintInfoGD)
            pro_PrintInfo.Add(prtPrintInfo)


            KensuCount = fncKensuCount()
            Call subPageFormat(KensuCount)
            Call subOutputData(prevKjsDate, KensuCount)
            subNewPageLine(6, c_list.col_max, c_list.row_max_m, KensuCount)

            ' Same border placement as at each date change, for the final date.
            If KensuCount \ c_list.row_max_m >= 1 Then
                Dim decPageCount As Double = KensuCount \ c_list.row_max_m
                Dim decZan As Double = KensuCount Mod c_list.row_max_m
                If decZan > 0 Then
                    decPageCount += 1
                End If
                decPageCount -= 1
                Dim intRowEnd As Integer = 0
                For k As Integer = 1 To decPageCount
                    If pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview Then
                        intRowEnd = k * c_list.row_max
                    Else
                        intRowEnd = c_list.row_max + (c_list.row_max_m * (k - 1))
                    End If
                    subSetLineBottom(c_list.row_start_header, c_list.col_max, intRowEnd, BorderStyle.DoubleBorder, c_Line_Col)
                Next
            End If

            '進捗状況バー表示
            If Not fncPrgrsBarCountUp() Then Exit Sub

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' With 60 or fewer counted rows nothing happens. For each row beyond 60, subRowInsertCopied is
    ''' called once with the two rows after the detail start row; e.g. 75 counted rows give 15
    ''' calls.
    ''' </summary>
    Private Sub subPageFormat(ByVal prm_RowCnt As Integer)
        Try
            If prm_RowCnt > 60 Then
                For k As Long = 61 To prm_RowCnt
                    subRowInsertCopied((fncGetRowStart()) + 1, fncGetRowStart() + 2)
                Next
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the ByRef list with the instruction lines of a dish row and returns how many there
    ''' are, or 0 when there are none. The list is replaced with a new empty one first, so callers
    ''' get an empty list rather than Nothing even for print numbers other than p_hRyoChouriShiji3.
    ''' subSetTimekbnInfo, subOutputData and fncKensuCount read its Count and depend on this.
    ''' </summary>
    Protected Function fncGetChouriShijiInfo(ByVal prm_dtRow As DataRow, ByRef prm_arrChouriShiji As ArrayList)
        Try
            fncGetChouriShijiInfo = 0

            prm_arrChouriShiji = New ArrayList

            If fncGetPrintNo() <> clsEnum.e_gmn_prt_no.p_hRyoChouriShiji3 Then
                Exit Function
            End If

            ' 料理か主食かの調理指示を取り出す
            Dim str As String = ""
            ' 個人主食料理番号 0 takes the per-day dish instruction; any other value takes the M_料理
            ' instruction.
            If Int32.Parse(prm_dtRow.Item("個人主食料理番号")) = 0 Then
                str = prm_dtRow.Item("調理指示").ToString
            Else
                str = prm_dtRow.Item("調理指示_料理").ToString
            End If
            ' Text made only of whitespace counts as no instruction.
            If str.Trim.Length = 0 Then
                Exit Function
            End If

            ' 調理指示の内容を１行ずつ追加していく
            Dim chours() As String = pro_clsCom.fncGetNewLineText(str, 32)

            ' Each piece returned by fncGetNewLineText, called with 32, becomes one printed row in
            ' the instruction column.
            For i As Integer = 0 To chours.Length - 1
                prm_arrChouriShiji.Add(chours(i))
            Next
            fncGetChouriShijiInfo = prm_arrChouriShiji.Count

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '列構造
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Header columns; shisetsu and konDate share column 1, and title and sel share column 5,
        ''' but they are written on different rows.
        ''' </summary>
        title = 5               '帳票名
        shisetsu = 1            '施設名(条件)
        konDate = 1             '献立日
        sel = 5                 '買選択(条件)
        print_date = 14         '印刷日付
        ouin = 11               '押印欄
        ouin_offx = 3           '押印欄枠外インデント 
    End Enum


    ''' <summary>
    ''' Row and column limits of the sheet layout used for paging and borders.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1    'データ行開始位置(ヘッダー)
        row_start_item = 7      'データ行開始位置(データ)
        ''' <summary>
        ''' row_max is the row count of the first page and row_max_m that of each later page, as
        ''' subNewPageTimeKbn and the border placement use them.
        ''' </summary>
        row_max = 66            'データの最大行数 
        row_max_m = 60
        col_max = 14

        max_nyushosha_cnt = 5
    End Enum

    '集計単位(列)
    Private Enum c_list_col As Integer
        ''' <summary>
        ''' Detail columns. chourishiji shares column 10 with nyuusyosha_1; the two are written
        ''' under different print numbers, so they do not meet on one sheet.
        ''' </summary>
        time = 1            'タイトル
        subt_syo = 2        '総数　小
        syo_syo = 3         '　小
        syokusyu = 4        '食種　小
        kon_nm = 5          '料理名　小
        hitori_tani = 6     '一人単位
        hitori_g = 7        '一人g数
        siyou_ryo = 8       '使用量
        siyou_tani = 9      '使用量単位
        nyuusyosha_1 = 10   '入所者区分1
        nyuusyosha_2 = 11   '入所者区分2
        nyuusyosha_3 = 12   '入所者区分3
        nyuusyosha_4 = 13   '入所者区分4
        nyuusyosha_5 = 14   '入所者区分5

        '調理指示
        chourishiji = 10
    End Enum

    ''' <summary>
    ''' ryo marks a dish line and shn a food line of a dish group; these are the two kinds the
    ''' Select Case blocks in this class handle.
    ''' </summary>
    Protected Enum c_data_kbn
        tmk = 1
        ryo = 2
        shn = 3
        spc = 4
    End Enum

    '****************************************************************************************************************************
    'Structure名：抽出条件
    'フィールド内容：施設情報・使用日付・食種情報・選択情報・時間区分（複数）・アレルギーのマークの有無・出力タイプ
    '説明：抽出条件用の構造体
    '****************************************************************************************************************************
    Protected Structure srtCdtn
        ''' <summary>
        ''' Conditions set by subSetCondition and read by the query, the header and the output code.
        ''' </summary>
        Dim srtShisetsu As CdtnSub_No
        Dim srtShokushu As CdtnSub_No '食種
        Dim srtEda As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        Dim intTimeKbn() As Integer
        Dim blnAlrMark As Boolean
        Dim intOutputType As Integer
        Dim ePrintKind As clsEnum.e_print_kind 'プレビュー区分
    End Structure

    '****************************************************************************************************************************
    'Structure名：ヘッダー文字列保持用構造体
    'フィールド内容：ヘッダー文字列ItemName・ヘッダー文字列ItemValue
    '説明：帳票の改ページ時にヘッダー文字をセットするために保持する必要がある
    '****************************************************************************************************************************
    Protected Structure srtPrintInfo
        ''' <summary>
        ''' One block per date and time division. PrintInfoGD maps the padded display-order key to a
        ''' list of dish groups, and each group is an ArrayList of srtPrintInfoRow that starts with
        ''' a ryo line.
        ''' </summary>
        Dim strKey As String
        Dim strHeader As String
        Dim PrintInfoGD As SortedList(Of String, System.Collections.ArrayList)
    End Structure

    '****************************************************************************************************************************
    'Structure名：食事作成
    'フィールド内容：食数見出し作成
    '説明：帳票の明細データの保持に用います
    '****************************************************************************************************************************
    Protected Structure srtPrintInfoRow
        ''' <summary>
        ''' This is a value type, so code that edits a line taken from an ArrayList is working on a
        ''' copy and must store it back.
        ''' </summary>
        Dim intKbn As c_data_kbn
        Dim strKonNm As String
        Dim blnAlrFlg As Boolean
        Dim dblHitoriBunG As Double
        Dim dblHitoriBun As Double
        Dim strHitoriTaniNm As String
        Dim intHitoriTaniCd As Integer
        Dim strShiyouTani As String 'oo個とかのデータを持つ
        Dim dblShiyouryo As Double
        ''' <summary>
        ''' Usage grams for resident categories 1 to 5. Merges add them together, and their sum
        ''' divided by dblKanzan is the printed usage.
        ''' </summary>
        Dim dblJyunSiyouryo1 As Double
        Dim dblJyunSiyouryo2 As Double
        Dim dblJyunSiyouryo3 As Double
        Dim dblJyunSiyouryo4 As Double
        Dim dblJyunSiyouryo5 As Double
        Dim dblKanzan As Double
        Dim arrShokushuLIst As ArrayList
        Dim arrChouriShiji As ArrayList '調理指示　NuLLだったらブランク
    End Structure

    '****************************************************************************************************************************
    'Structure名：両食作成
    'フィールド内容：食数見出し作成
    '説明：料理タブの内容データ,汁物タブの内容データの保持に用います
    'フィールド内容：食種区分
    '****************************************************************************************************************************
    Protected Structure srtRyoShokusu
        ''' <summary>
        ''' Per-diet total built while one dish group is printed.
        ''' </summary>
        Dim intShokushuKbn As Integer
        Dim strShokushuNm As String
        Dim intShokusu As Integer
    End Structure

    '****************************************************************************************************************************
    'Structure名：食数情報
    'フィールド内容：施設・食種・時間区分
    '説明：重複を除去する為の身分証明書
    'フィールド内容：食数
    '****************************************************************************************************************************
    Protected Structure srtShokusuInfo
        ''' <summary>
        ''' One entry per source dish group; intShokusuu is that row's 人数計.
        ''' </summary>
        Dim intShisetsu As Integer
        Dim intShokushu As Integer
        Dim intTimeKbn As Integer
        Dim intShokusuu As Integer
    End Structure

    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' Passed to subSetRowStart to set where the detail rows begin.
    ''' </summary>
    Protected Const pro_conTimekbnMax As Integer = 7
    Private Const c_Line_Col As xlColor = xlColor.Black     '罫線色
    Protected pro_srtCdtn As srtCdtn 'イベント一覧・印刷抽出条件
    ''' <summary>
    ''' Blocks of the date being processed; cleared after each date is written.
    ''' </summary>
    Protected pro_PrintInfo As New ArrayList
    ''' <summary>
    ''' Replaced in fncOvrInitBefore by one name per resident-category row.
    ''' </summary>
    Protected pro_Nyusyosha(0) As String

End Class
