''' <summary>
''' Builds a spreadsheet-style menu report. Each srtPrintInfo in pro_PrintInfo fills one six-column
''' block, up to seven blocks sit across a 42-column page, and the rows are grouped into bands by
''' time division 1 to 7. subSetCondition stores the extraction conditions. fncOvrInitBefore then
''' loads the time-division names and, when the count option is on, the planned/actual count table,
''' and fncOvrGetDataTable queries the planned menu foods for the same conditions.
''' fncCreatePrintInfo, fncCreatePrintInfoRow, subSetTimekbnInfo and subSumEiyo assemble the blocks,
''' and pro_intOutputCnt records the largest row count any block needs per time division so the
''' bands of all blocks line up. subOutputData totals those counts, prepares rows and borders,
''' writes each block and inserts page breaks through subNewPageLineJisshiKon.
''' </summary>
Public Class clsHPrintJisshiKon
    Inherits clsBasePrint

#Region "列挙体"

#Region "帳票列挙体"
    ''' <summary>
    ''' データの区分
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_data_kbn As Integer
        ''' <summary>
        ''' Row kinds inside a time-division list. A tmk row carries only the time division and
        ''' prints nothing, a ryo row prints a bracketed dish name, and a shn row prints a food with
        ''' its portion text and grams.
        ''' </summary>
        tmk = 1
        ryo = 2
        shn = 3
    End Enum

    ''' <summary>
    ''' 帳票ヘッダー列 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_header_col As Integer
        ''' <summary>
        ''' Sheet columns of header items. shisetsu and date_YMD share column 1 and are told apart
        ''' by row: the facility name goes on row 2 and the menu date on row 3. print_date at 42 is
        ''' the last column of seven 6-column blocks.
        ''' </summary>
        title = 13 'タイトル
        shisetsu = 1 '施設
        date_YMD = 1 '献立日(YYYY年MM月DD日(曜日))
        print_date = 42 '印字年月日
        ouin = 32 '押印欄
        ouin_offx = 5 '押印欄 印字位置オフセット
    End Enum

    ''' <summary>
    ''' 帳票行 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_list As Integer
        ''' <summary>
        ''' row_start_footer 64 equals row_start_item 7 plus row_max 57. subPageFormat and
        ''' subOutputData use the literals 57, 5 and 6 in place of row_max, row_start_header_m and
        ''' col_span, so a change here must be made there as well.
        ''' </summary>
        row_start_header = 1 'データ開始行（ヘッダー）
        row_start_header_m = 5 '明細開始行（ヘッダー用）
        row_start_item = 7 'データ開始行（項目）
        row_start_footer = 64 'データ開始行（フッダー）フッダーフォーマット使用時以外使用禁止
        row_max = 57 '明細行数
        row_max_footer = 3 'フッター行数
        col_max = 7  '最大作成行数(1頁の献立数)
        col_span = 6  '列間隔(実際に印字する列数)
    End Enum

    ''' <summary>
    ''' 帳票列
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_list_col As Integer
        ''' <summary>
        ''' Column offsets inside one 6-column block, counted from the block's first column.
        ''' subOutputData writes the literals 1, 4, 5 and 6, which match ryo_nm, shokusu, hitoribun
        ''' and hitoribung.
        ''' </summary>
        header = 1   '１列目
        ryo_nm = 1   '料理名・食品名
        hitoribun = 5  '一人分量
        hitoribung = 6  '一人分量ｇ
        eiyo_start = 1  '汎用栄養素
        eiyo_col_cnt = 2   '項目数
        shokusu = 4   '食数（料理専用）
    End Enum

#End Region

#End Region

#Region "クラス定数"
    ''' <summary>
    ''' Upper bound of the time-division arrays, so pro_intOutputCnt has eight slots, 0 to 7.
    ''' </summary>
    Protected Const pro_conTimekbnMax As Integer = 7
#End Region

#Region "クラス変数"

    ''' <summary>
    ''' Helper built in the constructor with this report as its owner, used for SQL conditions and
    ''' the time-division name list.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' Conditions filled by subSetCondition and read by nearly every other method, so they must be
    ''' set before the print run starts.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Holds srtPrintInfo values, one per printed block, in print order; subOutputData walks it
    ''' front to back.
    ''' </summary>
    Protected pro_PrintInfo As New ArrayList
    ''' <summary>
    ''' Slots 1 to 7 keep the maximum number of detail rows any block needs for that time division.
    ''' subSetOutputCnt adds those into slot 0, which then serves as the total row count.
    ''' </summary>
    Protected pro_intOutputCnt(pro_conTimekbnMax) As Integer
    ''' <summary>
    ''' Time division mapped to its name, filled in fncOvrInitBefore and read through
    ''' fncGetTimeKbnNm.
    ''' </summary>
    Private pri_TimeKbnNmList As New Hashtable

    '数種
    Protected pro_dtSks As New DataTable
    Protected pro_strTextSks As String = "予定:{0}人　実績:{1}人"
