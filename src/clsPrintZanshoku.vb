' Builds a leftover report with one page per 献立日, placing up to five facilities side by side in
' column blocks four columns wide. fncOvrInitBefore runs subGetSstInfo to fix the facility order,
' and fncOvrGetDataTable then limits the query to those facility numbers and sorts by 献立日.
' subOvrDataSet buffers the dish rows of one facility and date in pri_PrintInfoSst. At each change
' it starts a fresh buffer with subClearBuf and subSetShsInfo and writes the previous one through
' subOutputSst and subOutputLine. subSetCondition must be called before printing, and
' subGetSstInfo must run before subClearBuf, which looks positions up in pri_ListSstIdx.
Imports ComCalLib.clsShard

Public Class clsPrintZanshoku
    Inherits clsBasePrint

    ''' <summary>
    ''' Only 献立日 is sorted on. subOvrDataSet flushes the buffer whenever the facility number
    ''' changes, so rows of one facility within a date need to be adjacent for the facility to print
    ''' as a single block.
    ''' </summary>
    Private Const pri_conOrder As String = "order:献立日"
    ''' <summary>
    ''' Caps the number of facility blocks; rows past the fifth in the facility query are ignored.
    ''' Block k covers columns 2+4k to 5+4k, so position 0 uses columns 2 to 5 and position 4 uses
    ''' columns 18 to 21.
    ''' </summary>
    Private Const pri_conSstMax As Integer = 5

    '列数定義
    Private Enum c_List

        '行数（ヘッダー）
        row_start_header = 1
        ''' <summary>
        ''' Facility names go on row 5. The totals row is written at row 21, while the dish lines
        ''' start at row 9.
        ''' </summary>
        row_start_header_m = 5

        '行数（明細）
        row_start_item = 9
        row_start_footer_m = 21

        'スパン
        col_span = 4
    End Enum

    '列位置定義
    Private Enum c_List_col
        '料理名
        kon_nm = 2

        '出来上がり重量
        d_jryou = 3

        '残食量
        z_jryou = 4

        '残食率
        zanritsu = 5
    End Enum

    '列位置定義
    Private Enum c_List_h_col
        '施設名
        school_nm = 2

        '定員
        j_nin = 3
        ''' <summary>
        ''' k_nin equals j_nin because both headcounts sit in the block's third column, on rows 6
        ''' and 7 respectively.
        ''' </summary>
        k_nin = 3
    End Enum

    '抽出条件 格納用構造体
    Private Structure srtCdtn
        '枝番
        Dim srtEda As CdtnSub_No

        '範囲日付
        Dim srtDate As CdtnSub_RangeDt
    End Structure

    ''' <summary>
    ''' Holds the branch and date range from subSetCondition; the branch number is also passed to
    ''' fncGetShs in subSetShsInfo.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

    '印刷用施設情報
    Private Structure srtPrintInfoSst
        ''' <summary>
        ''' intPos is the facility's 0-based print position from pri_ListSstIdx; multiplied by
        ''' col_span, it gives the column offset of its block. intJNin and decKNin take jitu_nin and
        ''' kan_nin from the fncGetShs result.
        ''' </summary>
        Dim intPos As Integer
        Dim intJNin As Integer
        Dim decKNin As Decimal

        ''' <summary>
        ''' PrintInfoLine holds one srtPrintInfoLine per dish in arrival order. PrintInfoTtl is the
        ''' 合計 row; it sums the two weights, and its ratio is filled in only by subOutputSst.
        ''' </summary>
        Dim PrintInfoLine As ArrayList
        Dim PrintInfoTtl As srtPrintInfoLine
    End Structure

    '印刷用施設情報
    Private Structure srtPrintInfoLine
        Dim strKonNm As String
        Dim decDRyou As Decimal
        Dim decZRyou As Decimal
        Dim decZRitsu As Decimal
    End Structure

    '印刷用施設情報
    Private pri_PrintInfoSst As srtPrintInfoSst

    '印刷用施設順格納
    Private pri_ListSstNo() As Integer

    '印刷用施設順格納
    Private pri_ListSstNm() As String

    ''' <summary>
    ''' Maps each facility number to its print position 0 to 4; it is rebuilt by subGetSstInfo and
    ''' read by subClearBuf.
    ''' </summary>
    Private pri_ListSstIdx As New Hashtable

    '-------------------------------------------------------------------------------
    '　機能：コンストラクタ
    '　引数：frmBasePrintOrg フォームインスタンス
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：設定された抽出条件をクラス変数に格納する
    '　引数：枝番、範囲日付
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Public Sub subSetCondition(ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String)
        '抽出条件の設定
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：データ取得前に処理したいことがあればここに記述する
    '　　　 行数・列数などの判断でvoid返したりしたい場合はここで判断すること
    '　　　 falseを返却すると処理中止
    '　引数：なし
    '　戻値：Boolean   【 True.実行継続 / False.実行中止 】
    '-------------------------------------------------------------------------------
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            '施設順情報を取得
            subGetSstInfo()

            Return True

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '　機能：施設及び印刷順の情報を取得する
    '　引数：なし
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Public Sub subGetSstInfo()

        ' Loads the facility list from data kind p_Print14 with no extra condition, keeping at
        ' most pri_conSstMax entries in query order.
        Try
            Dim strSql As String = ""
            Dim dtbData As DataTable

            'SQL発行
            dtbData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print14, "", "")

            Using dtbData

                '配列の初期化
                ReDim pri_ListSstNo(Math.Min(dtbData.Rows.Count, pri_conSstMax) - 1)
                ReDim pri_ListSstNm(Math.Min(dtbData.Rows.Count, pri_conSstMax) - 1)
                pri_ListSstIdx.Clear()

                For ii As Integer = 0 To dtbData.Rows.Count - 1

                    ' Stops after the fifth facility, so the arrays and the index table stay the
                    ' same length.
                    If ii >= pri_conSstMax Then Exit For

                    'データ行設定
                    Dim J As DataRow = dtbData.Rows(ii)

                    '施設番号
                    Dim intSstNo As Integer = Integer.Parse(J.Item("施設番号"))
                    pri_ListSstNo(ii) = intSstNo

                    '施設名
                    pri_ListSstNm(ii) = J.Item("施設名").ToString

                    ' Hashtable.Add throws on a repeated key, so a facility number that appears
                    ' twice in the result aborts the print through the handler below.
                    pri_ListSstIdx.Add(intSstNo, ii)
                Next
            End Using

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：データ抽出処理をオーバーライドする
    '　引数：なし
    '　戻値：DataTable
    '-------------------------------------------------------------------------------
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        ' This overload takes the whole pri_ListSstNo array, so only facilities that have a column
        ' block are fetched; pri_conOrder sorts the rows by 献立日.
        Try
            Dim strSql As String = ""

            '抽出条件WHERE句取得
            strSql = pro_clsPrintFunc.fncGetSqlWhere("T_献立料理", pri_ListSstNo, pri_srtCdtn.srtEda.intNo, _
                                                     pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)

            'SQL発行
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_jsk, "", strSql, "", pri_conOrder)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '　機能：ヘッダー項目設定処理をオーバーライドする
    '　引数：なし
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Protected Overrides Sub subOvrHeadItemSet()

        ' Title goes on row 1 at column 7; the branch name, print date and page number go on row 3
        ' at columns 5, 19 and 20.
        Try
            Dim intCtr As Integer = 1

            'タイトル
            subHeadItemSetTitle(7, intCtr)

            intCtr = 3
            '枝
            subHeadItemSetItem(5, intCtr, pri_srtCdtn.srtEda.strNm)

            '印刷日
            subHeadItemSetPrintDate(19, intCtr)

            'ページ
            subHeadItemSetPage(20, intCtr)

            '応援
            subHeadItemSetOuin(16, 1, 16)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：明細項目設定処理をオーバーライドする
    '　引数：DataTable   データテーブル
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try
            Dim strLastKonDate As String
            ' strLastKonDate holds the previous 献立日 and intLastSstNo the previous facility number. -1
            ' marks that no facility is buffered yet.
            strLastKonDate = ""

            Dim intLastSstNo As Integer
            intLastSstNo = -1

            'データ作成
            For ii As Integer = 0 To prm_dt.Rows.Count - 1

                'データ行設定
                Dim j As DataRow = prm_dt.Rows(ii)

                Dim strKonDate As String
                strKonDate = j.Item("献立日").ToString()

                Dim intSstNo As Integer
                intSstNo = Integer.Parse(j.Item("施設番号"))

                '献立日または施設番号が変わったら前の施設を出力する
                If strKonDate <> strLastKonDate Or intSstNo <> intLastSstNo Then

                    ' When the date or facility changes, the buffered facility is written first;
                    ' the -1 start value skips this for the very first row. The buffer is then
                    ' pointed at the new facility's block, and its headcounts are fetched for that
                    ' date.
                    If intLastSstNo <> -1 Then

                        '施設ごとの出力
                        subOutputSst()

                    End If

                    'バッファのクリア
                    subClearBuf(intSstNo)

                    '施設情報を設定
                    subSetShsInfo(intSstNo, strKonDate)

                End If

                ' A new date after the first starts a fresh Sheet1 page. The previous facility was
                ' already flushed above, so it stays on the previous date's page. The header is
                ' then rewritten for the new date.
                If strKonDate <> strLastKonDate Then

                    If strLastKonDate <> "" Then
                        'ヘッダ出力前にページを改める
                        subNewPage("Sheet1")
                    End If

                    subOutputListHeader(strKonDate)

                End If

                ' Every record adds one dish line to the current facility's buffer and updates its
                ' weight totals.
                subAddRyoInfo(j)

                '今の献立日、施設番号を保持
                strLastKonDate = strKonDate
                ' These values decide whether the next record continues the same buffer or starts
                ' a new one.
                intLastSstNo = intSstNo

                'プログレスバーを進める場合はこのメソッドを呼ぶだけでＯＫ
                If fncPrgrsBarCountUp() = False Then
                    'キャンセルされたら処理を中断する
                    Return
                End If
            Next

            '最後の施設を出力
            subOutputSst()

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：バッファのクリア
    '　引数：既定値=>施設コード
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub subClearBuf(ByVal prm_intSstNo As Integer)

        Try
            'バッファのクリア
            Dim pri_PrintInfoLine As New srtPrintInfoLine
            ' The facility number has to be one loaded by subGetSstInfo, since its position in
            ' pri_ListSstIdx picks the output columns.
            Dim idx As Integer = Integer.Parse(pri_ListSstIdx(prm_intSstNo))

            pri_PrintInfoSst.intPos = idx
            pri_PrintInfoSst.intJNin = 0
            pri_PrintInfoSst.decKNin = 0
            ' A new list and a zeroed total row keep the previous facility's dishes and sums from
            ' carrying over; only the name 合計 is preset.
            pri_PrintInfoSst.PrintInfoLine = New ArrayList
            pri_PrintInfoSst.PrintInfoTtl = pri_PrintInfoLine
            pri_PrintInfoSst.PrintInfoTtl.strKonNm = "合計"

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：施設情報を取得する
    '　引数：既定値=>施設コード
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub subSetShsInfo(ByVal prm_intSstNo As Integer, ByVal prm_strKonDate As String)

        Try
            Dim ShsInfo() As clsShard.srtShs
            ' Only the first element of the returned array supplies the headcounts, looked up for
            ' this facility, the branch and the given 献立日.
            ShsInfo = pro_clsCom.fncGetShs(prm_intSstNo, pro_timeKbn, pro_shokushuKbn, pri_srtCdtn.srtEda.intNo, prm_strKonDate, clsEnum.e_kon_kind.jisseki)

            pri_PrintInfoSst.intJNin = ShsInfo(0).jitu_nin
            pri_PrintInfoSst.decKNin = ShsInfo(0).kan_nin

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：料理情報を追加する
    '　引数：
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub subAddRyoInfo(ByVal prm_dtRow As DataRow)

        Try
            Dim pri_PrintInfoLine As New srtPrintInfoLine

            pri_PrintInfoLine.strKonNm = prm_dtRow("料理名").ToString
            ' The three numeric columns are parsed as Decimal, and the per-dish ratio is printed
            ' as the query returned it, without recomputation.
            pri_PrintInfoLine.decDRyou = Decimal.Parse(prm_dtRow("出来上がり重量"))
            pri_PrintInfoLine.decZRyou = Decimal.Parse(prm_dtRow("残食量"))
            pri_PrintInfoLine.decZRitsu = Decimal.Parse(prm_dtRow("残食率"))
            pri_PrintInfoSst.PrintInfoLine.Add(pri_PrintInfoLine)

            ' Only the weights are summed. The total ratio is derived from these sums in
            ' subOutputSst, not by adding the per-dish ratios.
            pri_PrintInfoSst.PrintInfoTtl.decDRyou += pri_PrintInfoLine.decDRyou
            pri_PrintInfoSst.PrintInfoTtl.decZRyou += pri_PrintInfoLine.decZRyou

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：日付と施設名の見出しを出力する
    '　引数：献立日
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub subOutputListHeader(ByVal prm_strKonDate As String)

        Try
            Dim intRow As Integer
            Dim intCol As Integer
            Dim strTitle As String

            strTitle = ""

            '日付
            intRow = 3
            ' The 献立日 is written in Japanese date form (both flags True) on row 3, column 1.
            strTitle = pro_clsDate.fncGetYmdJp(prm_strKonDate, True, True)
            subDataItemSet(1, intRow, strTitle)

            '施設名
            intRow = c_List.row_start_header_m
            ' Names start at row 5, column 2 and step 4 columns each: 2, 6, 10, 14 and 18 for five
            ' facilities. All loaded facilities get a name, even ones with no rows on that date.
            intCol = c_List_h_col.school_nm
            For iSst As Integer = 0 To pri_ListSstNm.Length - 1
                subDataItemSet(intCol, intRow, pri_ListSstNm(iSst))
                '定員のスパン分ずらす
                intCol = intCol + c_List.col_span
            Next


        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：施設を出力する
    '　引数：既定値=>
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub subOutputSst()

        Try
            Dim intOffset As Integer = 0
            Dim intCol As Integer = 1
            ' Rows are fixed per block: headcounts on rows 6 and 7, dishes from row 9 downward,
            ' and the total on row 21.
            Dim intRow As Integer = c_List.row_start_item

            'ゼロ割算避け
            pri_PrintInfoSst.PrintInfoTtl.decZRitsu = 0
            ' With zero cooked weight the ratio stays 0 and no division happens. Example: 1.5 leftover
            ' of 12.0 cooked gives 1.5 / 12.0 * 100 = 12.5, which fncHasuShori then rounds to 2
            ' decimals.
            If pri_PrintInfoSst.PrintInfoTtl.decDRyou <> 0 Then
                pri_PrintInfoSst.PrintInfoTtl.decZRitsu = _
                    pri_PrintInfoSst.PrintInfoTtl.decZRyou / pri_PrintInfoSst.PrintInfoTtl.decDRyou * 100
            End If

            pri_PrintInfoSst.PrintInfoTtl.decZRitsu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, pri_PrintInfoSst.PrintInfoTtl.decZRitsu, 2)

            'オフセット量を出す
            intOffset = pri_PrintInfoSst.intPos * c_List.col_span

            '定員
            intRow = 6

            ' The offset is intPos times 4. For position 2 the offset is 8, so the first headcount
            ' goes to column 11 on row 6 and the second to column 11 on row 7.
            intCol = c_List_h_col.j_nin + intOffset
            subDataItemSet(intCol, intRow, pri_PrintInfoSst.intJNin)

            intRow = 7

            intCol = c_List_h_col.k_nin + intOffset
            subDataItemSet(intCol, intRow, pri_PrintInfoSst.decKNin)

            '明細基本情報
            intRow = c_List.row_start_item

            ' Dishes are written in the order they were buffered, one row each, starting at row 9.
            For Each item As srtPrintInfoLine In pri_PrintInfoSst.PrintInfoLine

                subOutputLine(intRow, intOffset, item)
                '次の行
                intRow = intRow + 1
            Next

            ' The total line always goes to row 21, whatever the number of dishes written above
            ' it.
            subOutputLine(c_List.row_start_footer_m, intOffset, pri_PrintInfoSst.PrintInfoTtl)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '　機能：料理１行分を出力する
    '　引数：行、列オフセット、料理情報
    '　戻値：なし
    '-------------------------------------------------------------------------------
    Private Sub subOutputLine(ByVal prm_intRow As Integer, ByVal prm_intColSpan As Integer, _
                        ByVal prm_PrintInfoLine As srtPrintInfoLine)
        ' Each value lands at its base column plus the block offset. With offset 4, the name,
        ' cooked weight, leftover weight and ratio go to columns 6, 7, 8 and 9.
        Dim intCol As Integer

        Try
            '料理名
            intCol = c_List_col.kon_nm + prm_intColSpan
            subDataItemSet(intCol, prm_intRow, prm_PrintInfoLine.strKonNm)

            '出来上がり重量
            intCol = c_List_col.d_jryou + prm_intColSpan
            subDataItemSet(intCol, prm_intRow, prm_PrintInfoLine.decDRyou)

            '残食量
            intCol = c_List_col.z_jryou + prm_intColSpan
            subDataItemSet(intCol, prm_intRow, prm_PrintInfoLine.decZRyou)

            '残食率
            intCol = c_List_col.zanritsu + prm_intColSpan
            subDataItemSet(intCol, prm_intRow, prm_PrintInfoLine.decZRitsu)

        Catch exThrow As ThrowException
            exThrow.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

End Class
