' Prints a month-by-month nutrient list for one facility and branch. subSetCondition must run
' first: it stores the facility, branch, year-month range, menu kind and leftover setting in
' pri_srtCdtn, and widens the months to a full day range that the query and the day counts read.
' The overrides then fetch the planned or actual menu rows, write the header, and walk the rows in
' one pass. In that pass they sum per-person amounts and nutrient values for each month and for
' the whole period. Each month takes a pair of rows, with heat-type (熱量系) values above and main
' values below, and pro_intRowCnt steps by two per month. After the last month, footer rows 32 to
' 37 receive totals, averages, standards and fulfilment rates.
Imports AdvanceSoftware.VBReport7

Public Class clsPrintEiyoList_Y : Inherits clsBasePrint

    ' 印刷条件群構造体
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Rows 8 through 36 get per-nutrient decimal formatting in subPageFormat; 8 is also
    ''' c_list.row_start_item, the first month row.
    ''' </summary>
    Protected pro_intRowStartItem As Integer = 8 ' 明細開始行
    Protected pro_intRowEndEiyoFmt As Integer = 36 ' 栄養部分書式をセットする終端行

    ''' <summary>
    ''' Right edge of the thin bottom border that subSetMeisai draws under each month's main row,
    ''' from column 1 to column 18.
    ''' </summary>
    Protected pro_intColMax As Integer = 18 ' 項目列の数

    ''' <summary>
    ''' Columns 1 to 3 hold the month, the day count and the per-person amount; nutrient i goes to
    ''' column 4 + i.
    ''' </summary>
    Protected pro_intCol_month As Integer = 1  ' 月
    Protected pro_intCol_daycnt As Integer = 2  ' 提供日数
    Protected pro_intCol_hitorig As Integer = 3  ' 一人1食群量
    Protected pro_intCol_eiyo_start As Integer = 4  ' 栄養項目開始列（一人1食群量の次の項目）
    Protected pro_intCol_eiyo_interval As Integer = 1  '栄養素範囲

    ''' <summary>
    ''' goukei_day and goukei are both row 33: the footer puts the period day total in the month
    ''' column and the summed values in the other columns of that same row.
    ''' </summary>
    Protected pro_intRow_goukei_day As Integer = 33 ' 合計行(33)
    Protected pro_intRow_goukei As Integer = 33 ' 合計行(33)
    Protected pro_intRow_average As Integer = 35 ' 平均行(35)
    Protected pro_intRow_kijun As Integer = 36  ' 基準量行(36)
    ''' <summary>
    ''' Row 37 is also reached as goukei_day + 4 when heat-type nutrients are written in
    ''' subSetFooterData.
    ''' </summary>
    Protected pro_intRow_juusoku As Integer = 37 ' 充足率行(37)

    Protected pro_blnNetuEiyo As Boolean = True  ' 熱量系栄養素
#Region "列挙体"

    ''' <summary>
    ''' Row 1 starts the header and row 8 is the first month row; col_max repeats the 18 of
    ''' pro_intColMax.
    ''' </summary>
    Private Enum c_list
        ' 行
        row_start_header = 1
        row_start_item = 8
        row_start_footer = 32
        ' 列
        col_max = 18
    End Enum

    ''' <summary>
    ''' konday and shurui share column 1 because they go on different header rows, 2 and 3.
    ''' </summary>
    Private Enum c_list_col
        ' タイトル
        title = 7
        ' ヘッダー部分
        konday = 1
        shurui = 1
        eda = 4
        zanshoku = 7
        school = 16
        printymd = 18
        ouin = 14
        ' 明細部分
        month = 1  ' 月
        daycnt = 2  ' 提供日数
        hitorig = 3  ' 一人1食群量
        eiyo_start = 4  ' 栄養項目開始列（一人1食群量の次の項目）
        eiyo_interval = 1  '栄養素範囲
    End Enum

    ''' <summary>
    ''' These values mirror the Protected row fields, but the monthly row step and the heat-type
    ''' footer cells read the enum, so changing only the fields in a subclass leaves those positions
    ''' where they are.
    ''' </summary>
    Private Enum c_list_row
        ' 合計・基準量・充足率
        goukei_day = 33 ' 合計行(33)
        goukei = 33 ' 合計行(33)
        average = 35 ' 平均行(35)
        kijun = 36  ' 基準量行(36)
        juusoku = 37 ' 充足率行(37)
    End Enum