#End Region

#Region "クラス構造体"

    ''' <summary>
    ''' 印字対象データ抽出条件
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        ''' <summary>
        ''' blnSks decides whether fncOvrInitBefore loads pro_dtSks and whether subOutputData prints
        ''' counts. ePrintKind changes the row arithmetic of page breaks.
        ''' </summary>
        Dim srtShisetsu As CdtnSub_No '施設ＮＯ・名称
        Dim srtDate As CdtnSub_RangeDt '献立日
        Dim srtShokushu As CdtnSub_No '食種ＮＯ・名称
        Dim srtEda As CdtnSub_No '枝版ＮＯ・名称
        Dim blnAlrMark As Boolean 'アレルギーマークつける true
        Dim ePrintKind As clsEnum.e_print_kind
        Dim blnSks As Boolean '数種入れる時true
    End Structure

    ''' <summary>
    ''' プリント単位
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtPrintInfo
        ''' <summary>
        ''' PrintInfo maps a time division to an ArrayList of srtPrintInfoRow. dblEiyo holds
        ''' pro_intEiyoMax nutrient totals. intShokusyu and strKonDate are used to look up this
        ''' block's counts in pro_dtSks.
        ''' </summary>
        Public strKey As String
        Public strHeader As String
        Public PrintInfo As Hashtable
        Public dblEiyo() As Double
        Public intShokusyu As Integer
        Public strKonDate As String

    End Structure

    ''' <summary>
    ''' 印字データ抽出
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtPrintInfoRow
        ''' <summary>
        ''' strHitoriBun stays Nothing when the food has no unit name. intTimeKbn is filled only for
        ''' tmk rows.
        ''' </summary>
        Dim intKbn As c_data_kbn
        Dim strKonNm As String   '料理名・食品名
        Dim blnAlrFlg As Boolean 'アレルギー可否
        Dim strHitoriBun As String '一人分量
        Dim dblHitoriBunG As Double '一人分量g
        Dim intTimeKbn As Integer '時間区分
    End Structure

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        ' The base class is set up with the form first, so the helper created next can work
        ' against an initialised report.
        MyBase.New(prm_form)

        ' Created before subGetEiyoInfoRyaku and before any override runs, because
        ' fncOvrInitBefore calls it.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        '栄養素略称をセットする
        Call subGetEiyoInfoRyaku()
    End Sub

    ''' <summary>
    ''' 抽出条件設定
    ''' </summary>
    ''' <param name="prm_intShisetsuNo"></param>
    ''' <param name="prm_strShisetsuNm"></param>
    ''' <param name="prm_strDateS"></param>
    ''' <param name="prm_strDateE"></param>
    ''' <param name="prm_intShokushuNo"></param>
    ''' <param name="prm_strShokushuNm"></param>
    ''' <param name="prm_intSelNo"></param>
    ''' <param name="prm_strSelNm"></param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, _
                               ByVal prm_strShisetsuNm As String, _
                               ByVal prm_strDateS As String, _
                               ByVal prm_strDateE As String, _
                               ByVal prm_intShokushuNo As Integer, _
                               ByVal prm_strShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, _
                               ByVal prm_strSelNm As String, _
                               ByVal prm_blnAlrMark As Boolean, _
                               ByVal prm_ePrintKind As clsEnum.e_print_kind, _
                               ByVal prm_blnSks As Boolean)

        ' Only copies values into pro_srtCdtn. Nothing is checked here, so an empty or reversed
        ' date range reaches the queries unchanged.
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm
        pro_srtCdtn.blnAlrMark = prm_blnAlrMark
        pro_srtCdtn.ePrintKind = prm_ePrintKind
        pro_srtCdtn.blnSks = prm_blnSks

    End Sub

