''' <summary>
''' Writes a month of menu data for one school and one srtEda number onto a spreadsheet template,
''' one block of rows per menu day, with dishes, foods sorted into three or six classes, and per-day
''' nutrient values. subSetCondition must be called first, because every override here reads
''' pro_srtCdtn. The overrides pick the template sheet, count the days, load the food rows and write
''' the header. subOvrDataSet then walks the rows, collecting dishes and foods in the shared lists
''' until the date changes, and writes each finished day through subSetMeisaiData. Derived classes
''' supply the column positions, the row span and the dish output through the empty Overridable
''' hooks.
''' </summary>
Public Class clsPrintHaifuKon
    Inherits clsBasePrint

    ''' <summary>
    ''' Template sheet names. fncOvrInitBefore picks pri_conSheet1 or pri_conSheet3 for three-class
    ''' output, depending on blnOther, and pri_conSheet2 for six-class output.
    ''' </summary>
    Private Const pri_conSheet1 As String = "３分類"
    Private Const pri_conSheet2 As String = "６分類"
    Private Const pri_conSheet3 As String = "３分類_その他"


    '========================================================================================
    ' 種別定数
    '========================================================================================
    Protected Enum c_list_com
        ''' <summary>
        ''' Fixed sheet rows. row_start_header_m is the row where subSetListHeader writes the group
        ''' and nutrient titles, and row_start_item is the first detail row handed to
        ''' subSetRowStart.
        ''' </summary>
        row_start_header = 1
        row_start_header_m = 5 ' ヘッダー行開始_明細行数が多い場合
        row_start_item = 9
    End Enum

    ''' <summary>
    ''' The values 1, 3 and 5 are used directly as indexes into pro_ListShn, where three-class foods
    ''' are filed. In six-class mode each value is also the first of a pair of lists: 1 and 2, 3 and
    ''' 4, 5 and 6.
    ''' </summary>
    Protected Enum c_bun_3
        red = 1
        yellow = 3
        green = 5
    End Enum

    ''' <summary>
    ''' Chosen in subSetCondition from a Boolean: True gives bun_6 and False gives bun_3.
    ''' </summary>
    Protected Enum c_shnbun
        bun_3 = 1
        bun_6 = 2
    End Enum

    '========================================================================================
    ' 構造体
    '========================================================================================
    Protected Structure srtCdtn
        ''' <summary>
        ''' Report conditions, filled only by subSetCondition. Until it runs every field holds its
        ''' default, so srtShnBun is 0 and srtOrder is Nothing.
        ''' </summary>
        Dim srtSchool As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim strDate As String
        ''' <summary>
        ''' First and last day of the requested month as strings, used as the range for the day
        ''' count and the food query.
        ''' </summary>
        Dim srtDate As CdtnSub_RangeDt
        ''' <summary>
        ''' Display order of the three colour groups; it holds exactly three entries once
        ''' subSetCondition has run.
        ''' </summary>
        Dim srtOrder() As c_bun_3
        Dim srtShnBun As c_shnbun
        Dim blnAlrMark As Boolean
        Dim blnKanaRyo As Boolean
        Dim blnKanaShn As Boolean
        ''' <summary>
        ''' When set, foods with class code 0 are written to the pro_intCol_shn_other column. The
        ''' other list is filled whether or not this is set.
        ''' </summary>
        Dim blnOther As Boolean
    End Structure

    '========================================================================================
    ' メンバー変数
    '========================================================================================
    Protected pro_intCol_title As Integer
    ''' <summary>
    ''' Column positions and the row span are never assigned in this class, so derived classes must
    ''' set them before any data is written. Setting pro_intCol_shn_other to -1 suppresses the extra
    ''' food column.
    ''' </summary>
    Protected pro_intCol_date_YM As Integer
    Protected pro_intCol_eda As Integer
    Protected pro_intCol_school As Integer
    Protected pro_intCol_print_date As Integer
    Protected pro_intCol_day As Integer
    Protected pro_intCol_ryo_start As Integer
    Protected pro_intCol_shn_start As Integer
    Protected pro_intCol_shn_other As Integer
    Protected pro_intCol_eiyo_start As Integer
    ''' <summary>
    ''' Sheet rows per day block. subOvrDataSet advances pro_intRowCnt by this much per day, and
    ''' subSetListDataRyoExec writes at most pro_intRowSpan - 1 single dishes before merging the
    ''' rest into the block's last row.
    ''' </summary>
    Protected pro_intRowSpan As Integer

    ''' <summary>
    ''' pro_intOutputCnt receives the day count in fncOvrInitBefore. pro_intMeisaiMax is the number
    ''' of day blocks after which subOvrDataSet goes back to the first row and calls
    ''' subOvrChangeColIndex.
    ''' </summary>
    Protected pro_intOutputCnt As Integer
    Protected pro_intMeisaiMax As Integer
    Protected pro_intColEnd As Integer
    ''' <summary>
    ''' Reset to False by subClearBuf whenever the dish lists are cleared; nothing in this class
    ''' sets it to True.
    ''' </summary>
    Protected pro_blnKonMilkExists As Boolean

    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Declared with bounds only, so each slot is Nothing until the constructor creates it.
    ''' pro_ListRyo has slots 0 to 3 and pro_ListShn has slots 0 to 6; subAddShnInfoExec never fills
    ''' pro_ListShn(0).
    ''' </summary>
    Protected pro_ListRyo(3) As ArrayList
    Protected pro_ListShn(6) As ArrayList
    ''' <summary>
    ''' Foods with class code 0, joined into the extra column when blnOther is set.
    ''' </summary>
    Protected pro_ListShnOther As New ArrayList
    ''' <summary>
    ''' Keys of the foods already filed for the current day. They are cleared together with the food
    ''' lists, so the same food can be listed again on another day.
    ''' </summary>
    Protected pro_ListShnKey As New ArrayList ' 重複チェック用

    '========================================================================================
    ' メソッド
    '   PUBLIC
    '========================================================================================
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first. Then every slot of both list arrays gets a new
        ' ArrayList, which subClearBuf and subAddShnInfoExec depend on because they call methods
        ' on each slot without checking for Nothing.
        MyBase.New(prm_form)

        ' 料理情報
        Dim ii As Integer
        For ii = 0 To UBound(pro_ListRyo)
            pro_ListRyo(ii) = New ArrayList
        Next
        ' 食品情報
        For ii = 0 To UBound(pro_ListShn)
            pro_ListShn(ii) = New ArrayList
        Next

    End Sub
    '''' <summary>
    '''' 帳票出力条件設定
    '''' </summary>
    '''' <param name="prm_intSchoolNo">学校番号</param>
    '''' <param name="prm_strSchoolNm">学校名</param>
    '''' <param name="prm_intEdaNo">枝番号</param>
    '''' <param name="prm_strEdaNm">枝名</param>
    '''' <param name="prm_strDate">指定年月</param>
    '''' <param name="prm_intOrder">食品種別の順番</param>
    '''' <param name="prm_blnShnBun">食品の分類数（３分類か、６分類か）</param>
    '''' <param name="prm_blnAlrMark">アレルギーマークを表示する／しない</param>
    '''' <param name="prm_blnKanaRyo">料理名・かな</param>
    '''' <param name="prm_blnKanaShn">食品名・かな</param>
    '''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, _
                               ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, _
                               ByVal prm_strEdaNm As String, _
                               ByVal prm_strDate As String, _
                               ByVal prm_intOrder() As Integer, _
                               ByVal prm_blnShnBun As Boolean, _
                               ByVal prm_blnAlrMark As Boolean, _
                               ByVal prm_blnKanaRyo As Boolean, _
                               ByVal prm_blnKanaShn As Boolean, _
                               Optional ByVal prm_blnOther As Boolean = False)
        ' Copies the caller's choices into pro_srtCdtn. strS is prm_strDate with "01" appended, so
        ' "202404" gives "20240401"; strE comes from fncGetMonthLastDay in yyyyMMdd format.
        Try
            pro_srtCdtn.srtSchool.intNo = prm_intSchoolNo
            pro_srtCdtn.srtSchool.strNm = prm_strSchoolNm
            pro_srtCdtn.srtEda.intNo = prm_intEdaNo
            pro_srtCdtn.srtEda.strNm = prm_strEdaNm
            pro_srtCdtn.strDate = prm_strDate
            pro_srtCdtn.srtDate.strS = prm_strDate & "01"
            pro_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))

            ' prm_intOrder needs at least three elements, or indexing it throws. Codes 0, 1 and 2
            ' map to red, yellow and green. Any other code leaves that slot at 0, which selects
            ' the never-filled pro_ListShn(0) and matches no heading case.
            ReDim pro_srtCdtn.srtOrder(2)
            Dim ix As Integer
            For ix = 0 To 2
                Select Case prm_intOrder(ix)
                    Case 0
                        pro_srtCdtn.srtOrder(ix) = c_bun_3.red
                    Case 1
                        pro_srtCdtn.srtOrder(ix) = c_bun_3.yellow
                    Case 2
                        pro_srtCdtn.srtOrder(ix) = c_bun_3.green
                End Select
            Next
            ' IIf evaluates both branches and returns Object, which is converted back to c_shnbun
            ' on assignment.
            pro_srtCdtn.srtShnBun = IIf(prm_blnShnBun, c_shnbun.bun_6, c_shnbun.bun_3)

            pro_srtCdtn.blnAlrMark = prm_blnAlrMark
            pro_srtCdtn.blnKanaRyo = prm_blnKanaRyo
            pro_srtCdtn.blnKanaShn = prm_blnKanaShn
            pro_srtCdtn.blnOther = prm_blnOther

        Catch exThrow As clsShard.ThrowException
            ' Error pattern shared by every method. A ThrowException from a callee gets this class
            ' and method appended through subAddKeiro and is rethrown. Any other exception is
            ' wrapped in a new ThrowException with its message, the inner exception, the class and
            ' the method name.
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '========================================================================================
    ' メソッド
    '   PROTECTED
    '========================================================================================
    ''' <summary>
    ''' 栄養価ページ書式設定
    ''' </summary>
    ''' <param name="prm_intColIdx"></param>
    ''' <param name="prm_intMeisaiMax"></param>
    ''' <param name="prm_intRowStart"></param>
    ''' <remarks></remarks>
    Protected Sub subPageFormatEiyo(ByVal prm_intColIdx As Integer, _
                                ByVal prm_intMeisaiMax As Integer, _
                                Optional ByVal prm_intRowStart As Integer = -1)

        ' Applies each nutrient's decimal-digit format to the value cells of prm_intMeisaiMax day
        ' blocks in column prm_intColIdx. Nothing is done when no nutrients are configured.
        Try

            If pro_intEiyoMax <= 0 Then
                Exit Sub
            End If

            Dim ii As Integer = 0
            Dim jj As Integer = 0
            Dim xx As Integer
            Dim yy As Integer

            xx = prm_intColIdx
            ' The optional start row moves only the first block; later blocks are placed from
            ' fncGetRowStart. For example, with row start 9, span 6 and 4 nutrients, block 1
            ' formats rows 9 to 12 and block 2 starts at row 15.
            yy = IIf(prm_intRowStart = -1, fncGetRowStart(), prm_intRowStart)
            For ii = 1 To prm_intMeisaiMax
                For jj = 0 To pro_intEiyoMax - 1
                    Call subCellFormat(xx, yy, xx, yy, pro_srtEiyoInfo(jj).deci_keta)
                    yy += 1
                Next
                ' Jumps to the top of block ii+1, overriding the row the inner loop left. When the
                ' nutrients take fewer rows than the span, the rest of each block stays
                ' unformatted.
                yy = pro_intRowSpan * ii + fncGetRowStart()
            Next
        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データ行の追加
    ''' </summary>
    ''' <param name="prm_intAddRowCnt">データ行数</param>
    ''' <remarks></remarks>
    Protected Sub subAddRow(ByVal prm_intAddRowCnt As Integer)
        ' Extends the template by prm_intAddRowCnt day blocks. Each inner call passes one row of
        ' the second block (fncGetRowStart + pro_intRowSpan + jj) and the matching row of the
        ' third block to subRowInsertCopied. This repeats pro_intRowSpan times for each added
        ' block.
        Try
            Dim ii As Integer
            Dim jj As Integer

            Dim yy As Integer

            Dim R1_x As Integer
            Dim R2_x As Integer

            Dim D1_y As Integer
            Dim D1_x As Integer
            Dim D2_y As Integer
            Dim D2_x As Integer

            For ii = 1 To prm_intAddRowCnt
                For jj = 0 To pro_intRowSpan - 1
                    R1_x = pro_intRowSpan + fncGetRowStart() + jj
                    R2_x = pro_intRowSpan * 2 + fncGetRowStart() + jj
                    Call subRowInsertCopied(R1_x, R2_x)
                Next
            Next

            '------------------------------------------------------------------------------------------
            ' データコピー
            '------------------------------------------------------------------------------------------
            D1_x = pro_intCol_day
            ' The copy source is the whole second block, from the day column to pro_intColEnd.
            ' With row start 9 and span 6, that is rows 15 to 20.
            D1_y = pro_intRowSpan + fncGetRowStart()

            D2_x = pro_intColEnd
            D2_y = pro_intRowSpan * 2 + fncGetRowStart() - 1

            For ii = 1 To prm_intAddRowCnt
                ' The ii-th copy goes to the top of block ii+2. With the same numbers, two added
                ' blocks receive copies at rows 21 and 27.
                yy = fncGetRowStart() + pro_intRowSpan * (1 + ii)
                ' コピー元：日、枝名
                ' コピー先：コピー元から.pro_intRowSpanを加算した位置
                Call subDataCopyPaste(D1_x, D1_y, D2_x, D2_y, D1_x, yy, True)
            Next

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' オーバーライドメソッド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' Chooses the template sheet from the class count and blnOther. If subSetCondition
            ' never ran, srtShnBun is 0, no case matches and pro_strSheetNm keeps its previous
            ' value.
            Select Case pro_srtCdtn.srtShnBun
                Case c_shnbun.bun_3
                    If Not pro_srtCdtn.blnOther Then
                        pro_strSheetNm = pri_conSheet1
                    Else
                        pro_strSheetNm = pri_conSheet3
                    End If
                Case c_shnbun.bun_6
                    pro_strSheetNm = pri_conSheet2
            End Select

            ' Detail rows start at row_start_item. The day count covers strS to strE for this
            ' school and srtEda number.
            Call subSetRowStart(c_list_com.row_start_item)
            pro_intOutputCnt = pro_clsPrintFunc.fncGetKonCnt(pro_srtCdtn.srtSchool.intNo, _
                                                             pro_srtCdtn.srtEda.intNo, _
                                                             pro_srtCdtn.srtDate.strS, _
                                                             pro_srtCdtn.srtDate.strE, _
                                                             clsEnum.e_kon_kind.yotei)
            ' Always reports success; failures surface only as exceptions.
            Return True

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    ''' <summary>
    ''' データテーブル取得（オーバーライド）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            '-------------------------------------------------------------
            ' WHERE
            '-------------------------------------------------------------
            Dim strWhere As String = ""
            ' The base WHERE clause covers the school, the srtEda number and the month range. The
            ' extra condition keeps rows with 個付フラグ 0 and, among flagged rows, only those with
            ' 個付番号 0.
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品", _
                                                       pro_srtCdtn.srtSchool.intNo, _
                                                       pro_srtCdtn.srtEda.intNo, _
                                                       pro_srtCdtn.srtDate.strS, _
                                                       pro_srtCdtn.srtDate.strE)

            ' 個付のカレーは取得対象外
            strWhere &= "AND (T_献立予定食品.個付フラグ = 0 OR (T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 = 0))" & System.Environment.NewLine


            ' No ordering argument is passed here. subOvrDataSet detects day and dish changes by
            ' comparing consecutive rows, so it needs the rows grouped by 献立日 and then by 料理番号.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print2_yti, _
                                         "", _
                                         strWhere, _
                                         "", _
                                         "", _
                                         "", _
                                         clsEnum.e_db_kind.main)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Function

    ''' <summary>
    ''' ヘッダ部分データセット（オーバーライド）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim ii As Integer

            ' Writes the title on row 1 and the month, srtEda name, school name and print date on
            ' row 3. Derived classes then add list headings through subOvrHeadItemSet_List.
            ii = 1
            Call subHeadItemSetTitle(pro_intCol_title, ii, "")

            ii = 3
            Call subHeadItemSetItem(pro_intCol_date_YM, ii, pro_clsDate.fncGetYmdJp(pro_srtCdtn.strDate, True, True), False)

            Call subHeadItemSetItem(pro_intCol_eda, ii, pro_srtCdtn.srtEda.strNm, False)

            Call subHeadItemSetItem(pro_intCol_school, ii, pro_srtCdtn.srtSchool.strNm, False)

            Call subHeadItemSetPrintDate(pro_intCol_print_date, ii)

            Call subOvrHeadItemSet_List()
        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 一覧部分ヘッダーセットオーバーライドメソッド
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrHeadItemSet_List()

    End Sub


    ''' <summary>
    ''' 一覧部分ヘッダーセット
    ''' </summary>
    ''' <param name="prm_intCol_shn_start"></param>
    ''' <param name="prm_intCol_eiyo"></param>
    ''' <remarks></remarks>
    Protected Sub subSetListHeader(ByVal prm_intCol_shn_start As Integer, ByVal prm_intCol_eiyo As Integer)
        Try
            Dim strTitle As String = ""
            Dim ii As Integer
            Dim jj As Integer
            Dim intCol As Integer
            Dim intRow As Integer

            ' Headings go on row 5. The three group titles follow srtOrder and sit two columns
            ' apart (prm_intCol_shn_start, +2, +4), matching the two columns per group that
            ' subSetMeisaiData fills.
            intRow = c_list_com.row_start_header_m

            intCol = prm_intCol_shn_start
            For ii = 0 To 2
                ' If a srtOrder entry is 0, no case matches and strTitle keeps the previous
                ' group's title, or stays empty for the first group.
                Select Case pro_srtCdtn.srtOrder(ii)
                    Case c_bun_3.red
                        strTitle = "赤の仲間" & Environment.NewLine & "血や肉になる"
                    Case c_bun_3.yellow
                        strTitle = "黄の仲間" & Environment.NewLine & "熱や力の元になる"
                    Case c_bun_3.green
                        strTitle = "緑の仲間" & Environment.NewLine & "体の調子を整える"
                End Select
                Call subHeadItemSetItem(intCol, intRow, strTitle, False)

                intCol = intCol + 2
            Next


            ' Nutrient names run down one column from row 5, one row per nutrient, in the same
            ' order subSetMeisaiData writes their values.
            intCol = prm_intCol_eiyo
            For jj = 0 To pro_intEiyoMax - 1
                Call subHeadItemSetItem(intCol, intRow, pro_srtEiyoInfo(jj).name, False)

                intRow += 1
            Next

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' データセットオーバーライドメソッド
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        Dim dtRow As DataRow
        Dim ii As Integer
        Dim strKonDate As String
        Dim intKonRyoNo As Integer
        Dim intOldKonRyoNo As Integer
        Dim strOldKonDate As String
        Dim intMeisaiCnt As Integer

        ' Groups consecutive rows into days. Dish info is added once per change of date or dish
        ' number and food info on every row. A day's block is written only when the next date
        ' appears or after the last row.
        Try
            strOldKonDate = ""
            intOldKonRyoNo = -1
            intMeisaiCnt = 0

            Call subClearBuf()
            For ii = 0 To prm_dt.Rows.Count - 1
                dtRow = prm_dt.Rows(ii)
                strKonDate = dtRow("献立日").ToString
                intKonRyoNo = Integer.Parse(CStr(dtRow("料理番号")))

                ' A new dish on the same date only adds dish info. The day is written only when
                ' the date itself changes and a previous date exists.
                If strKonDate <> strOldKonDate Or _
                   intKonRyoNo <> intOldKonRyoNo Then

                    ' 前レコードの日付がブランク以外、且つ前レコードの日付と今回の日付が異なる場合、
                    ' 明細を出力する
                    If strOldKonDate <> "" And _
                       strKonDate <> strOldKonDate Then

                        Call subSetMeisaiData(strOldKonDate)
                        ' Moves to the next day block. For example, if pro_intRowCnt starts at 9
                        ' with span 6, day 1 is written at row 9 and day 2 at row 15.
                        pro_intRowCnt = pro_intRowCnt + pro_intRowSpan
                        intMeisaiCnt = intMeisaiCnt + 1
                        ' intMeisaiCnt is never reset, so the jump back to the first row and the
                        ' call to subOvrChangeColIndex happen at most once, on the day the count
                        ' first equals pro_intMeisaiMax. With a max of 16, the 17th day is written
                        ' at fncGetRowStart.
                        If intMeisaiCnt = pro_intMeisaiMax Then
                            pro_intRowCnt = fncGetRowStart()
                            Call subOvrChangeColIndex()
                        End If

                        ' Clears the dish buffers, the food buffers and the duplicate keys before
                        ' the new day's first dish is added.
                        Call subClearBuf()
                    End If

                    Call subOvrAddRyoInfo(dtRow)

                End If
                ' Runs for every row, including further rows of the same dish, so all of a day's
                ' foods collect in the shared lists; subAddShnInfo drops duplicates.
                Call subAddShnInfo(dtRow)

                strOldKonDate = strKonDate
                intOldKonRyoNo = intKonRyoNo

                ' If the progress bar reports False, the method returns at once and skips the
                ' final write below, so the current day is never written.
                If Not fncPrgrsBarCountUp() Then Exit Sub
            Next

            ' Writes the last buffered day. An empty table never sets strOldKonDate, so nothing is
            ' written.
            If strOldKonDate <> "" Then Call subSetMeisaiData(strOldKonDate)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' データ格納用バッファのクリア
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subClearBuf(Optional ByVal prm_blnShnOnly As Boolean = False)

        ' With prm_blnShnOnly True, only the food lists, the other list and the duplicate keys are
        ' cleared; the dish lists and the milk flag are kept. Storing each list back into its slot
        ' puts back the same object, so the Clear call is what takes effect.
        Try
            Dim aryRyo As ArrayList
            Dim aryShn As ArrayList
            Dim ii As Integer
            '---------------------------------------------------------------
            ' 料理用リスト
            '---------------------------------------------------------------
            If Not prm_blnShnOnly Then
                For ii = 0 To UBound(pro_ListRyo)
                    aryRyo = pro_ListRyo(ii)
                    aryRyo.Clear()
                    pro_ListRyo(ii) = aryRyo

                Next
                pro_blnKonMilkExists = False ' 献立に牛乳が含まれる場合に使用する
            End If

            '---------------------------------------------------------------
            ' 食品リスト
            '---------------------------------------------------------------
            For ii = 0 To UBound(pro_ListShn)
                aryShn = pro_ListShn(ii)
                aryShn.Clear()
                pro_ListShn(ii) = aryShn
            Next
            pro_ListShnOther.Clear()

            pro_ListShnKey.Clear()

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' ２倍量の配置変更オーバーライド
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrChangeColIndex()

    End Sub

    ''' <summary>
    ''' 料理情報オーバーライド
    ''' </summary>
    ''' <param name="prm_dtRow"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrAddRyoInfo(ByVal prm_dtRow As DataRow)

    End Sub

    ''' <summary>
    ''' 食品情報追加
    ''' </summary>
    ''' <param name="prm_dtRow"></param>
    ''' <remarks></remarks>
    Protected Sub subAddShnInfo(ByVal prm_dtRow As DataRow)
        Try
            '-------------------------------------------------------------
            ' 重複が存在しない場合のみ追加する
            '-------------------------------------------------------------
            Dim udtShnKey As srtShnKey = fncCreateShnKey(prm_dtRow)
            ' The key comes from fncCreateShnKey. ArrayList.Contains compares with Equals, so a
            ' row whose key equals one seen since the last subClearBuf is skipped.
            If pro_ListShnKey.Contains(udtShnKey) Then
                Exit Sub
            End If

            ' The key is recorded only after subAddShnInfoExec returns, so a row that throws there
            ' is not marked as seen. A row with an out-of-range class code is marked as seen even
            ' though it is not filed.
            Call subAddShnInfoExec(prm_dtRow)
            pro_ListShnKey.Add(udtShnKey)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    Private Sub subAddShnInfoExec(ByVal prm_dtRow As DataRow)
        Dim intShn6Cd As Integer
        Dim strShokuhinNm As String

        Try
            '-------------------------------------------------------------
            ' 登録用食品名配列へ格納
            '-------------------------------------------------------------
            strShokuhinNm = fncGetShnNm(prm_dtRow)

            ' 6つの基礎食品 must parse as an integer. Codes 1 to 6 are filed, 0 goes to the other list,
            ' and any other value is dropped.
            intShn6Cd = Integer.Parse(CStr(prm_dtRow("6つの基礎食品")))
            If intShn6Cd < 1 Or intShn6Cd > 6 Then
                ' 「その他」
                If intShn6Cd = 0 Then
                    pro_ListShnOther.Add(strShokuhinNm)
                End If
                Exit Sub
            End If

            '--------------------------------------------------------
            ' 追加情報：３分類なら赤、黄、緑にカテゴライズ
            '--------------------------------------------------------
            Dim intCategory As Integer
            intCategory = intShn6Cd
            ' In three-class mode the codes pair up onto the c_bun_3 indexes: 1 and 2 go to 1, 3
            ' and 4 to 3, 5 and 6 to 5. So code 4 lands in pro_ListShn(3), while in six-class mode
            ' it stays in pro_ListShn(4).
            If pro_srtCdtn.srtShnBun = c_shnbun.bun_3 Then
                Select Case intShn6Cd
                    Case 1, 2
                        intCategory = 1
                    Case 3, 4
                        intCategory = 3
                    Case 5, 6
                        intCategory = 5
                End Select
            End If
            pro_ListShn(intCategory).Add(strShokuhinNm)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 明細データセット
    ''' </summary>
    ''' <param name="prm_strKonDate"></param>
    ''' <remarks></remarks>
    Protected Sub subSetMeisaiData(ByVal prm_strKonDate As String, _
                                   Optional ByVal prm_blnShnPut As Boolean = True, _
                                   Optional ByVal prm_blnEiyo As Boolean = True)
        Dim dt As New DateTime
        Dim intDay As Integer
        Dim intCol As Integer
        Dim intRow As Integer
        Dim strYoubi As String
        Dim strData As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim dblReturnVal() As Double
        Try

            ' prm_strKonDate must be in yyyyMMdd form, or parsing throws. Characters 7 and 8 give
            ' the day and ParseExact gives the weekday, so "20240405" yields day 5.
            intDay = Integer.Parse(prm_strKonDate.Substring(6, 2))
            dt = DateTime.ParseExact(prm_strKonDate, "yyyyMMdd", Nothing)
            strYoubi = pro_clsDate.fncGetYoubiName(dt, clsEnum.e_week_fmt.str1)

            '------------------------------------------------------------------------------------------
            ' 日設定
            '------------------------------------------------------------------------------------------
            intCol = pro_intCol_day
            ' The day cell holds the day number and the weekday name on two lines. Dish output is
            ' left to the subOvrSetListDataRyo hook, which writes at the current pro_intRowCnt.
            strData = intDay & vbLf & strYoubi
            Call subDataItemSet(intCol, pro_intRowCnt, strData, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)
            Call subOvrSetListDataRyo()

            '------------------------------------------------------------------------------------------
            ' 食品データ設定
            '------------------------------------------------------------------------------------------
            If prm_blnShnPut Then
                ' Each group takes two columns. The first gets list j joined with commas; the
                ' second gets list j+1 only in six-class mode. For example, with order red,
                ' yellow, green and start column 10, lists 1 and 2 go to columns 10 and 11, lists
                ' 3 and 4 to 12 and 13, and lists 5 and 6 to 14 and 15.
                intCol = pro_intCol_shn_start
                For i = 0 To 2
                    j = CInt(pro_srtCdtn.srtOrder(i))
                    strData = fncGetOutputString(pro_ListShn(j), ",")
                    Call subDataItemSet(intCol, pro_intRowCnt, strData, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)
                    intCol += 1
                    If pro_srtCdtn.srtShnBun = c_shnbun.bun_6 Then
                        k = j + 1
                        strData = fncGetOutputString(pro_ListShn(k), ",")
                        Call subDataItemSet(intCol, pro_intRowCnt, strData, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)
                    End If
                    intCol += 1

                Next

                ' Both conditions must hold: the derived class has set a column other than -1, and
                ' blnOther is set.
                If pro_intCol_shn_other <> -1 And pro_srtCdtn.blnOther Then ' その他がある場合のみセット
                    strData = fncGetOutputString(pro_ListShnOther, ",")
                    intCol = pro_intCol_shn_other
                    Call subDataItemSet(intCol, pro_intRowCnt, strData, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)
                End If
            End If

            '------------------------------------------------------------------------------------------
            ' 栄養価データ設定
            '------------------------------------------------------------------------------------------
            If prm_blnEiyo Then
                ' Nutrient values for this one date come from fncGetKonEiyoka, using the school,
                ' the srtEda number and base-class settings. They are then passed through
                ' fncEiyoDecKetaFormat with the nutrient info.
                dblReturnVal = pro_clsCom.fncGetKonEiyoka(pro_srtEiyoInfo, _
                                                         pro_srtCdtn.srtSchool.intNo, _
                                                         pro_timeKbn, _
                                                         pro_shokushuKbn, _
                                                         pro_srtCdtn.srtEda.intNo, _
                                                         prm_strKonDate, _
                                                         -1, _
                                                         pro_sys_inf.netu, _
                                                         0, _
                                                         clsEnum.e_kon_kind.yotei, _
                                                         clsEnum.e_zanshoku.no, _
                                                         "")

                Dim dblEiyoDeci() As Double
                dblEiyoDeci = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblReturnVal, pro_srtEiyoInfo, Nothing)


                ' Values go down column pro_intCol_eiyo_start from the block's first row, one row
                ' per nutrient, and their units go in the next column on the same rows.
                ' dblEiyoDeci must hold at least pro_intEiyoMax entries.
                intCol = pro_intCol_eiyo_start
                intRow = pro_intRowCnt
                For i = 0 To pro_intEiyoMax - 1
                    Call subDataItemSet(intCol, intRow, dblEiyoDeci(i), AdvanceSoftware.VBReport7.xlColor.Automatic)
                    intRow += 1
                Next

                '------------------------------------------------------------------------------------------
                ' データセット：栄養価単位
                '------------------------------------------------------------------------------------------
                intCol = pro_intCol_eiyo_start + 1
                intRow = pro_intRowCnt
                For i = 0 To pro_intEiyoMax - 1
                    Call subDataItemSet(intCol, intRow, pro_srtEiyoInfo(i).tani, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)
                    intRow += 1
                Next
            End If

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
    ''' <summary>
    ''' 料理一覧オーバーライドメソッド（編集モード）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrSetListDataRyo()

    End Sub

    Protected Sub subSetListDataRyoExec(ByVal prm_intCol As Integer, ByVal prm_listRyo As ArrayList)
        Dim intRow As Integer
        Dim listOther As ArrayList
        Dim strOther As String
        Dim i As Integer
        Dim strData As String

        Try
            intRow = pro_intRowCnt
            listOther = New ArrayList
            ' Writes one dish per row for the first pro_intRowSpan - 1 dishes and collects the
            ' rest, which are joined with line breaks into the next row. With span 6 and 8 dishes,
            ' dishes 1 to 5 fill rows R to R+4 and dishes 6 to 8 share row R+5; with 5 or fewer
            ' dishes, no merged row is written.
            For i = 0 To prm_listRyo.Count - 1
                strData = CStr(prm_listRyo(i))
                If i < pro_intRowSpan - 1 Then
                    Call subDataItemSet(prm_intCol, intRow, strData, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)
                    intRow += 1
                Else
                    listOther.Add(strData)
                End If
            Next
            If listOther.Count > 0 Then
                strOther = fncGetOutputString(listOther, Nothing)
                Call subDataItemSet(prm_intCol, intRow, strOther, False, AdvanceSoftware.VBReport7.xlColor.Automatic, AdvanceSoftware.VBReport7.xlColor.Automatic)
            End If
        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Protected Function fncGetOutputString(ByVal prm_listData As ArrayList, Optional ByVal prm_chrKugiri As Char = Nothing) As String
        Dim strData As String
        Dim strReturnVal As String

        Try
            strReturnVal = ""
            ' Nothing for a Char is the null character, so omitting prm_chrKugiri selects newline
            ' joining. With a delimiter, {"a","b"} becomes "a,b", and an empty list gives "".
            ' TrimEnd also strips delimiter characters that end the last item itself.
            If prm_chrKugiri <> vbNullChar Then
                For Each strData In prm_listData
                    strReturnVal &= strData & prm_chrKugiri
                Next
                strReturnVal = strReturnVal.TrimEnd(prm_chrKugiri)
            Else
                For Each strData In prm_listData
                    strReturnVal &= strData & System.Environment.NewLine
                Next
                ' Trims every trailing CR and LF, including line breaks left by empty trailing
                ' items.
                strReturnVal = strReturnVal.TrimEnd(vbCr, vbLf)
            End If

            Return strReturnVal
        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    Protected Function fncGetRyoNm(ByVal prm_dtRow As DataRow) As String
        Dim strRyoNm As String
        Try
            ' Reads the 料理名かな column when blnKanaRyo is set and falls back to 料理名 when that value
            ' is blank. Both columns must exist in the row.
            strRyoNm = IIf(Not pro_srtCdtn.blnKanaRyo, "料理名", "料理名かな")
            fncGetRyoNm = prm_dtRow(strRyoNm).ToString.Trim
            If fncGetRyoNm = "" Then fncGetRyoNm = prm_dtRow("料理名").ToString.Trim

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    Private Function fncGetRyoAlrString(ByVal prm_dtRow As DataRow) As String
        Dim blnResult As Boolean
        Dim i As Integer
        Dim strKonDate As String
        Dim strWhere As String = ""
        Dim strWhereKon As String = ""
        Dim dt As DataTable

        Try
            ' Returns "" when allergy marks are off. Otherwise it queries the rows for this date
            ' and dish number with 個付番号 0, and returns clsShard.pub_strAryMark if any row has
            ' either allergy flag at 1, or two spaces if none does.
            If Not pro_srtCdtn.blnAlrMark Then
                fncGetRyoAlrString = ""
                Exit Function
            End If

            strWhere = ""

            strKonDate = prm_dtRow("献立日").ToString
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品", _
                                                       pro_srtCdtn.srtSchool.intNo, _
                                                       pro_srtCdtn.srtEda.intNo, _
                                                       strKonDate, _
                                                       strKonDate)

            strWhereKon = ""
            strWhereKon = "AND T_献立予定食品.料理番号 = {0}" & System.Environment.NewLine
            strWhereKon &= "AND T_献立予定食品.個付番号 = 0"

            strWhereKon = String.Format(strWhereKon, Integer.Parse(CStr(prm_dtRow("料理番号"))))

            strWhere &= strWhereKon

            blnResult = False
            dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print2_yti, _
                                         "", _
                                         strWhere, _
                                         "", _
                                         "", _
                                         "", _
                                         clsEnum.e_db_kind.main)
            ' The loop stops at the first flagged row. The table is disposed in Finally, even if a
            ' flag fails to parse.
            Try
                For i = 0 To dt.Rows.Count - 1
                    blnResult = Integer.Parse(CStr(dt.Rows(i)("アレルギーフラグ"))) = 1 Or _
                                Integer.Parse(CStr(dt.Rows(i)("複合食品アレルギーフラグ"))) = 1
                    If blnResult Then Exit For
                Next
            Finally
                If Not dt Is Nothing Then dt.Dispose()
            End Try

            If blnResult Then
                fncGetRyoAlrString = clsShard.pub_strAryMark
            Else
                fncGetRyoAlrString = "  "
            End If

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    Protected Function fncGetShnNm(ByVal prm_dtRow As DataRow) As String
        Dim strShnKbn As String
        Dim strShnNm As String
        Try
            ' Uses the ひらがな column when blnKanaShn is set, falling back to 献立表用食品名 when that value
            ' is blank.
            strShnKbn = IIf(Not pro_srtCdtn.blnKanaShn, "献立表用食品名", "ひらがな")
            strShnNm = prm_dtRow(strShnKbn).ToString.Trim
            If strShnNm = "" Then
                strShnNm = prm_dtRow("献立表用食品名").ToString.Trim
            End If


            fncGetShnNm = ""
            ' With allergy marks on, clsShard.pub_strAryMark is prefixed when either flag equals
            ' 1, so both flag columns must then parse as integers. The mark becomes part of the
            ' filed name and therefore appears in the comma-joined food cells.
            If pro_srtCdtn.blnAlrMark Then
                If Integer.Parse(CStr(prm_dtRow("アレルギーフラグ"))) = 1 Or _
                   Integer.Parse(CStr(prm_dtRow("複合食品アレルギーフラグ"))) = 1 Then
                    fncGetShnNm = clsShard.pub_strAryMark
                End If
            End If
            fncGetShnNm = fncGetShnNm & strShnNm

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
End Class
