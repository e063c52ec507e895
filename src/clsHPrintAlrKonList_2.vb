' Builds one allergy and menu list report on top of clsPrintAlrKonList_2 by overriding its hooks.
' subSetCondition must run first, because every query, row count and header here reads the
' conditions it stores in pri_srtCdtn. subSetInitData counts detail rows per menu date through
' fncGetKonInfo and uses the total as the progress bar maximum. Each WHERE clause is built by
' pro_clsHPrintFunc from those conditions. When writing details, fncSetMeisaiData and
' subClearBufDay share pri_intOutputTimeKbn, so a time-division label and its separating borders
' appear only when the time division changes.
Imports ComCalLib.clsBasePrint
Imports ComCalLib.clsPrintAlrKonList
Imports AdvanceSoftware.VBReport7

Public Class clsHPrintAlrKonList_2
    Inherits clsPrintAlrKonList_2

#Region "サブクラスで定義する変数"

    '構造体宣言(印刷条件)
    Protected Structure srtCdtn
        Dim srtShisetsu As CdtnSub_No '施設コード
        Dim srtDate As CdtnSub_RangeDt '年月
        Dim srtShokushu As CdtnSub_No '職種コード
        Dim srtEda As CdtnSub_No '枝番
        Dim blnKsiShnPrint As Boolean '献立項目表印刷区分
    End Structure
    ''' <summary>
    ''' Created in the constructor with Me, and used by every WHERE-clause builder and by the
    ''' detail-count lookup in this class.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

#End Region

#Region "サブクラスで定義する定数"

    ''' <summary>
    ''' ヘッダー情報型
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Header cell columns; shisetsu and date_YMD share column 1, and ouin_offx is passed to
        ''' subHeadItemSetOuin as an offset, not as a column.
        ''' </summary>
        title = 10
        shisetsu = 1
        date_YMD = 1
        shokushu = 4
        sel = 13
        ''' <summary>
        ''' Equal to c_list.col_max, so the print date lands in the last printable column.
        ''' </summary>
        print_date = 56
        ouin = 40
        ouin_offx = 5
    End Enum

    ''' <summary>
    ''' リスト用の情報定数型
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_list As Integer
        ''' <summary>
        ''' Used as both the print-range end and the cell maximum in the constructor.
        ''' </summary>
        col_max = 56 'セルMAX数
    End Enum

    ''' <summary>
    ''' Column positions of the detail list; the time-division label is written in column 1.
    ''' </summary>
    Private Enum c_list_col As Integer
        time = 1
        kon_nm = 2
        bun_start = 4
        alr_start = 7
    End Enum

#End Region

#Region "メンバー変数定義"

    ''' <summary>
    ''' Holds every condition, including display names, while only the date range and print flag are
    ''' copied into the base pro_srtCdtn.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Time division of the last written detail block; -1 means none has been written since
    ''' subClearBufDay.
    ''' </summary>
    Private pri_intOutputTimeKbn As Integer

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">フォームクラス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        ' The base constructor runs before the helper is created, so the base must not reach
        ' pro_clsHPrintFunc during construction.
        MyBase.New(prm_form)
        'クラス初期化
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

        'データの開始行はほぼ同じ、クラス固有の値をコンストラクタで設定
        pro_intCol_alr_start = c_list_col.alr_start '開始行

        '献立名の開始位置を設定
        pro_intCol_kon_nm = c_list_col.kon_nm

        'パネルの開始位置を設定
        pro_intCol_bun_start = c_list_col.bun_start

        ' Row 3 is the same header row where subOvrHeadItemSet writes the print date, job type and
        ' selection names.
        pro_intRow_date = 3 '年月日
        pro_intColStart = c_header_col.shisetsu  '施設名
        pro_intColEnd = c_list.col_max '印刷範囲の終端
        pro_intColMax = c_list.col_max  'セルMAX数

    End Sub

#End Region

#Region "プロパティ設定"
    ''' <summary>
    ''' 印刷条件設定(デリゲート元より)
    ''' </summary>
    ''' <param name="prm_intShisetsuNo"></param>
    ''' <param name="prm_strShisetsuNm"></param>
    ''' <param name="prm_strDateS">印刷範囲開始日付</param>
    ''' <param name="prm_strDateE">印刷範囲終了日付</param>
    ''' <param name="prm_intShokushuNo">更新職種コード</param>
    ''' <param name="prm_intSelNo">対象枝番</param>
    ''' <param name="prm_blnKsiShnPrint">献立項目表印刷区分</param>
    ''' <remarks></remarks>
    Public Overloads Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_strDateS As String, ByVal prm_strDateE As String, ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, ByVal prm_blnKsiShnPrint As Boolean)
        Me.pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        Me.pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        Me.pri_srtCdtn.srtDate.strS = prm_strDateS
        Me.pri_srtCdtn.srtDate.strE = prm_strDateE
        Me.pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        Me.pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        Me.pri_srtCdtn.srtEda.intNo = prm_intSelNo
        Me.pri_srtCdtn.srtEda.strNm = prm_strSelNm
        Me.pri_srtCdtn.blnKsiShnPrint = prm_blnKsiShnPrint

        ' Only these two members reach the base structure; the facility, job type and branch stay
        ' private and are read directly by the overrides below.
        Me.pro_srtCdtn.srtDate = Me.pri_srtCdtn.srtDate
        Me.pro_srtCdtn.blnKsiShnPrint = Me.pri_srtCdtn.blnKsiShnPrint
    End Sub