#Region "オーバーライドサブルーチン"
    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try

            '包括版などでタイトルと施設名印字位置が異なるため設定を見直す
            Call subSetRowStart(clsHPrintJisshiKon.c_list.row_start_item)

            '時間区分名のリストを取得する
            pri_TimeKbnNmList = pro_clsHPrintFunc.fncGetTimeKbnNmList("時間区分名正式")

            '数種
            If pro_srtCdtn.blnSks Then
                Dim strFilter As String
                Dim strSort As String
                Dim strWhere As String = ""

                ' The base fncOvrGetSqlWhere returns an empty string, so unless a subclass
                ' overrides it the count table is narrowed only by the date filter below.
                strWhere = fncOvrGetSqlWhere()

                strSort = "" '並び順なし

                ' The filter string is start date, tab, end date, tab, sort. With an empty sort it
                ' always ends in a tab.
                strFilter = pro_srtCdtn.srtDate.strS & vbTab & pro_srtCdtn.srtDate.strE _
                            & vbTab & strSort

                ' Loaded once for the whole run. subOutputData later selects single rows from it
                ' by time division, diet type and date.
                pro_dtSks = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.s_shs31, _
                                                     "", strWhere, "", strFilter)
            End If

            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException already raised further down gets this method's class and name added
            ' to its route and is re-thrown. Any other exception is wrapped in a new
            ' ThrowException, so callers only ever see that type.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Function

    ''' <summary>
    ''' 時間区分名の文字列を返す
    ''' </summary>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <returns>時間区分名</returns>
    ''' <remarks></remarks>
    Protected Function fncGetTimeKbnNm(ByVal prm_intTimeKbn As Integer) As String
        Dim strRet As String = ""
        ' Returns "" for an unknown time division, so the band label becomes "＜＞" rather than
        ' failing. The lookup matches only keys equal to a boxed Integer.
        If pri_TimeKbnNmList.ContainsKey(prm_intTimeKbn) Then
            strRet = pri_TimeKbnNmList(prm_intTimeKbn).ToString
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' データテーブル取得
    ''' </summary>
    ''' <returns>データテーブル</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            Dim strWhere As String
            Dim dtData As DataTable

            ' Builds the base condition on T_献立予定食品 from facility, date range, diet type and
            ' branch number, the same values subSumEiyo later uses for nutrient totals.
            strWhere = pro_clsHPrintFunc.fncGetSqlWhere("T_献立予定食品", pro_srtCdtn.srtShisetsu.intNo, _
                                                        pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, _
                                                        pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.srtEda.intNo)

            ' Further limits the rows to lot number 0.
            strWhere &= " AND (T_献立予定食品.ロット番号 = 0)" & Environment.NewLine

            dtData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print146_yti, "", strWhere)

            Return dtData
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Function

    ''' <summary>
    ''' ヘッダー項目セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer = 0

            ' Row 1 carries the title at column 13 and the seal box at column 32, shifted by
            ' offset 5. Row 2 carries the facility name and row 3 the print date at column 42.
            intRow = 1    '1行目

            'タイトル
            Call subHeadItemSetTitle(clsHPrintJisshiKon.c_header_col.title, _
                                     intRow)
            '押印欄
            Call subHeadItemSetOuin(clsHPrintJisshiKon.c_header_col.ouin, _
                                    intRow, _
                                    clsHPrintJisshiKon.c_header_col.ouin_offx)

            intRow += 1   '2行目

            '施設名
            Call subHeadItemSetItem(clsHPrintJisshiKon.c_header_col.shisetsu, _
                                    intRow, _
                                    pro_srtCdtn.srtShisetsu.strNm)

            intRow += 1   '3行目

            '印字年月日
            Call subHeadItemSetPrintDate(clsHPrintJisshiKon.c_header_col.print_date, _
                                 intRow)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub
#End Region