#End Region

#Region "構造体"

    ''' <summary>
    ''' srtDate_YM keeps the yyyyMM range as entered, for the header; srtDate holds the widened
    ''' yyyyMMdd range, used by the query and the period day count.
    ''' </summary>
    Private Structure srtCdtn
        Public srtSchool As CdtnSub_No
        Public srtEda As CdtnSub_No
        Public srtDate_YM As CdtnSub_RangeDt
        Public srtDate As CdtnSub_RangeDt
        Public intKonKind As clsEnum.e_kon_kind
        Public strKonKindNm As String
        Public intZanshoku As clsEnum.e_zanshoku
    End Structure

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">フォーム(frmBasePrintOrg)</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As ComCalLib.frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' 印刷条件セット
    ''' </summary>
    ''' <param name="prm_intSchoolNo">施設コード</param>
    ''' <param name="prm_strSchoolNm">施設名称</param>
    ''' <param name="prm_intEdaNo">枝番コード</param>
    ''' <param name="prm_strEdaNm">枝番名称</param>
    ''' <param name="prm_strDateS">献立開始年月</param>
    ''' <param name="prm_strDateE">献立終了年月</param>
    ''' <param name="prm_intKonKind">献立種別</param>
    ''' <param name="prm_strKonKindNm">献立種別（文字列）</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                               ByVal prm_intKonKind As clsEnum.e_kon_kind, ByVal prm_strKonKindNm As String, _
                               ByVal prm_intZanshoku As clsEnum.e_zanshoku)

        ' 施設名称
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm

        ' 枝番名称
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm

        ' 献立年月範囲
        pri_srtCdtn.srtDate_YM.strS = prm_strDateS
        ' Stored as given in yyyyMM form; subOvrHeadItemSet prints this pair on row 2.
        pri_srtCdtn.srtDate_YM.strE = prm_strDateE

        ' 献立日範囲 
        ' ※日付の計算がある為、献立日範囲を確定しておく
        pri_srtCdtn.srtDate.strS = prm_strDateS & "01"

        ' The start becomes day 01 of the first month and the end the last day of the last month,
        ' both as yyyyMMdd text, so every later range covers whole months (start yyyyMM gives
        ' yyyyMM01).
        pri_srtCdtn.srtDate.strE = _
            pro_clsDate.fncGetMonthLastDay(prm_strDateE, clsEnum.e_date_type.text, "yyyyMMdd")


        ' 献立種別
        pri_srtCdtn.intKonKind = prm_intKonKind

        ' 献立種別（文字列）
        pri_srtCdtn.strKonKindNm = prm_strKonKindNm
        '残食
        pri_srtCdtn.intZanshoku = prm_intZanshoku

    End Sub

    ''' <summary>
    ''' 初期処理前
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Row 8 follows the unit row 7 that subOvrHeadItemSet writes last.
        Try

            ' 開始行は
            subSetRowStart(c_list.row_start_item)

            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this class and method added to its route and is rethrown
            ' unchanged; every catch pair in the class follows this pattern.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with its message, the original as inner exception,
            ' and this class and method name, so this method lets out only ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' データテーブル取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As Data.DataTable
        Try

            Dim kind As clsEnum.e_data_kind  ' 献立区分
            Dim strT_Name As String = ""
            Dim strSql_Where As String = "" ' SQL Where用文字列

            '献立種別が実施の場合、実施献立のデータを取得する
            If pri_srtCdtn.intKonKind = clsEnum.e_kon_kind.jisseki Then
                ' Only the jisseki kind reads the actual-menu data kind and table T_献立実績; every
                ' other menu kind falls to the planned table T_献立予定.
                kind = clsEnum.e_data_kind.p_Print4_jsk
                strT_Name = "T_献立実績"
            Else
                kind = clsEnum.e_data_kind.p_Print4_yti
                strT_Name = "T_献立予定"
            End If

            ' データテーブルを作る。
            strSql_Where = pro_clsPrintFunc.fncGetSqlWhere(strT_Name, _
                                                    pri_srtCdtn.srtSchool.intNo, _
                                                    pri_srtCdtn.srtEda.intNo, _
                                                    pri_srtCdtn.srtDate.strS, _
                                                    pri_srtCdtn.srtDate.strE)

            ' The where clause uses the widened day range from subSetCondition, so rows arrive for
            ' whole months of the selected facility and branch.
            Return pro_clsDb.fncGetTblData(kind, "", _
                                       strSql_Where, _
                                       "")

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Itemシートに値をセットする処理
    ''' </summary>
    ''' <remarks>Itemに値をセットする処理は、ここに記述する
    ''' </remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intX As Integer = 0 ' Ｘ座標
            Dim intY As Integer = 0 ' Ｙ座標
            Dim strWork As String ' 編集用文字列
            ' Step from one header row to the next.
            Const intBlank As Integer = 1 '半角スペース用

            '---------------------------
            ' ヘッダー部分
            '---------------------------
            ' Y座標セット
            intY = c_list.row_start_header
            ' タイトル
            ' XXXX名表
            subHeadItemSetTitle(c_list_col.title, intY, "")

            ' The stamp area sits on row 1 beside the title, at column 14.
            subHeadItemSetOuin(c_list_col.ouin, intY)

            ' 年月
            intY += intBlank
            ' Row 2 shows the year-month range as entered, not the widened day range.
            strWork = fncGetYmdJp(pri_srtCdtn.srtDate_YM, False, False)
            subHeadItemSetItem(c_list_col.konday, intY, strWork, False)

            ' Row 3 carries the print date, menu kind, branch name, leftover label and facility
            ' name.
            intY += intBlank

            ' 印刷日時
            subHeadItemSetPrintDate(c_list_col.printymd, intY)

            ' 献立種別
            subHeadItemSetItem(c_list_col.shurui, intY, pri_srtCdtn.strKonKindNm, False)

            ' 枝番名
            subHeadItemSetItem(c_list_col.eda, intY, pri_srtCdtn.srtEda.strNm, False)

            ' 残食
            If pri_srtCdtn.intZanshoku = clsEnum.e_zanshoku.yes Then
                ' The leftover label is written only when leftovers are included.
                subHeadItemSetItem(c_list_col.zanshoku, intY, pro_conZanshoku, False)
            End If

            ' 施設名称
            subHeadItemSetItem(c_list_col.school, intY, pri_srtCdtn.srtSchool.strNm, False)

            ' 栄養素名
            intY = intY + 2
            ' intY is 5 here (3 + 2), so nutrient names fill row 5 from column 4, one column per
            ' nutrient.
            subHeadItemSetEiyoNm(intY, c_list_col.eiyo_start, c_list_col.eiyo_interval)

            ' 単位行
            intY += 2
            ' Units land on row 7 (5 + 2), the last header row before month row 8.
            subHeadItemSetEiyoTani(intY, c_list_col.eiyo_start, c_list_col.eiyo_interval)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Control-break over the rows: the first six characters of 献立日 (yyyyMM) identify the month,
    ''' and a change of month flushes the previous month's sums to the sheet.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)


        Dim dblFtrHitoriG As Double ' フッター用一人当り単価
        Dim dblHitoriG As Double ' 一人当り単価
        Dim dblBrkHitoriG As Double ' グループ用一人当り単価
        ' Current month sums, indexed like pro_srtEiyoInfo; the dblFtr arrays keep the same sums
        ' for the whole period and are never reset.
        Dim dblBrkEiyo() As Double '栄養素（６項目）
        Dim dblBrkEiyoNetu() As Double '栄養素（３項目）
        Dim dblFtrEiyo() As Double ' フッター用栄養素（６項目）
        Dim dblFtrEiyoNetu() As Double ' フッター用栄養素（３項目）
        Dim strNowYm As String '読込み中の年月
        Dim strBrkYm As String 'グループ変換時の年月
        Dim dblEiyo() As Double  'DBから取得した栄養情報（９項目）
        Dim dblEiyoNetu() As Double 'DBから取得した栄養情報（３項目）
        Dim dr As DataRow
        Dim intRowCnt As Integer
        Dim lngCnt As Integer
        Dim clsExp As clsShard.ThrowException
        Dim clsExc As System.Exception
        Try

            '==============================================================
            'グループ処理
            '==============================================================
            strNowYm = ""
            strBrkYm = ""

            ' ReDim with upper bound pro_intEiyoMax gives one more slot than the 0 to
            ' pro_intEiyoMax - 1 loops use; every slot starts at zero.
            ReDim dblBrkEiyo(pro_intEiyoMax)
            ReDim dblBrkEiyoNetu(pro_intEiyoMax)
            ReDim dblFtrEiyo(pro_intEiyoMax)
            ReDim dblFtrEiyoNetu(pro_intEiyoMax)

            ' ページ番号を「1」とする。
            subPageFormat()

            ' If fncPrgrsBarCountUp returns False the Sub exits inside the loop, so the month
            ' being collected and the footer are never written.
            For intRowCnt = 0 To prm_dt.Rows.Count - 1

                dr = prm_dt.Rows(intRowCnt)

                ' 献立日から読込み中の年月を取得する。
                strNowYm = Left(CStr(dr.Item("献立日")), 6).ToString()

                ' The empty check skips the first row, when no month has been collected yet. Rows
                ' of one month must be contiguous, because a month that reappears later would get
                ' a second row pair.
                If (strNowYm <> strBrkYm) And strBrkYm <> "" Then

                    ' データセット
                    subSetMeisai(strBrkYm, dblBrkHitoriG, dblBrkEiyo, dblBrkEiyoNetu)

                    ' 変数の初期化
                    dblBrkHitoriG = 0

                    ' Erase followed by ReDim gives a new zeroed array; the heat-type array is
                    ' zeroed by ReDim alone.
                    Erase dblBrkEiyo
                    ReDim dblBrkEiyo(pro_intEiyoMax)
                    ' Next, pro_intRowCnt moves by 35 - 33 = 2. The first month writes rows R and
                    ' R + 1, and the next month writes R + 2 and R + 3.
                    ReDim dblBrkEiyoNetu(pro_intEiyoMax)

                    ' 行カウントアップ
                    pro_intRowCnt += c_list_row.average - c_list_row.goukei_day

                End If


                '栄養情報を取得する
                '残食含めるorなし
                dblEiyo = fncGetEiyo(pro_srtEiyoInfo, dr.Item("献立日").ToString, False, dblHitoriG)
                ' Each date is read twice. The first call has the heat flag False and also returns
                ' the per-person amount in dblHitoriG; this call uses pro_sys_inf.netu and omits
                ' that argument, so dblHitoriG keeps the first value.
                dblEiyoNetu = fncGetEiyo(pro_srtEiyoInfo, dr.Item("献立日").ToString, pro_sys_inf.netu)

                '一人1食群量を加算
                dblBrkHitoriG += dblHitoriG
                ' The same amount goes into both the month sum and the period sum.
                dblFtrHitoriG += dblHitoriG

                '栄養素を計算
                For lngCnt = 0 To pro_intEiyoMax - 1

                    '熱量系栄養素を加算
                    If pro_srtEiyoInfo(lngCnt).netu_no > 0 Then
                        ' Heat-type sums grow only for nutrients with netu_no above zero; other
                        ' slots stay 0.
                        dblBrkEiyoNetu(lngCnt) += dblEiyoNetu(lngCnt)
                        dblFtrEiyoNetu(lngCnt) += dblEiyoNetu(lngCnt)
                    End If

                    '栄養素を加算
                    dblBrkEiyo(lngCnt) += dblEiyo(lngCnt)
                    dblFtrEiyo(lngCnt) += dblEiyo(lngCnt)

                Next

                ' The running sums are rounded to each nutrient's decimals after every row, so the
                ' rounding applies to each partial total; the heat-type sums are not rounded here.
                dblBrkEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblBrkEiyo, pro_srtEiyoInfo)
                dblFtrEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblFtrEiyo, pro_srtEiyoInfo)

                'ブレイク判定用の値を格納
                strBrkYm = strNowYm

                'プログレスバー更新・キャンセルチェック
                If Not fncPrgrsBarCountUp() Then Exit Sub

            Next

            ' データセット
            subSetMeisai(strBrkYm, dblBrkHitoriG, dblBrkEiyo, dblBrkEiyoNetu)

            'フッター作成
            subSetFooter(dblFtrHitoriG, dblFtrEiyo, dblFtrEiyoNetu)

        Catch clsExp
            clsExp.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch clsExc
            Throw New clsShard.ThrowException(clsExc.Message, clsExc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Sub

    ''' <summary>
    ''' For each nutrient, applies its deci_keta to its column 4 + i over rows 8 to 36, which spans
    ''' the month rows and the footer up to the standard row.
    ''' </summary>
    Protected Sub subPageFormat()

        Dim intCnt As Integer   ' ループカウンタ
        Dim clsExp As clsShard.ThrowException
        Dim clsExc As System.Exception

        Try
            'セルの書式（小数点以下桁数）を設定
            For intCnt = 0 To pro_intEiyoMax - 1
                subCellFormat(pro_intCol_eiyo_start + intCnt, pro_intRowStartItem, _
                 pro_intCol_eiyo_start + intCnt, pro_intRowEndEiyoFmt, pro_srtEiyoInfo(intCnt).deci_keta)
            Next
        Catch clsExp
            clsExp.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch clsExc
            Throw New clsShard.ThrowException(clsExc.Message, clsExc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Gets one date's nutrient values from fncGetKonEiyoka for the stored facility, branch, menu
    ''' kind and leftover setting. prm_hitoriBunG is passed ByRef into that call, so whatever the
    ''' call writes to it reaches the caller.
    ''' </summary>
    Private Function fncGetEiyo(ByVal prm_strEiyoInfo() As clsShard.srtEiyoka, ByVal prm_strDate As String, ByVal prm_blnNetu As Boolean, Optional ByRef prm_hitoriBunG As Double = 0) As Double()

        Dim dblEiyo() As Double '栄養情報（２３項目）
        Dim clsExp As clsShard.ThrowException
        Dim clsExc As System.Exception
        Try
            'NEW栄養素計算
            '単品
            dblEiyo = pro_clsCom.fncGetKonEiyoka(prm_strEiyoInfo, _
                                      pri_srtCdtn.srtSchool.intNo, _
                                      pro_timeKbn, _
                                      pro_shokushuKbn, _
                                      pri_srtCdtn.srtEda.intNo, _
                                      prm_strDate, _
                                      , _
                                      prm_blnNetu, _
                                      prm_hitoriBunG, _
                                      pri_srtCdtn.intKonKind, _
                                      pri_srtCdtn.intZanshoku, _
                                      "")
            ' Rounding uses pro_srtEiyoInfo, not the prm_strEiyoInfo argument.
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyo, pro_srtEiyoInfo)

        Catch clsExp
            clsExp.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch clsExc
            Throw New clsShard.ThrowException(clsExc.Message, clsExc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' データセット
    ''' </summary>
    ''' <param name="prm_strYm"></param>
    ''' <param name="prm_dblHitoriG"></param>
    ''' <param name="prm_dblEiyo"></param>
    ''' <param name="prm_dblEiyoNetu"></param>
    ''' <param name="prm_lngDayCnt"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub subSetMeisai(ByVal prm_strYm As String, _
                                       ByVal prm_dblHitoriG As Double, _
                                       ByVal prm_dblEiyo() As Double, _
                                       ByVal prm_dblEiyoNetu() As Double, _
                                       Optional ByVal prm_lngDayCnt As Long = -1)

        ' Writes one month as a row pair: main values on pro_intRowCnt + 1 and heat-type values on
        ' pro_intRowCnt. pro_intRowCnt itself is not changed here; subOvrDataSet moves it.
        Dim lngDayCnt As Long '日数

        Dim strToDate As String 'シュミレーション用終了年月日
        Dim strFromDate As String 'シュミレーション用開始年月日
        Dim intCnt As Integer     ' 栄養素ループカウンタ
        Dim clsExp As clsShard.ThrowException
        Dim clsExc As System.Exception
        ' prm_strYm is yyyyMM, so Substring(4, 2) takes the month, and Integer.Parse drops the
        ' leading zero (04 prints as 4 in column 1).
        Try

            ' 月
            subDataItemSet(pro_intCol_month, pro_intRowCnt + 1, _
                                    Integer.Parse(prm_strYm.Substring(4, 2)))

            '提供日数
            lngDayCnt = 0

            ' The default -1 means the days are counted: menu days for this facility, branch and
            ' kind from day 01 to the month's last day. Any other value is printed as given.
            If prm_lngDayCnt = -1 Then
                strFromDate = prm_strYm & "01"
                strToDate = pro_clsDate.fncGetMonthLastDay(prm_strYm, clsEnum.e_date_type.text, "yyyyMMdd")
                lngDayCnt = pro_clsPrintFunc.fncGetKonCnt(pri_srtCdtn.srtSchool.intNo, _
                                          pri_srtCdtn.srtEda.intNo, _
                                          strFromDate, _
                                          strToDate, _
                                          pri_srtCdtn.intKonKind)
            Else
                lngDayCnt = prm_lngDayCnt
            End If
            subDataItemSet(pro_intCol_daycnt, pro_intRowCnt + 1, lngDayCnt)

            '------------------------
            ' 一人1食群量
            '------------------------
            subDataItemSet(pro_intCol_hitorig, pro_intRowCnt + 1, prm_dblHitoriG)

            '------------
            ' 栄養項目
            '------------
            For intCnt = 0 To pro_intEiyoMax - 1
                'NEW栄養素計算
                If pro_sys_inf.netu Then
                    ' Heat-type values go one row higher, and only when the system heat setting is
                    ' on and the nutrient has netu_no above zero; other nutrients get nothing
                    ' written on that row.
                    If pro_srtEiyoInfo(intCnt).netu_no > 0 Then
                        ' 行カウントアップ無し
                        subDataItemSet(c_list_col.eiyo_start + intCnt, pro_intRowCnt, prm_dblEiyoNetu(intCnt))
                    End If
                End If

                ' Main nutrient values share the lower row with the month, day count and
                ' per-person amount, and that row receives the bottom border.
                subDataItemSet((pro_intCol_eiyo_start + intCnt), pro_intRowCnt + 1, prm_dblEiyo(intCnt))
            Next

            ' 線を引く
            subSetLineBottom(c_list_col.month, pro_intColMax, pro_intRowCnt + 1, BorderStyle.Thin, , False)

        Catch clsExp
            clsExp.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch clsExc
            Throw New clsShard.ThrowException(clsExc.Message, clsExc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' フッター部分のデータセット
    ''' </summary>
    ''' <param name="prm_dblHitoriG"></param>
    ''' <param name="prm_dblEiyo"></param>
    ''' <param name="prm_dblEiyoNetu"></param>
    ''' <remarks></remarks>
    Private Sub subSetFooter(ByVal prm_dblHitoriG As Double, _
                             ByVal prm_dblEiyo() As Double, _
                             ByVal prm_dblEiyoNetu() As Double)

        ' The footer's day count covers the whole widened period in one count rather than summing
        ' the monthly counts.
        Dim dblKijunHitorig As Double  ' 基準量用一人当り単価
        Dim dblKijun() As Double  ' 基準量用栄養素
        Dim lngDayCnt As Long ' 日数

        Dim clsExp As clsShard.ThrowException
        Dim clsExc As System.Exception
        Try
            ' 日数
            lngDayCnt = 0
            ' Counted from srtDate.strS to srtDate.strE, the first and last days of the selected
            ' months.
            lngDayCnt = pro_clsPrintFunc.fncGetKonCnt(pri_srtCdtn.srtSchool.intNo, _
                                                     pri_srtCdtn.srtEda.intNo, _
                                                     pri_srtCdtn.srtDate.strS, _
                                                     pri_srtCdtn.srtDate.strE, _
                                                     pri_srtCdtn.intKonKind)

            dblKijun = pro_clsCom.fncGetKijun(pro_srtEiyoInfo, pri_srtCdtn.srtSchool.intNo, Nothing, dblKijunHitorig)
            subSetFooterData(lngDayCnt, dblKijunHitorig, dblKijun, prm_dblHitoriG, prm_dblEiyo, prm_dblEiyoNetu)

        Catch clsExp
            clsExp.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch clsExc
            Throw New clsShard.ThrowException(clsExc.Message, clsExc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' フッター行データセット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subSetFooterData(ByVal prm_lngDayCnt As Long, _
                                            ByVal prm_dblKijunHitorig As Double, _
                                            ByVal prm_dblKijun() As Double, _
                                            ByVal prm_dblHitoriG As Double, _
                                            ByVal prm_dblEiyo() As Double, ByVal prm_dblEiyoNetu() As Double)
        ' Footer layout per column: row 33 total, row 35 average, row 36 standard, row 37
        ' fulfilment rate. Heat-type nutrients also use rows 32 and 34.
        Dim dblKei As Double '計算用
        Dim dblJuusoku As Double '充足率
        Dim intCnt As Integer
        Dim clsExp As clsShard.ThrowException
        Dim clsExc As System.Exception
        Try

            dblKei = 0
            ' The day total goes into the month column (1) of row 33, the same row as the summed
            ' values.
            dblJuusoku = 0

            ' --------------------------------------
            ' 合計部分
            ' --------------------------------------
            ' 日数合計
            subDataItemSet(pro_intCol_month, pro_intRow_goukei_day, prm_lngDayCnt)

            ' 一人一食群量
            subDataItemSet(pro_intCol_hitorig, pro_intRow_goukei, _
                                    prm_dblHitoriG)

            ' The average is the total spread over the period's day count by fncGetHeikin, with 2
            ' decimals for the per-person amount.
            dblKei = pro_clsPrintFunc.fncGetHeikin(prm_dblHitoriG, prm_lngDayCnt, 2)
            subDataItemSet(pro_intCol_hitorig, pro_intRow_average, dblKei)

            ' 基準量計算
            subDataItemSet(pro_intCol_hitorig, pro_intRow_kijun, prm_dblKijunHitorig)

            '充足率
            dblJuusoku = pro_clsPrintFunc.fncGetJusokuRitu(dblKei, prm_dblKijunHitorig)
            ' The rate compares the average, not the total, with the standard amount.
            subDataItemSet(pro_intCol_hitorig, pro_intRow_juusoku, dblJuusoku)

            '栄養素
            For intCnt = 0 To pro_intEiyoMax - 1
                ' Each nutrient's average is rounded to its own deci_keta before its rate is taken
                ' from it.
                subDataItemSet(pro_intCol_eiyo_start + intCnt, pro_intRow_goukei, prm_dblEiyo(intCnt))

                dblKei = pro_clsPrintFunc.fncGetHeikin(prm_dblEiyo(intCnt), prm_lngDayCnt, Me.pro_srtEiyoInfo(intCnt).deci_keta)
                subDataItemSet(pro_intCol_eiyo_start + intCnt, pro_intRow_average, dblKei)

                ' 基準量計算
                subDataItemSet(pro_intCol_eiyo_start + intCnt, pro_intRow_kijun, prm_dblKijun(intCnt))

                dblJuusoku = pro_clsPrintFunc.fncGetJusokuRitu(dblKei, prm_dblKijun(intCnt))

                subDataItemSet(pro_intCol_eiyo_start + intCnt, pro_intRow_juusoku, dblJuusoku)
                '熱量系栄養素(3)
                If pro_sys_inf.netu Then
                    ' For heat-type nutrients, the heat total goes on row 32 (33 - 1) and its
                    ' average on row 34 (33 + 1), just above the main total and average.
                    If pro_srtEiyoInfo(intCnt).netu_no > 0 Then

                        subDataItemSet(c_list_col.eiyo_start + intCnt, _
                    c_list_row.goukei_day - 1, prm_dblEiyoNetu(intCnt))

                        dblKei = pro_clsPrintFunc.fncGetHeikin(prm_dblEiyoNetu(intCnt), _
                        prm_lngDayCnt, _
                        Me.pro_srtEiyoInfo(intCnt).deci_keta)

                        subDataItemSet(c_list_col.eiyo_start + intCnt, _
                            c_list_row.goukei_day + 1, dblKei)

                        ' The heat-type rate uses the same standard amount as the main rate for
                        ' that nutrient.
                        dblJuusoku = pro_clsPrintFunc.fncGetJusokuRitu(dblKei, prm_dblKijun(intCnt))

                        ' 33 + 4 is 37, the rate row already written above, so for these nutrients
                        ' the rate from the heat-type average replaces the one from the main
                        ' average.
                        subDataItemSet(c_list_col.eiyo_start + intCnt, _
                            c_list_row.goukei_day + 4, dblJuusoku)

                    End If
                End If

            Next

        Catch clsExp
            clsExp.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch clsExc
            Throw New clsShard.ThrowException(clsExc.Message, clsExc, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 残食
    ''' </summary>
    ''' <param name="prm_intZanshoku">The prm_int zanshoku.</param>
    Protected Sub subSetCdtnZanshoku(ByVal prm_intZanshoku As clsEnum.e_zanshoku)
        ' Changes only the leftover setting stored by subSetCondition. The header label and
        ' fncGetEiyo both read this value.
        pri_srtCdtn.intZanshoku = prm_intZanshoku
    End Sub

End Class