#End Region

#Region "オーバーライドメソッド"
    ''' <summary>
    ''' Sql条件を作成(通常献立　下位クラスでオーバーライド)
    ''' </summary>
    ''' <param name="prm_strTblNm">テーブル名</param>
    ''' <returns>データ取得用の条件を返す</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetSqlWhere(ByVal prm_strTblNm As String, Optional ByVal prm_strKonDateS As String = "", Optional ByVal prm_strKonDateE As String = "") As String

        ' Blank date arguments fall back to the stored range, e.g. ("T_献立予定", "", "") queries strS
        ' to strE, while explicit dates narrow it to the caller's range; the last helper argument
        ' is -1 in every call in this class.
        Try
            Dim strSQL As String = ""

            strSQL = Me.pro_clsHPrintFunc.fncGetSqlWhere( _
                               prm_strTblNm, _
                               Me.pri_srtCdtn.srtShisetsu.intNo, _
                               IIf(prm_strKonDateS = "", Me.pri_srtCdtn.srtDate.strS, prm_strKonDateS), _
                               IIf(prm_strKonDateE = "", Me.pri_srtCdtn.srtDate.strE, prm_strKonDateE), _
                               Me.pri_srtCdtn.srtShokushu.intNo, _
                               Me.pri_srtCdtn.srtEda.intNo, _
                               -1 _
                               )

            '献立テーブル用
            If prm_strTblNm = "T_献立予定食品" Then
                ' Only the planned-food table is limited to lot number 0, matching
                ' fncOvrGetSqlWhere.
                strSQL &= " AND (T_献立予定食品.ロット番号 = 0)" + System.Environment.NewLine
            End If

            Return strSQL

        Catch ex As clsShard.ThrowException
            ' A ThrowException already raised deeper gets this class and method appended to its
            ' route and is rethrown unchanged; any other exception is wrapped in a new
            ' ThrowException.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 開始時の情報を設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subSetInitData()

        ' fncGetKonInfo also fills pro_ListKonDate and pro_ListMeisaiCnt as a side effect, so
        ' those lists are ready before details are printed.
        Try
            '印刷用行数を取得
            Dim intMaxVal As Integer = Me.fncGetKonInfo(Me.pri_srtCdtn.srtShisetsu.intNo, Me.pri_srtCdtn.srtDate.strS, Me.pri_srtCdtn.srtDate.strE,
                                                            Me.pri_srtCdtn.srtShokushu.intNo, Me.pri_srtCdtn.srtEda.intNo, Me.pri_srtCdtn.blnKsiShnPrint)
            '最大値設定
            Me.subPrgrsBarSetMaxValue(intMaxVal)
            '学年換算率は常に１とする
            Me.subSetGakunenKansanRitsu(1)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
#End Region

#Region "オーバーライドメソッド"

    ''' <summary>
    ''' 献立集計対象献立の行数を求める(通常献立) -- 見出しの印刷行数１を含む
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">[in]施設№</param>
    ''' <param name="prm_strDateS">[in]印刷対象開始日付(YYYY/MM/DD)</param>
    ''' <param name="prm_strDateE">[in]印刷対象終了日付(YYYY/MM/DD)</param>
    ''' <param name="prm_intShokushu">[in]職種コード</param>
    ''' <param name="prm_intEda">[in]枝番</param>
    ''' <param name="prm_blnKsiShnFlg">[in]献立項目表印刷区分（True：印刷あり，False：印刷なし）</param>
    ''' <returns>献立集計対象献立の行数 </returns>
    ''' <remarks></remarks>
    Private Function fncGetKonInfo(ByVal prm_intShisetsuNo As Integer,
                                   ByVal prm_strDateS As String,
                                   ByVal prm_strDateE As String,
                                   ByVal prm_intShokushu As Integer,
                                   ByVal prm_intEda As Integer,
                                   Optional ByVal prm_blnKsiShnFlg As Boolean = False) As Integer

        ' Groups consecutive rows by menu date and sums their detail counts. For example, rows
        ' dated A, A, B with counts 2, 3 and 4 give dates [A, B], counts [5, 4] and a return of 9.
        ' The grouping depends on row order, so a date that reappears after another date gets a
        ' second entry.
        Try
            Dim intRow As Integer
            Dim intKonCnt As Integer = 0
            Dim strKonDateOld As String = ""
            Dim intTotal As Integer = 0
            Dim strKonDate As String
            Dim intTimeKbn As Integer

            ' Clearing first keeps repeated calls from adding to the lists of an earlier run.
            Me.pro_ListKonDate.Clear()
            Me.pro_ListMeisaiCnt.Clear()

            Dim strWhere As String = ""
            strWhere = Me.pro_clsHPrintFunc.fncGetSqlWhere( _
                               "T_献立予定", _
                               prm_intShisetsuNo, _
                               prm_strDateS, _
                               prm_strDateE, _
                               prm_intShokushu, _
                               prm_intEda, _
                               -1 _
                               )

            '表示時のデータソース作成(レコード件数分作成)
            intTotal = 0
            Using dtKon As DataTable = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print32_yti, "", strWhere, "", "", "")
                For intRow = 0 To dtKon.Rows.Count - 1
                    strKonDate = dtKon.Rows(intRow).Item("献立日").ToString
                    ' Integer.Parse throws on a non-numeric or null time division, and the
                    ' exception is wrapped by the catch below.
                    intTimeKbn = Integer.Parse(dtKon.Rows(intRow).Item("時間区分"))
                    '前レコードと献立日が異なる場合は集計レコードを作成
                    If strKonDate <> strKonDateOld Then
                        '初回集計にて追加レコード無し
                        '以降集計レコード無条件で追加
                        If strKonDateOld <> "" Then
                            'データがあるレコードのみ作成(念の為)
                            Me.pro_ListKonDate.Add(strKonDateOld)
                            Me.pro_ListMeisaiCnt.Add(intKonCnt)
                            intTotal += intKonCnt
                            intKonCnt = 0
                        End If
                    End If
                    ' Each row adds the detail count for its own date and time division, using the
                    ' planned-menu kind and the print flag passed in.
                    intKonCnt += pro_clsHPrintFunc.fncGetKonMeisaiCnt(prm_intShisetsuNo, strKonDate, prm_intShokushu, prm_intEda, intTimeKbn, prm_blnKsiShnFlg, clsEnum.e_kon_kind.yotei, True)
                    strKonDateOld = strKonDate
                Next
            End Using
            '最後のレコード書き込み
            If strKonDateOld <> "" Then
                'データがあるレコードのみ作成(念の為)
                Me.pro_ListKonDate.Add(strKonDateOld)
                Me.pro_ListMeisaiCnt.Add(intKonCnt)
                intTotal += intKonCnt
            End If

            Return intTotal

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 固有ヘッダー項目
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            '行指定なし(初期値)
            Dim intRetRow As Integer = 0
            ' Row 1 holds the title and the ouin stamp, row 2 the facility name, and row 3 the
            ' print date, job type and selection name, before the allergy header items are set.
            intRetRow = 1 '処理F1-1 印刷領域クリア＆改行する処理

            Call subHeadItemSetTitle(c_header_col.title, intRetRow, "")
            Call subHeadItemSetOuin(c_header_col.ouin, intRetRow, c_header_col.ouin_offx, 0)
            intRetRow += 1
            Call subHeadItemSetItem(c_header_col.shisetsu, intRetRow, Me.pri_srtCdtn.srtShisetsu.strNm, False)
            intRetRow += 1
            Call subHeadItemSetPrintDate(c_header_col.print_date, intRetRow)
            subHeadItemSetItem(c_header_col.shokushu, intRetRow, Me.pri_srtCdtn.srtShokushu.strNm, False)
            subHeadItemSetItem(c_header_col.sel, intRetRow, Me.pri_srtCdtn.srtEda.strNm, False)
            subSetHeadItemSetAlr()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub



    ''' <summary>
    ''' サブクラスオーバーライド
    ''' 行バッファクリア
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subClearBufDay()
        ' Resetting to -1 makes the next detail block print its time-division label without
        ' drawing a separating border above it.
        Try
            '最後の時間区分を初期化
            pri_intOutputTimeKbn = -1
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 各クラス別条件取得(通常献立単独...下位クラスでオーバーライド)
    ''' </summary>
    ''' <param name="prm_strKonDate">対象献立日</param>
    ''' <returns>データ取得用の条件を返す</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetSqlWhere(ByVal prm_strKonDate As String) As String

        ' Uses the given menu date as both ends of the range, so only that one day is queried, and
        ' always limits results to lot number 0.
        Try
            Dim strSQL As String = ""

            strSQL = Me.pro_clsHPrintFunc.fncGetSqlWhere( _
                               "T_献立予定食品", _
                               Me.pri_srtCdtn.srtShisetsu.intNo, _
                               prm_strKonDate, _
                               prm_strKonDate, _
                               Me.pri_srtCdtn.srtShokushu.intNo, _
                               Me.pri_srtCdtn.srtEda.intNo, _
                               -1 _
                               )
            strSQL &= " AND (T_献立予定食品.ロット番号 = 0)" + System.Environment.NewLine
            Return strSQL

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 印刷情報オーバーライドメソッド
    ''' </summary>
    ''' <param name="prm_srtPrintInfo">印刷情報設定</param>
    ''' <param name="prm_dtRow">献立情報</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrSetPrintInfo(ByRef prm_srtPrintInfo As clsPrintAlrKonList.srtPrintInfo, ByVal prm_dtRow As System.Data.DataRow)

        Dim intTimeKbn As Integer
        Dim strTimeKbn As String
        Try
            ' Integer.Parse throws on a null or non-numeric value; the structure is ByRef, so the
            ' caller's copy receives both values.
            intTimeKbn = Integer.Parse(prm_dtRow("時間区分"))
            strTimeKbn = prm_dtRow("時間区分略称").ToString

            '行データの作成
            prm_srtPrintInfo.intTimeKbn = intTimeKbn
            prm_srtPrintInfo.strTimeKbnNm = strTimeKbn
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                   System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 明細データセット
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncSetMeisaiData(Optional ByVal prm_blnEnd As Object = False) As Integer
        ' Writes the buffered detail rows for one block and returns how many there were; a count
        ' of 0 returns at once and leaves pri_intOutputTimeKbn unchanged.
        Dim intListCnt As Integer
        Dim intNowRow As Integer
        Dim intEndRow As Integer
        Dim intStartCol As Integer
        Dim srtPrint As clsPrintAlrKonList.srtPrintInfo
        Dim strWork As String = ""

        Try
            'データ数チェック
            intListCnt = Me.pro_ListPrintInfo.Count
            If intListCnt = 0 Then
                Return intListCnt
            End If
            '付加項目部収集------------------------------------------------------------------
            '開始行
            intNowRow = Me.pro_intRowCnt
            ' Inclusive last row of the block, e.g. pro_intRowCnt 10 with 3 items covers rows 10
            ' to 12.
            intEndRow = Me.pro_intRowCnt + intListCnt - 1
            Call subWriteLine(intNowRow, intEndRow, Me.pro_intRowMax, 2)
            '２列目表示とリストの２件目セットは同じ
            intStartCol = 1
            '同じ時間区分の場合
            srtPrint = pro_ListPrintInfo.Item(0)
            ' The label is written only when the time division changes, so consecutive blocks of
            ' the same time division leave column 1 blank below the first label.
            If Me.pri_intOutputTimeKbn <> srtPrint.intTimeKbn Then

                '表示文字列
                strWork = srtPrint.strTimeKbnNm
                '表示
                Me.subDataItemSet(intStartCol, intNowRow, strWork, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                '最初の時間区分じゃない場合
                If Me.pri_intOutputTimeKbn <> -1 Then
                    '罫線付加
                    Call Me.subSetLineTop(intStartCol, intStartCol, intNowRow, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
                    Call Me.subSetLineBottom(intStartCol, intStartCol, intNowRow - 1, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
                End If
            End If
            '時間区分を保存
            Me.pri_intOutputTimeKbn = srtPrint.intTimeKbn
            '明細セット
            subOutputMeisaiData()
            ' prm_blnEnd is typed Object, so this comparison depends on late-bound conversion of
            ' whatever the caller passes.
            If prm_blnEnd = True Then '最終行の時
                ' The closing bottom border is drawn only when the end row is below pro_intRowMax
                ' + 6; for example, with pro_intRowMax 40, an end row of 45 gets the border and 46
                ' does not.
                If intEndRow < (Me.pro_intRowMax + 7 - 1) Then
                    '罫線付加
                    Call Me.subSetLineBottom(intStartCol, intStartCol, intEndRow, CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), CType(1879048200, xlColor), False)
                End If
            End If
            '処理終了
            Return intListCnt
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
#End Region

End Class