#Region "サブルーチン"

    ''' <summary>
    ''' 印字データ設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Function fncCreatePrintInfo(ByVal prm_strKey As String, _
                                          ByVal prm_strHeader As String, _
                                          ByVal prm_intShokusyu As Integer, _
                                          ByVal prm_strKondate As String) As srtPrintInfo
        Try
            ' Declaring the upper bound as pro_intEiyoMax - 1 gives exactly pro_intEiyoMax
            ' elements, all 0, ready for subSumEiyo to add into.
            Dim dblEiyo(pro_intEiyoMax - 1) As Double
            Dim srtPrintInfoWk As New srtPrintInfo


            srtPrintInfoWk.strKey = prm_strKey
            srtPrintInfoWk.strHeader = prm_strHeader
            ' Each block gets its own new Hashtable, so time-division lists added through
            ' subSetTimekbnInfo never leak between blocks.
            srtPrintInfoWk.PrintInfo = New Hashtable
            srtPrintInfoWk.dblEiyo = dblEiyo
            srtPrintInfoWk.intShokusyu = prm_intShokusyu
            srtPrintInfoWk.strKonDate = prm_strKondate

            Return srtPrintInfoWk

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Function

    ''' <summary>
    ''' 印字行データ設定
    ''' </summary>
    ''' <param name="prm_strKonNm">料理名・食品名</param>
    ''' <param name="prm_dtRow">栄養情報を計算するためのデータ行</param>
    ''' <remarks></remarks>
    Protected Function fncCreatePrintInfoRow(ByVal prm_strKonNm As String, _
                                         ByVal prm_intKbn As c_data_kbn, _
                                         ByVal prm_dtRow As DataRow) _
                                         As srtPrintInfoRow
        Try
            Dim intRowKbn As c_data_kbn
            Dim srtPrintInfo As New srtPrintInfoRow

            intRowKbn = prm_intKbn
            srtPrintInfo.intKbn = prm_intKbn

            srtPrintInfo.strKonNm = prm_strKonNm
            Select Case intRowKbn
                Case c_data_kbn.shn
                    ' The portion text is built only when a unit name exists. For example 1.5 with
                    ' unit "個" becomes "1.50個" through the "#0.00" format.
                    Dim strTani As String = prm_dtRow.Item("一人分量単位名").ToString
                    If strTani <> "" Then
                        Dim dblHitoriBun As Double = _
                                            Double.Parse(prm_dtRow.Item("一人分量"))
                        srtPrintInfo.strHitoriBun = dblHitoriBun.ToString("#0.00") & strTani
                    End If

                    ' Grams are parsed for every shn row, whatever the unit. A DBNull or
                    ' non-numeric value throws and comes back wrapped as a ThrowException.
                    srtPrintInfo.dblHitoriBunG = _
                        Double.Parse(prm_dtRow.Item("一人分量g"))
                    srtPrintInfo.blnAlrFlg = False

                    ' Or evaluates both sides, so both flag columns must parse. Either flag equal
                    ' to 1 marks the food, the second covering allergens inside composite foods.
                    If _
                        ((Integer.Parse(prm_dtRow.Item("アレルギーフラグ")) = 1) Or _
                        (Integer.Parse(prm_dtRow.Item("複合食品アレルギーフラグ")) = 1)) Then '複合食品に含まれるフラグ
                        srtPrintInfo.blnAlrFlg = True
                    End If
                ' Only tmk rows carry a time division. ryo rows keep just the name and zero
                ' values.
                Case c_data_kbn.tmk
                    srtPrintInfo.intTimeKbn = _
                        Integer.Parse(prm_dtRow.Item("時間区分"))
            End Select

            Return srtPrintInfo

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Function

    ''' <summary>
    ''' 栄養価の設定
    ''' </summary>
    ''' <param name="prm_strDate">献立日</param>
    ''' <param name="prm_intShokushu">食種名</param>
    ''' <param name="prm_dblEiyoSum">該当時間区分のdblEiyoに加算する</param>
    ''' <remarks></remarks>
    Protected Sub subSumEiyo(ByVal prm_strDate As String, _
                             ByVal prm_intShokushu As Integer, _
                             ByRef prm_dblEiyoSum() As Double)
        Try

            Dim dblTempEiyo() As Double
            ' Fetches planned-menu nutrients for one date and diet type using the facility and
            ' branch from pro_srtCdtn.
            dblTempEiyo = pro_clsCom.fncGetKonEiyokaSisetu(pro_srtEiyoInfo, _
                                                      pro_srtCdtn.srtShisetsu.intNo, _
                                                      0, prm_intShokushu, _
                                                      pro_srtCdtn.srtEda.intNo, _
                                                      prm_strDate, _
                                                      -1, pro_sys_inf.netu, _
                                                      0, clsEnum.e_kon_kind.yotei, _
                                                      clsEnum.e_zanshoku.Zanshoku)
            '--------------------------------------------------------------
            '○積上げなので、残食の加味はない栄養計算をするため[Zanshoku]を使用
            '--------------------------------------------------------------

            '[srtEiyoka]構造体定義順でセットする事　★Layout変更NG★
            dblTempEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblTempEiyo, _
                                                                pro_srtEiyoInfo)

            '該当時間区分に加算していく
            For intEiyoCnt As Integer = 0 To pro_intEiyoMax - 1
                ' Adds element by element into the caller's array, normally a block's dblEiyo. The
                ' two arrays must line up in the same nutrient order and hold at least
                ' pro_intEiyoMax elements.
                prm_dblEiyoSum(intEiyoCnt) += dblTempEiyo(intEiyoCnt)
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' 印字データ時間区分設定
    ''' </summary>
    ''' <param name="prm_intTimeKbn"></param>
    ''' <param name="prm_ListPrintInfoRow"></param>
    ''' <param name="prm_PrintInfo"></param>
    ''' <param name="prm_lngMeisaiCnt"></param>
    ''' <remarks></remarks>
    Protected Sub subSetTimekbnInfo(ByVal prm_intTimeKbn As Integer, _
                                              ByRef prm_ListPrintInfoRow As ArrayList, _
                                              ByRef prm_PrintInfo As Hashtable, _
                                              ByRef prm_lngMeisaiCnt As Long)
        Try
            '印字行数の設定
            prm_PrintInfo.Add(prm_intTimeKbn, prm_ListPrintInfoRow.Clone)
            ' Keeps the largest row count seen for this time division over all blocks, so every
            ' block reserves the same band height in subOutputData.
            If pro_intOutputCnt(prm_intTimeKbn) < prm_lngMeisaiCnt Then
                pro_intOutputCnt(prm_intTimeKbn) = prm_lngMeisaiCnt
            End If

            ' Resets the caller's list and counter by reference, ready for the next time division.
            prm_ListPrintInfoRow.Clear()
            prm_lngMeisaiCnt = 0
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' テンプレートの行数を超える場合行と罫線を追加する
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subPageFormat()

        Try
            '明細行数を超える時コピーする
            If pro_intOutputCnt(0) > 57 Then
                Dim lngCnt As Long

                For lngCnt = 58 To pro_intOutputCnt(0)

                    subRowInsertCopied(fncGetRowStart() + 2, fncGetRowStart() + 3)             'コピー行
                Next
            End If
            '罫線
            Dim col_S As Integer = 1
            Dim col_E As Integer = 7
            Dim row_S As Integer = 42

            ' Walks the bands from row 7. The first non-empty time division only moves the end
            ' row. Each later one copies the range from row 7 to the current band boundary, using
            ' the values 1, 7 and 42, and draws a top line there. For example counts of 5 for
            ' division 1 and 4 for division 3 give a boundary at row 12 and an end row of 16.
            Dim intStartRow As Integer = 7
            Dim intEndRow As Integer = 7
            Dim blnFirstFlg As Boolean = True

            Dim intCnt As Integer

            For intCnt = 1 To pro_intOutputCnt.Length - 1
                If pro_intOutputCnt(intCnt) > 0 Then
                    If blnFirstFlg Then
                        intEndRow += pro_intOutputCnt(intCnt)
                        blnFirstFlg = False
                    Else
                        Dim intEnd As Integer
                        intEnd = intEndRow
                        Call subDataCopyPaste(col_S, col_E, row_S, intStartRow, col_S, intEnd, True)
                        subSetLineTop(col_S, row_S, intEnd)
                        intEndRow += pro_intOutputCnt(intCnt)
                    End If

                End If
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' 出力行数をカウントする
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subSetOutputCnt()
        ' Adds slots 1 to 7 onto whatever slot 0 already holds rather than resetting it, so slot 0
        ' is the total only after a single call.
        For intCnt2 As Integer = 1 To pro_intOutputCnt.Length - 1
            pro_intOutputCnt(0) += pro_intOutputCnt(intCnt2)
        Next
    End Sub


    ''' <summary>
    ''' フッター開始行を取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetFooterStartRow() As Integer
        Try
            ' Keeps the template footer at row 64 until the total reaches 57 rows. After that the
            ' footer follows the data: a total of 60 gives 7 + 60 = 67, and exactly 57 also gives
            ' 64.
            Dim intRow As Integer = clsHPrintJisshiKon.c_list.row_start_footer

            If pro_intOutputCnt(0) >= clsHPrintJisshiKon.c_list.row_max Then
                intRow = clsHPrintJisshiKon.c_list.row_start_item + pro_intOutputCnt(0)
            End If
            Return intRow

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Function

    ''' <summary>
    ''' データ印字
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subOutputData(Optional ByVal prm_strDateH As String = "")
        Try
            Dim dblData As Double
            Dim intRow As Integer, intItemCount As Integer, intOutputRow As Integer, intColumn As Integer, intTotalColumn As Integer, intLine As Integer
            Dim eKijunSsu As clsEnum.e_kijun_shokusuu
            Dim strData As String '汎用格納用
            Dim srtWkPrintInfo As srtPrintInfo

            intColumn = 0
            intOutputRow = 0
            intLine = 0
            intTotalColumn = 0


            '作成行数の設定
            eKijunSsu = pro_clsCom.fncGetSisetuKijunSsu(pro_srtCdtn.srtShisetsu.intNo)

            ' Must run before the block loop, because subPageFormat and fncGetFooterStartRow read
            ' slot 0 as the total row count.
            Call subSetOutputCnt()

            Dim intPrintCnt As Integer = 0
            Dim intColumnAddCnt As Integer = 0
            For Each srtWkPrintInfo In pro_PrintInfo
                '1行分の最大数を作った時にデータ印字開始セル確認

                If intPrintCnt Mod clsHPrintJisshiKon.c_list.col_max = 0 Then

                    ' Closes the previous page with a break based on its last block's row total,
                    ' using 6 header rows, 7 blocks, 57 rows and 3 footer rows, before starting a
                    ' new sheet page.
                    If intPrintCnt <> 0 Then
                        '☆彡既存の改ページ処理を使用すると行数を見た処理によって改ページ位置がおかしくなる
                        '今回の１１種類表示では7行で行の設定数を超えるので設定数を超えてしまう
                        '１日開業なので１人７行 ×７人×６列 分毎に改ページを挿入します
                        subNewPageLineJisshiKon(6, _
                                               clsHPrintJisshiKon.c_list.col_max, _
                                               clsHPrintJisshiKon.c_list.row_max, _
                                               intTotalColumn, _
                                               3, _
                                              False)

                        subNewPage()

                    End If

                    ' Runs for every page, the first included, so each page gets the extra rows
                    ' and band borders.
                    Call subPageFormat() '罫線・行を修正

                    ' The menu date goes at column 1, row 3, only when the caller supplies one.
                    If prm_strDateH <> "" Then
                        Call subDataItemSet(c_header_col.date_YMD, 3, pro_clsDate.fncGetYmdJp(prm_strDateH, True, True))
                    End If

                    intPrintCnt = 0
                    intColumnAddCnt = 0
                End If

                '見出し設定
                intOutputRow = 5
                intColumn = 1 + intColumnAddCnt

                strData = srtWkPrintInfo.strHeader
                Call subDataItemSet(intColumn, intOutputRow, strData)


                ' Every block restarts at the band start row, and the bands advance by the shared
                ' maxima, which keeps blocks aligned side by side.
                pro_intRowCnt = fncGetRowStart() '基本行早見でセットする
                intTotalColumn = 0
                '時間区分の数分繰り返し
                For intHead As Integer = 1 To pro_conTimekbnMax

                    intOutputRow = pro_intRowCnt

                    ' A band is printed for a time division only if some block has rows in it. A
                    ' block with no list for that division still skips the band's rows.
                    If pro_intOutputCnt(intHead) > 0 Then

                        ' Only the leftmost block on a page labels the band; the other blocks get
                        ' an empty cell.
                        If intPrintCnt Mod clsHPrintJisshiKon.c_list.col_max = 0 Then
                            strData = "＜" & fncGetTimeKbnNm(intHead) & "＞"
                        Else
                            strData = ""
                        End If

                        intColumn = 1 + intColumnAddCnt
                        Call subDataItemSet(intColumn, intOutputRow, strData)


                        '数種  2018.12.12
                        If srtWkPrintInfo.PrintInfo.ContainsKey(intHead) And pro_srtCdtn.blnSks Then
                            Dim srtSks As DataRow() = Nothing
                            Dim intYotei As Integer = 0
                            Dim intJtys As Integer = 0
                            Dim strWhere As String


                            ' Selects from pro_dtSks by time division, this block's diet type and
                            ' its menu date string; only the first matching row is used.
                            strWhere = String.Format("時間区分={0} AND 食種区分={1} AND 献立日={2}", _
                                                    intHead, srtWkPrintInfo.intShokusyu, srtWkPrintInfo.strKonDate)
                            srtSks = pro_dtSks.Select(strWhere)
                            ' When pro_dtSks holds no row for this time division, diet type and
                            ' date, both counts print as 0.
                            If srtSks.Length > 0 Then
                                ' When pro_dtSks holds no row for this time division, diet type
                                ' and date, both counts print as 0.
                                intYotei = Integer.Parse(srtSks(0).Item("予定食数"))
                                intJtys = Integer.Parse(srtSks(0).Item("実績食数"))
                            End If

                            strData = String.Format(pro_strTextSks, intYotei, intJtys)
                            intColumn = 4 + intColumnAddCnt
                            Call subDataItemSet(intColumn, intOutputRow, strData)
                        End If
                    End If

                    If srtWkPrintInfo.PrintInfo.ContainsKey(intHead) Then
                        Dim blnPrintt As Boolean = True
                        Dim aliList As ArrayList = _
                                                srtWkPrintInfo.PrintInfo(intHead)

                        For Each srtPrintInfoRow As srtPrintInfoRow In aliList

                            ' A tmk row prints nothing but still takes a row through the increment
                            ' after the Select, so the first row of a band can hold the label
                            ' written above.
                            Select Case srtPrintInfoRow.intKbn
                                Case clsHPrintJisshiKon.c_data_kbn.tmk
                                Case clsHPrintJisshiKon.c_data_kbn.ryo
                                    '数種　2行消費　１行目
                                    If blnPrintt = False Then
                                        intOutputRow = intOutputRow + 1
                                    Else
                                        blnPrintt = False
                                    End If

                                    intColumn = 1 + intColumnAddCnt
                                    strData = "【" & srtPrintInfoRow.strKonNm & "】"
                                    Call subDataItemSet(intColumn, intOutputRow, strData)

                                Case clsHPrintJisshiKon.c_data_kbn.shn
                                    intColumn = 1 + intColumnAddCnt
                                    Dim strAlrMark As String = "　"
                                    ' The mark is added only when the option is set and the food
                                    ' is flagged. Otherwise a full-width space keeps names
                                    ' aligned.
                                    If pro_srtCdtn.blnAlrMark And srtPrintInfoRow.blnAlrFlg Then
                                        strAlrMark = clsShard.pub_strAryMark
                                    End If
                                    strData = strAlrMark & srtPrintInfoRow.strKonNm

                                    Call subDataItemSet(intColumn, intOutputRow, strData)

                                    ' Portion text goes in block column 5 and grams as a number in
                                    ' column 6.
                                    intColumn = 5 + intColumnAddCnt
                                    strData = srtPrintInfoRow.strHitoriBun
                                    Call subDataItemSet(intColumn, intOutputRow, strData)

                                    intColumn = 6 + intColumnAddCnt
                                    dblData = srtPrintInfoRow.dblHitoriBunG
                                    Call subDataItemSet(intColumn, intOutputRow, dblData)
                            End Select
                            intOutputRow = intOutputRow + 1
                        Next
                    End If

                    ' Advances by the shared maximum, not by this block's own row count, so the
                    ' next band starts at the same row in every block.
                    pro_intRowCnt = pro_intRowCnt + pro_intOutputCnt(intHead)
                    ' Ends as the sum of the band heights. The next page break and the final break
                    ' use it as the page's row total.
                    intTotalColumn = intTotalColumn + pro_intOutputCnt(intHead)
                Next

                '**********************************************
                '栄養素項目の印字
                '**********************************************
                intOutputRow = fncGetFooterStartRow()
                intColumn = 1 + intColumnAddCnt
                Call subDataItemSetEiyo(intColumn, intOutputRow, srtWkPrintInfo.dblEiyo)


                '食事量（最後部分に定型分改行宜しき文を印字）
                If intColumn = 1 Then
                    If eKijunSsu = clsEnum.e_kijun_shokusuu.shokusyu AndAlso pro_srtCdtn.blnSks Then
                        Call subDataItemSet(intColumn, intOutputRow + 3, pro_conRyoShokusuuComment)
                    End If
                End If


                intPrintCnt = intPrintCnt + 1
                ' Moves to the next 6-column block; the seventh block starts at column 37 and ends
                ' at column 42.
                intColumnAddCnt = intColumnAddCnt + 6

            Next

            ' Applies page breaks to the last page, which no later block would trigger.
            Call subNewPageLineJisshiKon(6, _
                                      clsHPrintJisshiKon.c_list.col_max, _
                                      clsHPrintJisshiKon.c_list.row_max, _
                                      intTotalColumn, _
                                      3, _
                                       False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Sub

    ''' <summary>
    ''' 指定行数を超えたときに改ページと必要に応じてヘッダー行をコピーする
    ''' </summary>
    ''' <param name="prm_intMaxRowCnt">１頁の行数</param>
    ''' <param name="prm_intTotalRowCnt">出力行数（タイトル行は含まない）</param>
    ''' <remarks></remarks>
    Private Sub subNewPageLineJisshiKon(ByVal prm_intHeaderRowCnt As Integer, _
                                        ByVal prm_intMaxColCnt As Integer, _
                                        ByVal prm_intMaxRowCnt As Integer, _
                                        ByVal prm_intTotalRowCnt As Integer, _
                                        Optional ByVal prm_intFooterRowCnt As Integer = 0, _
                                        Optional ByVal prm_blnHeadCopy As Boolean = False)
        Try

            ' Nothing is done while the total fits in one page's rows; 57 or fewer rows returns at
            ' once.
            If prm_intTotalRowCnt <= prm_intMaxRowCnt Then
                Return
            End If

            Dim intMukudukeRowCnt As Integer
            Dim intTotalRowCntWk As Integer  '最小改ページ用行数
            Dim intTotalPageCnt As Integer
            Dim intRowCnt As Integer

            ' A page unit is 57 rows plus 3 footer rows, 60 rows, and the footer is also added to
            ' the total.
            intMukudukeRowCnt = prm_intMaxRowCnt + prm_intFooterRowCnt  'フッターは最後に登録されるため見出しを含めるとずれが生じる
            intTotalRowCntWk = prm_intTotalRowCnt + prm_intFooterRowCnt

            ' The page count is the total divided by the unit, passed through fncHasuShori with
            ' the kirisute mode. An exact multiple is reduced by one because no break is needed
            ' after the last full page: a total of 117 becomes 120, giving 2 and then 1 break.
            intTotalPageCnt = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, intTotalRowCntWk / intMukudukeRowCnt)


            If (intTotalRowCntWk Mod intMukudukeRowCnt) = 0 Then
                intTotalPageCnt -= 1
            End If


            For intCnt As Integer = 1 To intTotalPageCnt

                '改行入力判定
                If pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview Then
                    ' In preview each earlier page gained 6 copied header rows, so the break rows
                    ' step by 66: break 1 lands on row 67 and break 2 on row 133. Otherwise the
                    ' step is 60: break 1 is on row 67 and break 2 on row 127.
                    intRowCnt = intCnt * (intMukudukeRowCnt + prm_intHeaderRowCnt) + 1
                Else
                    intRowCnt = intCnt * intMukudukeRowCnt + prm_intHeaderRowCnt + 1
                End If

                '改ページの場合、改行を一番先に挿入する
                '挿入行に改行を挿入する
                fncGetCellObj(1, intRowCnt).Break = True

                ' Header rows 1 to 6 are inserted as copies at the break row in preview, or when
                ' head copy is requested. Their content is then copied over 7 columns, and the
                ' seal box is set on the row above.
                If pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview _
                    Or prm_blnHeadCopy Then '改ページの時は、２ページ目以降行の複写は必要

                    '挿入行にヘッダー行をコピーした行を挿入
                    Call subMultiRowInsertCopied(1, prm_intHeaderRowCnt, clsHPrintJisshiKon.c_list_col.header, 42, intRowCnt)

                    'ヘッダーコピー(ページ数、日付など　必要時には書き加え)
                    Call subDataCopy(1, 1, prm_intMaxColCnt, prm_intHeaderRowCnt)

                    '挿入ページにヘッダーをコピー
                    Call subDataPaste(1, intRowCnt)

                    '押印欄処理
                    Call subHeaderOuinSet(intRowCnt - 1)

                End If

                ' Both print and preview close the page above the break with a bottom line across
                ' columns 1 to 42.
                If (pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.print) _
                        OrElse (pro_srtCdtn.ePrintKind = clsEnum.e_print_kind.preview) Then

                    '一ページ目の罫線処理
                    Call subSetLineBottom(clsHPrintJisshiKon.c_list_col.header, _
                                          42, _
                                          intRowCnt - 1)
                End If

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw ex

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' 各帳票ごとに印字対象データ抽出条件を作成するサブルーチン
    ''' </summary>
    ''' <returns>Sql文特定の: where, sort文</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrGetSqlWhere() As String
        ' The base adds no condition. Subclasses may return a WHERE fragment that fncOvrInitBefore
        ' passes when loading the count table.
        Return ""
    End Function
End Class
