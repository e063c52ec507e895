''' <summary>
''' Prints an allergy menu list in which each menu day takes a block of rows, one row per dish, with
''' the day's date and weekday in merged cells at the left and its allergy marks beside the dish
''' name. The constructor fixes the sheet layout in base-class fields, and fncOvrInitBefore stops
''' the run when the summed dish count is zero. subOvrDataSet walks rows grouped by menu day and
''' dish number and folds each dish's food rows into one print record. It hands each finished day to
''' subSetMeisaiData, which fills rows 7 to 46 of a page and breaks pages as needed, with
''' pro_intRowCnt carrying the next free row from one day to the next.
''' </summary>
Public Class clsPrintAlrKonList_1
    Inherits clsPrintAlrKonList
    ''' <summary>
    ''' Header columns handed to the base class by the constructor; date_YMD and eda both map to
    ''' column 1.
    ''' </summary>
    Private Enum c_header_col

        '年月
        date_YMD = 1

        '枝番 
        eda = 1

        '園名
        school = 46

        '印刷日時
        print_date = 53

        '対象園児数
        ouin = 37

        'タイトル（園児）
        title = 8
    End Enum

    ''' <summary>
    ''' The list holds 40 rows, which matches rows 7 through 46 as used by subSetMeisaiData.
    ''' </summary>
    Private Enum c_list
        'リストの行数
        row_max = 40
    End Enum

    'リスト中項目列
    Private Enum c_list_col

        'アレルギー開始列
        alr_start = 4


        '料理開始列
        date_start = 1

        '献立名列
        kon_nm = 3
    End Enum
    ''' <summary>
    ''' 料理開始列
    ''' </summary>
    ''' <remarks></remarks>
    Protected pro_intCol_date_start As Integer

    ''' <summary>
    ''' Column for the dish name; it is set from c_list_col.kon_nm (3) and read in subSetMeisaiData.
    ''' </summary>
    Protected pro_intCol_kon_nm As Integer

    ''' <summary>
    ''' Copies the enum layout into the protected fields that the base class and the methods below
    ''' read, so any layout change belongs in the enums.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.new(prm_form)

        '初期化
        pro_intCol_title = c_header_col.title               'タイトル列
        pro_intCol_date = c_header_col.date_YMD             '年月
        pro_intCol_eda = c_header_col.eda                   '枝番列
        pro_intCol_school = c_header_col.school             '園名
        pro_intCol_print_date = c_header_col.print_date     '印刷日時
        pro_intCol_ouin = c_header_col.ouin                 '園児数
        pro_intCol_alr_start = c_list_col.alr_start         'アレルギー開始列
        pro_intCol_date_start = c_list_col.date_start

        pro_intCol_kon_nm = c_list_col.kon_nm

        pro_intRowMax = c_list.row_max                      '行最大数

        ' The printed span runs from column 1 to column 53, and 53 is also the print-date column,
        ' the rightmost header item.
        pro_intColStart = 1
        pro_intColEnd = 53

    End Sub

    ''' <summary>
    ''' 条件をプロパティセット
    ''' </summary>
    ''' <param name="prm_intSchoolNo"></param>
    ''' <param name="prm_strSchoolNm"></param>
    ''' <param name="prm_intEdaNo"></param>
    ''' <param name="prm_strEdaNm"></param>
    ''' <param name="prm_strDateS"></param>
    ''' <param name="prm_strDateE"></param>
    ''' <param name="prm_blnKsiShnPrint"></param>
    ''' <remarks></remarks>
    Public Overrides Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, ByVal prm_intEdaNo As Integer, _
                                         ByVal prm_strEdaNm As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                                         ByVal prm_blnKsiShnPrint As Boolean, ByVal prm_intGakunen As Integer, ByVal prm_strGakunenNm As String)
        Const c_halt_print = False 'ハルト対応前の隣接献立表は、ハルトを印刷しない
        ' The caller's prm_blnKsiShnPrint is not forwarded; the constant is passed in its place.
        MyBase.subSetCondition(prm_intSchoolNo, prm_strSchoolNm, prm_intEdaNo, prm_strEdaNm, prm_strDateS, prm_strDateE, c_halt_print, prm_intGakunen, prm_strGakunenNm)
    End Sub

    ''' <summary>
    ''' 印字前の初期処理（オーバーライド）
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Dim blnRet As Boolean     'メソッドの戻り値

        Try
            ' When the base initialisation fails, its result is returned and the dish count is
            ' never queried.
            blnRet = MyBase.fncOvrInitBefore

            If blnRet = False Then
                Return blnRet
            End If

            ' The count is kept in pro_intOutputCnt; zero means there is nothing to print, and
            ' fncGetOutputCount has already shown the no-data message in that case.
            pro_intOutputCnt = fncGetOutputCount()

            If pro_intOutputCnt = 0 Then
                Return False
            End If

            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this class and method added to its route and is rethrown, and
            ' any other exception is wrapped in a new ThrowException, so callers only see that
            ' type.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 予定料理数の取得
    ''' </summary>
    ''' <returns>入力数</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncGetOutputCount() As Integer
        Dim intCnt As Integer       '返り値
        Dim intWork As Integer       'ワーク
        Dim strWhere As String      'SQLのWHERE部
        Dim dt As DataTable         'データテーブル
        Dim strDateBf As String     '読みみ済み献立日付
        Dim strDate As String       '読込中の献立日付
        Dim i As Integer
        Dim intRyoCnt As Integer

        Try
            intCnt = 0
            intWork = 0

            ' The WHERE clause comes from the current print condition applied to the planned-dish
            ' table, and the rows are fetched as the p_Print3_yti data kind.
            strWhere = fncGetSqlWhere("T_献立予定料理", "", "")

            dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, "", strWhere)
            Using dt

                strDateBf = ""                                  '初期化
                For i = 0 To dt.Rows.Count - 1
                    strDate = dt.Rows(i).Item("献立日").ToString   '献立日

                    ' A date is counted only when it differs from the previous row, so rows must
                    ' arrive grouped by menu day for each day to be counted once. For example,
                    ' dates A, A, B add fncGetRyoCnt(A) + fncGetRyoCnt(B).
                    If strDate <> strDateBf Then
                        intRyoCnt = fncGetRyoCnt(strDate)
                        intWork += intRyoCnt       '料理数を取得
                        strDateBf = strDate
                    End If
                Next
            End Using

            ' The message is shown when no dish is found, but the method still returns 0 and
            ' leaves the stop to fncOvrInitBefore.
            If intWork = 0 Then
                clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, _
                                    pro_GmnInfo.sgGmnName, _
                                    "", _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, _
                                    "", _
                                    False)
            End If

            intCnt = intWork

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return intCnt
    End Function

    ''' <summary>
    ''' ページ書式設定（オーバーライド）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrPageFormat()
        ' The Try holds no statements, so the base page format is never called and the page keeps
        ' its format.
        Try
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 更新帳票番号の設定（オーバーライド）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        ' Row 2 of the header holds the year and month.
        Const c_row = 2

        Try
            'ヘッダー項目版を設定
            MyBase.subOvrHeadItemSet()
            ' The base header items are written first, and then the condition date is written in
            ' Japanese form at the date column. subSetMeisaiData calls this again after each page
            ' break.
            subHeadItemSetItem(pro_intCol_date, c_row, fncGetYmdJp(pro_srtCdtn.srtDate, False, False), False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データ項目設定（オーバーライド）
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Dim intRyoBf As Integer                             '読込済み料理
        Dim strDateBf As String                             '読込済み献立日
        Dim strDate As String                               '献立日
        Dim intRyo As Integer                               '料理番号
        Dim srtPri As clsPrintAlrKonList.srtPrintInfo       '印刷情報（配列）
        Dim dr As DataRow                                   '行
        Dim i As Integer                                    '行Ｎｏ
        Dim srtShnKey As clsBasePrint.srtShnKey             '食品キー

        Try

            ' An empty record is created up front so that srtPri is never Nothing before the first
            ' dish is built.
            srtPri = New clsPrintAlrKonList.srtPrintInfo

            '印字バッファを作成
            Call subClearBuf()

            ' -1 marks that no dish has been read yet, since real dish numbers are compared
            ' against it.
            intRyoBf = -1                                       '初期化
            strDateBf = ""

            For i = 0 To prm_dt.Rows.Count - 1
                dr = prm_dt.Rows(i)                             '処理中の行

                strDate = dr("献立日").ToString    '献立日
                intRyo = Integer.Parse(dr("料理番号"))   '料理番号

                ' A change of menu day closes the previous day, which flushes its last dish,
                ' prints the whole day and then rebuilds the print buffer.
                If strDate <> strDateBf Then                        '献立日が変わっている

                    If strDateBf <> "" Then
                        '   印字情報バッファに出力情報をセット
                        pro_ListPrintInfo.Add(srtPri)                '出力情報リストに追加

                        '献立日の料理を印字
                        Call subSetMeisaiData(strDateBf)

                        '印字バッファを作成
                        Call subClearBuf()
                        ' The reset means the check below neither adds the just-flushed record a
                        ' second time nor reuses a dish that carries the same number on the new
                        ' day.
                        intRyoBf = -1
                    End If
                End If

                ' A new dish number closes the previous dish record and starts a new one named
                ' after this row's dish. Later rows for the same dish only add allergy flags to
                ' it.
                If intRyo <> intRyoBf Then                      '料理No.が異なっていた場合

                    If intRyoBf <> -1 Then                          '料理が１レコードでも取得済みの場合
                        '   印字情報バッファに出力情報をセット
                        pro_ListPrintInfo.Add(srtPri)                '出力情報リストに追加
                    End If

                    ' Allergy information for each food row is merged into srtPri.intAlrKbnList,
                    ' so one dish row shows the union of its foods' allergies.
                    srtPri = fncCreatePrintInfo(dr("料理名").ToString, clsPrintAlrKonList.c_data_kbn.ryo)  '料理データ クラス変数にデータをセット
                End If

                '食品コードの設定
                srtShnKey = fncCreateShnKey(dr)

                'アレルギー情報を設定
                subSetAlrInfo(Integer.Parse(dr("アレルギーフラグ")), _
                                  Integer.Parse(dr("複合食品アレルギーフラグ")), _
                                  Integer.Parse(dr("食品群")), _
                                  Integer.Parse(dr("食品コード")), _
                                  dr("食品枝番").ToString, _
                                  srtPri.intAlrKbnList, srtShnKey)


                strDateBf = strDate                             '献立日
                intRyoBf = intRyo                       　      '料理Noをセット
                ' When the progress bar call returns False, the method exits at once, and the day
                ' in progress is neither added nor printed.
                If fncPrgrsBarCountUp() = False Then            'プログレスバーカウントアップ
                    Exit Sub
                End If
            Next

            ' The last day has no following date change, so it is flushed here. An empty table
            ' leaves strDateBf empty and prints nothing.
            If strDateBf <> "" Then
                '   印字情報バッファに出力情報をセット
                pro_ListPrintInfo.Add(srtPri)                '出力情報リストに追加

                '献立日の料理を印字
                Call subSetMeisaiData(strDateBf)
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 印字情報バッファに出力情報をセット
    ''' </summary>
    ''' <param name="prm_strKonDate"></param>
    ''' <remarks></remarks>
    Private Sub subSetMeisaiData(ByVal prm_strKonDate As String)
        Dim srtPri As clsPrintAlrKonList.srtPrintInfo
        Dim dt As Date                          '献立日
        Dim intRyoEPos As Integer               '料理終了行
        Dim intColumn As Integer                '出力開始位置
        Dim strDate As String                   '献立日
        Dim strWeek As String                   '曜日
        Dim intRowCnt As Integer                '出力行

        Try
            ' The menu date must be in yyyyMMdd form. It is printed as month/day without leading
            ' zeros, together with the weekday name.
            dt = Date.ParseExact(prm_strKonDate, "yyyyMMdd", Nothing)
            strDate = dt.ToString("M/d")
            strWeek = pro_clsDate.fncGetYoubiName(dt, clsEnum.e_week_fmt.str1)

            ' pro_intRowCnt is the first row of this day's block, and intRowCnt moves down one row
            ' per dish.
            intRowCnt = pro_intRowCnt

            For Each srtPri In pro_ListPrintInfo

                'スプレッドシート行数を判定
                If intRowCnt > 46 Then

                    ' When at least one dish of this day is already on the old page, its date
                    ' cells are merged there before the break, so a day split across pages shows
                    ' its date on both pages.
                    If intRowCnt <> pro_intRowCnt Then                               '最終行でない場合
                        '日付を印字
                        subDateSetMergeCells(pro_intRowCnt, intRyoEPos, strDate, strWeek)
                    End If
                    '改頁する
                    Call subNewPage("Sheet1")

                    'ヘッダー項目を設定
                    subOvrHeadItemSet()

                    ' Data rows start at row 7 on every page. pro_intRowCnt moves too, so the date
                    ' merge on the new page begins at row 7.
                    intRowCnt = 7
                    pro_intRowCnt = intRowCnt

                End If

                '料理名セット 料理名セット
                intColumn = pro_intCol_kon_nm
                subDataItemSet(intColumn, intRowCnt, srtPri.strKonNm, False, AdvanceSoftware.VBReport7.xlColor.xlNone, AdvanceSoftware.VBReport7.xlColor.xlNone)

                'アレルギーセット
                Call subSetMeisaiDataAlr(intRowCnt, srtPri.intAlrKbnList)

                ' Holds the row of the day's last dish so far. It ends
                ' as the lower bound of the merged date cells.
                intRyoEPos = intRowCnt
                intRowCnt += 1
            Next

            ' The call is skipped when the day's last dish sits on row 46, the bottom list row.
            ' Example: a day starting at row 44 with four dishes fills 44 to 46, merges them,
            ' breaks the page, puts the fourth dish on row 7, and then calls subWriteLine(7, 7,
            ' 47, -1).
            If intRyoEPos <> 46 Then                                           '最終行でない場合
                Call subWriteLine(pro_intRowCnt, intRyoEPos, 47, -1)
            End If

            '日付を印字
            subDateSetMergeCells(pro_intRowCnt, intRyoEPos, strDate, strWeek)

            ' The next day starts on the row after this day's last dish.
            pro_intRowCnt = intRowCnt

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Merges the date column and the weekday column next to it over the rows from prm_intRowStart
    ''' to prm_intRowEnd, and writes each value into the top cell of its merge.
    ''' </summary>
    Protected Sub subDateSetMergeCells(ByVal prm_intRowStart As Integer, ByVal prm_intRowEnd As Integer, ByVal prm_strDate As String, ByVal prm_strWeek As String)
        Dim intColumn As Integer

        Try
            intColumn = pro_intCol_date_start
            '献立日
            subMergeCells(intColumn, prm_intRowStart, intColumn, prm_intRowEnd)
            subDataItemSet(intColumn, prm_intRowStart, prm_strDate, False, AdvanceSoftware.VBReport7.xlColor.xlNone, AdvanceSoftware.VBReport7.xlColor.xlNone)

            '曜日
            intColumn = pro_intCol_date_start + 1
            subMergeCells(intColumn, prm_intRowStart, intColumn, prm_intRowEnd)
            subDataItemSet(intColumn, prm_intRowStart, prm_strWeek, False, AdvanceSoftware.VBReport7.xlColor.xlNone, AdvanceSoftware.VBReport7.xlColor.xlNone)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
End Class
