'---------------------------------------------------------------------
'	クラス名		 : clsShnkanetukakou
'---------------------------------------------------------------------
''' <summary>
''' Fills one sheet per date and time group of the selected meal type and variant. Dish names go
''' into four sections whose cooking-style codes come from M_出力調理形態設定.
''' </summary>
Public Class clsShnkanetukakou
    Inherits clsBasePrint
    ''' <summary>
    ''' Set when a date and time group that wrote at least one dish name ends. The next group's
    ''' first matching row then opens a new sheet before writing its header, and the flag is
    ''' cleared. Because it is a field, it carries over between calls of
    ''' fncListField_PrintSKKKirokubo, so the very first group always writes onto the starting
    ''' sheet.
    ''' </summary>
    Private Pri_blnKaiPage As Boolean = False
    '-------------------------------------------------------------------------
    ' プロパティ
    '-------------------------------------------------------------------------
    '印刷処理(ヘッダー)クラス
    Protected pro_clsHPrintFunc As clsHPrintFunc
    ''' <summary>
    ''' Filled by fncOvrInitBefore, which puts the name from master row i at index i + 1 and leaves
    ''' index 0 empty. subsetSubHead indexes it directly by a row's 時間区分 value, so that value must
    ''' lie between 1 and the number of master rows read.
    ''' </summary>
    Private pri_TimeKbnNm() As String

    ''' <summary>
    ''' 帳票固有の印刷必要項目構造体
    ''' </summary>
    Protected Structure srtCdtn
        Public srtShisetu As CdtnSub_No            '施設番号
        Public intHacchuuNo As Integer             '発注NO
        Public srtDate As CdtnSub_RangeDt          '対象年月
        Public intShokushuNo As Integer            '食種区分
        Public srtShokushuNm As String             '食種名
        Public intSelNo As Integer                 '献立枝
        Public srtSelNm As String                  '献立枝
        ''' <summary>
        ''' These codes are joined into an IN list by fncGetSqlWhere, so the array must hold at
        ''' least one element.
        ''' </summary>
        Public intTimeKbn() As Integer             '時間
        ''' <summary>
        ''' subSetCondition sets this to the same value as intSelNo.
        ''' </summary>
        Public intEda As Integer
        Public ePrintKind As clsEnum.e_print_kind  '出力帳票種類
        Public srtFromTodate As String             '対象期間(帳票名に使用する)
    End Structure

    ''' <summary>
    ''' Filled only by subSetCondition, which must run before printing. The WHERE clause, the sheet
    ''' header and the per-group sub-header all read from it.
    ''' </summary>
    Protected pri_srtCdtn As srtCdtn

#Region " enum "
    ''' <summary>
    ''' ヘーダ部の項目セル位置
    ''' </summary>
    Private Enum c_header_col
        ''' <summary>
        ''' These columns pair with rows counted from row_start_header. The title and the seal box
        ''' sit on row 1 (3 - 2) and the facility name on row 3. The date, meal type, variant, time
        ''' name and print date all share row 5 (3 + 2).
        ''' </summary>
        title = 5
        ouin = 12
        ouin_offx = 0
        shisetsu = 1
        date_YM = 1
        shokushu = 5
        selkubun = 9
        timekubun = 11
        print_date = 14
    End Enum

    ''' <summary>
    ''' 明細部の行位置
    ''' </summary>
    Private Enum c_list
        ''' <summary>
        ''' These are the start rows of the four dish sections. With the capacities set in
        ''' MaxyouryouAry (6, 6, 2, 4), the sections cover rows 8 to 13, 16 to 21, 24 to 25 and 28
        ''' to 31. Changing a start row or a capacity can make two sections write into the same
        ''' rows.
        ''' </summary>
        row_start_header = 3
        row_start_agitem = 8
        row_start_ymitem = 16
        row_start_niitem = 24
        row_start_ititem = 28
    End Enum

    ''' <summary>
    ''' 明細部の列位置
    ''' </summary>
    Private Enum c_list_col
        ''' <summary>
        ''' Every dish name and every joined overflow line goes to this one column; the section
        ''' decides only the row.
        ''' </summary>
        kondate = 1
    End Enum
#End Region

#Region " 構造体定義 "
    ''' <summary>
    ''' Holds the four key values of one data row. Only iJikanKubun and strKondateDate are compared
    ''' between rows, so rows that differ only in meal type or variant stay in the same group and on
    ''' the same sheet.
    ''' </summary>
    Private Structure KON22BreakKey_Type
        Public iShokusyuNo As Integer    '食種区分
        Public strKondateDate As String  '献立日
        Public iJikanKubun As Integer    '時間区分
        Public iSentaku As Integer       '献立選択
    End Structure
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base class is set up first, and then the header print helper is given this instance.
        MyBase.New(prm_form)
        '印刷クラス生成
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
    ''' <summary>
    ''' 条件汎用構造体への条件のセット
    ''' </summary>
    ''' <param name="prm_intShisetuNo">施設番号</param>
    ''' <param name="prm_strShisetuNm">施設名</param>
    ''' <param name="prm_strDateS">開始日付</param>
    ''' <param name="prm_strDateE">終了日付</param>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <param name="prm_ePrintKind">印刷種類</param>
    Public Sub subSetCondition(ByVal prm_intShisetuNo As Integer, ByVal prm_strShisetuNm As String, ByVal prm_intShokushuno As Integer, ByVal prm_srtShokushuNm As String, _
                               ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                               ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                               ByVal prm_intTimeKbn() As Integer,
                ByVal prm_ePrintKind As clsEnum.e_print_kind)

        Me.pri_srtCdtn.srtShisetu.intNo = prm_intShisetuNo
        Me.pri_srtCdtn.srtShisetu.strNm = prm_strShisetuNm
        Me.pri_srtCdtn.intShokushuNo = prm_intShokushuno
        Me.pri_srtCdtn.srtShokushuNm = prm_srtShokushuNm
        Me.pri_srtCdtn.intSelNo = prm_intSelNo
        Me.pri_srtCdtn.srtSelNm = prm_strSelNm
        Me.pri_srtCdtn.srtDate.strS = prm_strDateS
        Me.pri_srtCdtn.srtDate.strE = prm_strDateE
        ' Arrays are reference types, so the caller's array itself is kept here; later changes to
        ' its elements show up in the next WHERE clause built.
        Me.pri_srtCdtn.intTimeKbn = prm_intTimeKbn

        Me.pri_srtCdtn.intEda = prm_intSelNo
        Me.pri_srtCdtn.ePrintKind = prm_ePrintKind

    End Sub

    ''' <summary>
    '''   帳票固有の初期処理オーバーライド用
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        'DB生成
        Dim clsDb As clsDbMain = New clsDbMain
        Try

            Dim sWhere As String
            ' Rows with a time code of 0 or less are excluded, so the loop below can map position
            ' i to index i + 1.
            sWhere = "時間区分 > 0"

            Using TimeKbn_DataTable As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_timekbn, "", sWhere, "", "", "", clsEnum.e_db_kind.code)
                For i As Integer = 0 To TimeKbn_DataTable.Rows.Count - 1
                    ' ReDim Preserve grows the array by one slot per row and keeps the names
                    ' already stored. When the query returns no rows, the array stays Nothing and
                    ' the first lookup in subsetSubHead fails.
                    ReDim Preserve pri_TimeKbnNm(i + 1)
                    pri_TimeKbnNm(i + 1) = TimeKbn_DataTable.Rows(i)("時間区分名正式")
                Next
            End Using

            Return True
        Catch kye As clsShard.ThrowException
            ' Every method in this class follows the same pattern. A ThrowException gets this
            ' class and method appended to its route and is rethrown as is. Any other exception is
            ' wrapped in a new ThrowException that carries the same route, so callers only ever
            ' see one exception type.
            kye.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    '''   帳票固有のデータ取得オーバーライド用
    ''' </summary>
    ''' <returns>取得データ</returns>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim sWhere As String
            Dim sSql As String

            ' Builds the filter from the values stored by subSetCondition; see fncGetSqlWhere for
            ' how each one is turned into SQL.
            sWhere = fncGetSqlWhere(Me.pri_srtCdtn.srtShisetu.intNo, _
                                    Me.pri_srtCdtn.intShokushuNo, _
                                    Me.pri_srtCdtn.intSelNo, _
                                    Me.pri_srtCdtn.srtDate.strS, _
                                    Me.pri_srtCdtn.srtDate.strE, _
                                    Me.pri_srtCdtn.intTimeKbn)

            sSql = ""

            '利用数算出処理
            Me.pro_clsCom.subInsUseRyoCalc(Me.pri_srtCdtn.srtShisetu.intNo, _
                                                Me.pri_srtCdtn.srtDate.strS, _
                                                Me.pri_srtCdtn.srtDate.strE, _
                                                "", _
                                                clsEnum.e_hacchu_kbn.NO_SELECT, False, True, True)
            'レコード取得
            Dim sTmpTableName As String = clsShard.pub_strWkPlace & "W_料理調理日"

            ' subInsUseRyoCalc is called before this query with the facility and date range. The
            ' SELECT then reads the work table whose name is pub_strWkPlace followed by W_料理調理日;
            ' String.Format puts that name in place of {0}.
            sSql = "SELECT KR.調理日 [献立日], KR.調理時間区分 [時間区分], KR.食種区分, KR.献立枝番, KR.料理番号 " & Environment.NewLine
            sSql = sSql & " ,KR.調理形態大分類, KR.調理形態小分類, KR.料理名, TK.表示順 " & Environment.NewLine
            sSql = sSql & " FROM [{0}] KR " & Environment.NewLine
            ' The inner join drops any dish whose style pair has no M_調理形態 row, and supplies the
            ' 表示順 column that the detail loop parses.
            sSql = sSql & " INNER JOIN M_調理形態 TK " & Environment.NewLine
            sSql = sSql & "       ON KR.調理形態大分類=TK.調理形態大分類 AND KR.調理形態小分類=TK.調理形態小分類 " & Environment.NewLine
            sSql = sSql & " WHERE " & sWhere & Environment.NewLine
            ' Sorting by date and then by time keeps each date and time group in one contiguous
            ' run. A new group starts whenever either value changes, so any other order would
            ' split one group across several sheets.
            sSql = sSql & " Order by KR.調理日, KR.調理時間区分, KR.料理番号 "

            'SQL文に変数の内容を埋め込む
            sSql = String.Format(sSql, sTmpTableName)

            Return pro_clsDb.fncGetQueryData(sSql)
        Catch kye As clsShard.ThrowException
            kye.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    '''   帳票に応じたSQL_WHER文を作成する
    ''' </summary>
    ''' <param name="prm_sisetu">施設</param>
    ''' <param name="prm_shokushu">食種区分</param>
    ''' <param name="prm_selno">献立枝番</param>
    ''' <param name="prm_datefrom">調理開始期間</param>
    ''' <param name="prm_dateto">調理終了期間</param>
    ''' <param name="prm_timekbn">時間区分</param>
    ''' <returns>SQL_WHER文</returns>
    Private Function fncGetSqlWhere(ByVal prm_sisetu As Integer, ByVal prm_shokushu As Integer, ByVal prm_selno As Integer, ByVal prm_datefrom As String, ByVal prm_dateto As String, ByVal prm_timekbn() As Integer) As String

        Dim sWhere As String = String.Empty
        Dim sTime As String

        sWhere = sWhere & String.Format("KR.施設番号={0} ", prm_sisetu) & Environment.NewLine
        ' A meal type of 0 adds no condition, so all meal types are read. The facility, variant,
        ' date range and time codes are always filtered.
        If prm_shokushu <> 0 Then
            sWhere = sWhere & String.Format(" AND KR.食種区分={0}", prm_shokushu) & Environment.NewLine
        End If
        sWhere = sWhere & String.Format(" AND KR.献立枝番={0}", prm_selno) & Environment.NewLine
        ' Single quotes in the dates are doubled before the dates are embedded as SQL string
        ' literals.
        sWhere = sWhere & String.Format(" AND KR.調理日 BETWEEN '{0}' AND '{1}' ", Replace(prm_datefrom, "'", "''"), Replace(prm_dateto, "'", "''")) & Environment.NewLine
        sTime = ""
        ' The codes are joined with commas. For example, {1, 3} gives "1,3" and the clause AND
        ' KR.調理時間区分 IN (1,3).
        For i As Integer = 0 To prm_timekbn.Length - 1
            If sTime = "" Then
                sTime = prm_timekbn(i)
            Else
                sTime = sTime & "," & prm_timekbn(i)
            End If
        Next
        sWhere = sWhere & String.Format(" AND KR.調理時間区分 IN ({0}) ", sTime)

        Return sWhere

    End Function


    ''' <summary>
    '''   データセット
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Try
            Dim bolRowEndFlg As Boolean
            Dim bolBreakFlg As Boolean
            Dim prlngCount As Integer
            Dim prlngOutCount As Integer
            'グループブレーク用
            Dim MyBreakKey As KON22BreakKey_Type
            Dim IntRowInx As Integer
            Dim rowDt As DataRow


            MyBreakKey = New KON22BreakKey_Type
            prlngCount = 0
            prlngOutCount = 0
            bolRowEndFlg = False

            ' IntRowInx is passed ByRef, and the callee moves it to the row just before the next
            ' group. Example: rows 0 to 4 are time 1 and rows 5 to 7 are time 2. The first call
            ' covers rows 0 to 4 and sets the index to 4; Next moves it to 5. The second call
            ' covers rows 5 to 7 and sets the index to 8 (Rows.Count); Next moves it to 9, which
            ' ends the loop.
            For IntRowInx = 0 To prm_dt.Rows.Count - 1
                '行の参照設定
                rowDt = prm_dt.Rows(IntRowInx)
                'グループブレーク値取得
                fncSetKon22BreakKey(MyBreakKey, rowDt("食種区分"), rowDt("献立日"), rowDt("時間区分"), rowDt("献立枝番"))

                'データリスト出力
                bolBreakFlg = fncListField_PrintSKKKirokubo(prm_dt, IntRowInx, bolRowEndFlg, MyBreakKey, prlngCount)

                '出力件数を集計
                prlngOutCount = prlngOutCount + prlngCount
            Next

            '１件もデータが無い時
            If prlngOutCount = 0 Then
                ' This is cleared only when not a single dish name was written in any group.
                pro_blnDataExistsFlg = False
            End If

        Catch kye As clsShard.ThrowException
            kye.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    '''     ヘッダ部情報のセット
    ''' </summary>
    Private Sub subsetSubHead(ByVal prm_strDate As String, ByVal prm_timekbn As Integer)
        Dim prtDate As clsDate
        Dim row As Integer
        Dim strKondate As String
        Try
            ' All sub-header cells go on row 5 (row_start_header + 2). This method runs for every
            ' matched row, not only the first, so within a group the same cells are rewritten with
            ' the same values.
            row = c_list.row_start_header
            prtDate = New clsDate
            strKondate = pri_srtCdtn.srtShokushuNm + " ― " + pri_srtCdtn.srtSelNm + " " + pri_TimeKbnNm(prm_timekbn)

            'Sheet1に日付
            subDataItemSet(c_list_col.kondate, row + 2, pro_clsDate.fncGetYmdJp(prm_strDate, True, True))
            'Sheet1に献立
            subDataItemSet(c_header_col.shokushu, row + 2, pri_srtCdtn.srtShokushuNm)
            'Sheet1に献立枝
            subDataItemSet(c_header_col.selkubun, row + 2, pri_srtCdtn.srtSelNm)
            'Sheet1に時間区分
            subDataItemSet(c_header_col.timekubun, row + 2, pri_TimeKbnNm(prm_timekbn))
        Catch kye As clsShard.ThrowException
            kye.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    '''   取得レコードからグループブレーク箇所となる値を取得
    ''' </summary>
    ''' <param name="prm_MyBreakKey">グループブレーク値(OUT)</param>
    ''' <param name="prm_intShokushu">食種区分(IN)</param>
    ''' <param name="prm_strDate">献立日(IN)</param>
    ''' <param name="prm_intTimekbn">時間区分(IN)</param>
    ''' <param name="prm_intSelNo">献立選択(IN)</param>
    ''' <returns>True(正常),False(異常)</returns>
    Private Function fncSetKon22BreakKey(ByRef prm_MyBreakKey As KON22BreakKey_Type, _
                                       ByVal prm_intShokushu As Integer, _
                                       ByRef prm_strDate As String, _
                                       ByRef prm_intTimekbn As Integer, _
                                       ByVal prm_intSelNo As Integer) As Boolean


        Dim blnBreakKey As Boolean = False
        Try
            ' The four values are copied straight from the row; the method returns True unless an
            ' exception is raised.
            prm_MyBreakKey.iShokusyuNo = prm_intShokushu
            '取得した値がNULLではない時
            prm_MyBreakKey.strKondateDate = ""
            If Not IsDBNull(prm_strDate) Then
                prm_MyBreakKey.strKondateDate = prm_strDate
            End If
            prm_MyBreakKey.iJikanKubun = prm_intTimekbn
            prm_MyBreakKey.iSentaku = prm_intSelNo
            blnBreakKey = True
        Catch kye As clsShard.ThrowException
            kye.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return blnBreakKey
    End Function

    ''' <summary>
    '''   明細行の出力
    ''' </summary>
    ''' <param name="prm_dt">検索結果データセット</param>
    ''' <param name="prm_intDtIdx">レコードセットインデックス(IN/OUT)</param>
    ''' <param name="prm_rs_end_flg">レコードセットEOFフラグ(IN/OUT)</param>
    ''' <param name="prm_BreakKey">ブレークキー(IN)</param>
    ''' <param name="prm_intOutPut">出力行数(OUT)</param>
    Private Function fncListField_PrintSKKKirokubo(ByVal prm_dt As DataTable, _
                                                   ByRef prm_intDtIdx As Integer, _
                                                   ByRef prm_rs_end_flg As Boolean, _
                                                   ByRef prm_BreakKey As KON22BreakKey_Type, _
                                                   ByRef prm_intOutPut As Integer) As Boolean

        Dim bolBreakFlg As Boolean
        Dim youryouCntAry(4) As Integer         'データの出力行数
        Dim MaxyouryouAry(4) As Integer         'データの最大行数
        Dim Maxyouryou As Integer               'データの出力行数

        Dim StrHead As String
        Dim StrHead1(3) As String
        Dim StrHead2(3) As String
        Dim StrHead3(3) As String
        Dim StrHead4(4) As String
        Dim StrOutHead2() As String

        Dim rs_HeadName As String
        Dim cyohyoumei As String
        Dim ryouy As String
        Dim IntRowInx As Integer
        Dim rowDt As DataRow
        Dim i As Integer
        Dim IntRow As Integer
        Dim IntDateCnt As Integer
        Dim IntSetRow As Integer
        Dim MyBreakKey As KON22BreakKey_Type
        Dim dvDataView1 As DataView
        Dim dtDataTable1 As DataTable
        Dim sSql As String


        Try
            ' Capacity of each section. Index 0 is unused, so index n is section n, as in
            ' youryouCntAry and StrOutHead2.
            MaxyouryouAry(1) = 6
            MaxyouryouAry(2) = 6
            MaxyouryouAry(3) = 2
            MaxyouryouAry(4) = 4

            '************************************
            '調理形態設定取得
            '************************************
            sSql = "SELECT * FROM M_出力調理形態設定 " & Environment.NewLine
            Dim strJytKST As String = ""
            Dim intShisetuNo As Integer = pri_srtCdtn.srtShisetu.intNo    '施設番号
            Dim intChouKeiType As Integer = 0   '調理形態番号
            ' The whole settings table is read on every call, which means once per date and time
            ' group.
            dvDataView1 = pro_clsDb.fncGetQueryDataView(sSql)
            Try
                ' If the facility has no settings rows, the rows stored under facility 0 are used
                ' for all four sections.
                dvDataView1.RowFilter = String.Format("施設番号={0} ", intShisetuNo)
                If dvDataView1.Count = 0 Then
                    intShisetuNo = 0
                End If

                For i = 1 To 4
                    ' Section i takes the rows whose 調理形態番号 is i, sorted by 設定番号.
                    dvDataView1.RowFilter = String.Format("施設番号={0} and 調理形態番号={1}", intShisetuNo, i)
                    dvDataView1.Sort = "設定番号"
                    dtDataTable1 = dvDataView1.ToTable
                    Using dtDataTable1
                        For IntSetRow = 0 To dtDataTable1.Rows.Count - 1
                            With dtDataTable1.Rows(IntSetRow)
                                intChouKeiType = .Item("設定番号")
                                ' For example, 大分類 3 and 小分類 12 give "0312". Each data row's code
                                ' is built in the same form, so matching is a plain string
                                ' comparison.
                                strJytKST = Int32.Parse(.Item("調理形態大分類")).ToString("00") + Int32.Parse(.Item("調理形態小分類")).ToString("00")

                                ' 設定番号 is used directly as the slot index. It must be 0 to 3 for
                                ' sections 1 to 3 and 0 to 4 for section 4, otherwise the
                                ' assignment raises an exception.
                                Select Case i
                                    Case 1
                                        StrHead1(intChouKeiType) = strJytKST
                                    Case 2
                                        StrHead2(intChouKeiType) = strJytKST
                                    Case 3
                                        StrHead3(intChouKeiType) = strJytKST
                                    Case 4
                                        StrHead4(intChouKeiType) = strJytKST
                                End Select
                            End With
                        Next
                    End Using
                Next
            Finally
                If Not dvDataView1 Is Nothing Then
                    dvDataView1.Dispose()
                End If
            End Try

            StrHead = ""
            rs_HeadName = ""
            cyohyoumei = ""

            ' Slot n holds the text last written to section n's final row, so overflow names can
            ' be appended to it.
            ReDim StrOutHead2(4)
            IntDateCnt = 1

            prm_intOutPut = 0
            'スタック実行フラグ
            bolBreakFlg = 0
            '調理日が改ページ対象の場合の出力量の最大行数
            Maxyouryou = 0
            'データ終了フラグ（OFF)
            prm_rs_end_flg = False

            'グループブレーク値取得(退避)
            MyBreakKey = prm_BreakKey

            ' Processing starts at the index the caller passed in, which is the first row of the
            ' current group.
            For IntRowInx = prm_intDtIdx To prm_dt.Rows.Count - 1

                '行の参照設定
                rowDt = prm_dt.Rows(IntRowInx)
                'グループブレーク値取得
                fncSetKon22BreakKey(MyBreakKey, rowDt("食種区分"), rowDt("献立日"), rowDt("時間区分"), rowDt("献立枝番"))

                ' A change in time code ends the group. The index is set to the row before the
                ' break row so that the caller's Next lands on the break row, and that row is read
                ' again as the start of the next group.
                If prm_BreakKey.iJikanKubun <> MyBreakKey.iJikanKubun Then
                    If prm_intOutPut > 0 Then
                        '改ページフラグセット
                        Pri_blnKaiPage = True
                    End If
                    prm_intDtIdx = IntRowInx - 1
                    '行終了フラグセット
                    bolBreakFlg = True
                    Exit Try
                End If

                ' A change in date ends the group the same way. This check runs only when the time
                ' code has not changed.
                If prm_BreakKey.strKondateDate <> MyBreakKey.strKondateDate Then
                    prm_BreakKey.strKondateDate = MyBreakKey.strKondateDate
                    IntDateCnt = IntDateCnt + 1
                    Erase youryouCntAry
                    '行出力中
                    Maxyouryou = 0
                    If prm_intOutPut > 0 Then
                        '改ページフラグセット
                        Pri_blnKaiPage = True
                    End If
                    prm_intDtIdx = IntRowInx - 1
                    '行終了フラグセット
                    bolBreakFlg = True
                    Exit Try
                End If
                If prm_BreakKey.iJikanKubun <> MyBreakKey.iJikanKubun Then
                    Erase youryouCntAry
                End If

                '必要なデータがあればSet
                If Not IsDBNull(rowDt("料理名")) Then
                    ' Rows whose 料理名 is null write nothing, but they still update the break key
                    ' and advance the progress bar.
                    StrHead = Int32.Parse(rowDt("表示順")).ToString("0000")
                    rs_HeadName = Int32.Parse(StrHead.Substring(0, 2)).ToString()
                    cyohyoumei = Int32.Parse(StrHead.Substring(2, 2)).ToString()

                    strJytKST = Int32.Parse(rowDt("調理形態大分類")).ToString("00") + Int32.Parse(rowDt("調理形態小分類")).ToString("00")
                    ryouy = rowDt("料理名")

                    Select Case strJytKST
                        ' Unset slots stay Nothing. strJytKST is always four digits, so it never
                        ' matches them, and rows with unregistered codes are skipped without
                        ' output. Slot 0, and slot 4 of StrHead4, can be filled by 設定番号 but are
                        ' never matched.
                        Case StrHead1(1), StrHead1(2), StrHead1(3), _
                             StrHead2(1), StrHead2(2), StrHead2(3), _
                             StrHead3(1), StrHead3(2), StrHead3(3), _
                             StrHead4(1), StrHead4(2), StrHead4(3)
                            ' The first matched row after a group that had output opens a new
                            ' sheet. Every matched row then rewrites the sub-header for its own
                            ' date and time.
                            If Pri_blnKaiPage Then
                                '新しいシートをセット
                                subNewPage("Sheet1")

                                'ヘッダ部に日付と献立を書き込み
                                Call subsetSubHead(rowDt("献立日"), rowDt("時間区分"))

                                Pri_blnKaiPage = False
                            Else
                                Call subsetSubHead(rowDt("献立日"), rowDt("時間区分"))
                            End If
                    End Select

                    ' The first case whose list contains the code wins, so a code registered under
                    ' two sections is placed only in the earlier one.
                    Select Case strJytKST
                        Case StrHead1(1), StrHead1(2), StrHead1(3)
                            ' While the section has free rows, each name takes the next row down.
                            ' Once the section is full, every further name is joined with a comma
                            ' onto the text of its last row.
                            If MaxyouryouAry(1) > youryouCntAry(1) Then
                                '一回目の枠を作る
                                StrOutHead2(1) = ""
                                '縦にコメント表示
                                IntRow = c_list.row_start_agitem + youryouCntAry(1)
                                subDataItemSet(1, IntRow, ryouy)
                                youryouCntAry(1) = youryouCntAry(1) + 1
                                '明細出力回数をインクリメント
                                prm_intOutPut = prm_intOutPut + 1
                                StrOutHead2(1) = ryouy
                            Else
                                '二回目以降コメントをつなぎ合わせて
                                '枠出力ではなく、コメントを書く
                                '縦にコメント表示
                                StrOutHead2(1) = StrOutHead2(1) & "," & ryouy
                                ' Worked example for section 3 (start row 24, capacity 2) with
                                ' names A, B, C, D. A goes to row 24 and B to row 25. C rewrites
                                ' row 25 as "B,C", and D rewrites it again as "B,C,D". Each name
                                ' adds 1 to prm_intOutPut, whether it got its own row or was
                                ' joined.
                                IntRow = c_list.row_start_agitem + (MaxyouryouAry(1) - 1)
                                subDataItemSet(1, IntRow, StrOutHead2(1))
                                youryouCntAry(1) = youryouCntAry(1) + 1
                                '明細出力回数をインクリメント
                                prm_intOutPut = prm_intOutPut + 1
                            End If

                        Case StrHead2(1), StrHead2(2), StrHead2(3)
                            If MaxyouryouAry(2) > youryouCntAry(2) Then
                                '一回目の枠を作る
                                StrOutHead2(2) = ""
                                '縦にコメント表示
                                IntRow = c_list.row_start_ymitem + youryouCntAry(2)
                                subDataItemSet(1, IntRow, ryouy)
                                youryouCntAry(2) = youryouCntAry(2) + 1
                                '明細出力回数をインクリメント
                                prm_intOutPut = prm_intOutPut + 1
                                StrOutHead2(2) = ryouy
                            Else
                                '二回目以降コメントをつなぎ合わせて
                                '枠出力ではなく、コメントを書く
                                '縦にコメント表示
                                StrOutHead2(2) = StrOutHead2(2) & "," & ryouy
                                IntRow = c_list.row_start_ymitem + (MaxyouryouAry(2) - 1)
                                subDataItemSet(1, IntRow, StrOutHead2(2))
                                youryouCntAry(2) = youryouCntAry(2) + 1
                                '明細出力回数をインクリメント
                                prm_intOutPut = prm_intOutPut + 1
                            End If

                        Case StrHead3(1), StrHead3(2), StrHead3(3)
                            If MaxyouryouAry(3) > youryouCntAry(3) Then
                                '一回目の枠を作る
                                StrOutHead2(3) = ""
                                '縦にコメント表示
                                IntRow = c_list.row_start_niitem + youryouCntAry(3)
                                subDataItemSet(1, IntRow, ryouy)
                                youryouCntAry(3) = youryouCntAry(3) + 1
                                '明細出力回数をインクリメント
                                prm_intOutPut = prm_intOutPut + 1
                                StrOutHead2(3) = ryouy
                            Else
                                '二回目以降コメントをつなぎ合わせて
                                '枠出力ではなく、コメントを書く
                                '縦にコメント表示
                                StrOutHead2(3) = StrOutHead2(3) & "," & ryouy
                                IntRow = c_list.row_start_niitem + (MaxyouryouAry(3) - 1)
                                subDataItemSet(1, IntRow, StrOutHead2(3))
                                youryouCntAry(3) = youryouCntAry(3) + 1
                                '明細出力回数をインクリメント
                                prm_intOutPut = prm_intOutPut + 1
                            End If

                        Case StrHead4(1), StrHead4(2), StrHead4(3)
                            '一番多い行数
                            Maxyouryou = youryouCntAry(4)
                            ' Section 4 holds four names on rows 28 to 31; from the fifth name on,
                            ' names are joined onto row 31.
                            If MaxyouryouAry(4) > youryouCntAry(4) Then
                                '一回目の枠を作る
                                StrOutHead2(4) = ""
                                '縦にコメント表示
                                IntRow = c_list.row_start_ititem + youryouCntAry(4)
                                subDataItemSet(1, IntRow, ryouy)
                                youryouCntAry(4) = youryouCntAry(4) + 1
                                '明細出力回数をインクリメント
                                prm_intOutPut = prm_intOutPut + 1
                                StrOutHead2(4) = ryouy
                            Else
                                '二回目以降コメントをつなぎ合わせて
                                '枠出力ではなく、コメントを書く
                                '縦にコメント表示
                                StrOutHead2(4) = StrOutHead2(4) & "," & ryouy
                                IntRow = c_list.row_start_ititem + (MaxyouryouAry(4) - 1)
                                subDataItemSet(1, IntRow, StrOutHead2(4))
                                youryouCntAry(4) = youryouCntAry(4) + 1
                                '明細出力回数をインクリメント
                                prm_intOutPut = prm_intOutPut + 1
                            End If
                    End Select

                End If

                'グループブレーク値を保管
                prm_BreakKey = MyBreakKey

                'プログレスバーのカウントアップ
                If Not fncPrgrsBarCountUp() Then
                    '印刷処理が終了なら処理を抜ける
                    prm_intDtIdx = prm_dt.Rows.Count
                    ' When the progress bar reports that printing has ended, the index is set to
                    ' Rows.Count so the caller's loop stops. In this case the function returns
                    ' False.
                    Exit Try
                End If
            Next

            ' After the loop runs through the last row, IntRowInx equals Rows.Count, which also
            ' ends the caller's loop.
            prm_intDtIdx = IntRowInx
            'データ終了フラグセット
            prm_rs_end_flg = True
            bolBreakFlg = True

        Catch kye As clsShard.ThrowException
            kye.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

        ' Returns True when a group break was found or the data ran out, and False only when the
        ' progress bar stopped the run.
        Return bolBreakFlg
    End Function
    ''' <summary>
    '''   Excelのヘッダー項目のセット
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Dim row As Integer
        Dim intCnt As Integer
        Dim strsho As String
        Try
            ' Header cells are placed relative to row_start_header, as listed for c_header_col.
            row = c_list.row_start_header
            intCnt = Len(pri_srtCdtn.srtSelNm)

            ' srtSelNm must be at least two characters long, otherwise Substring raises an
            ' exception.
            strsho = pri_srtCdtn.srtSelNm.Substring(2, intCnt - 2)

            'Sheet1にタイトル
            subHeadItemSetTitle(c_header_col.title, row - 2, "")
            'Sheet1に押印欄
            subHeadItemSetOuin_S(c_header_col.ouin, row - 2, c_header_col.ouin_offx, 0)
            'Sheet1に施設名
            subHeadItemSetItem(c_header_col.shisetsu, row, pri_srtCdtn.srtShisetu.strNm, False)
            'Sheet1に印刷日
            subHeadItemSetPrintDate(c_header_col.print_date, row + 2)
        Catch kye As clsShard.ThrowException
            kye.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                              System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                         System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                         System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Class
