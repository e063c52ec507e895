' Prints a report from T_献立予定食品 rows in one of two column layouts, with or without a 規格 column, on
' sheet pri_conSheet1 or pri_conSheet2. subSetCondition stores the caller's conditions in
' pro_srtCdtn and copies the chosen layout's positions into the pro_intCol_ fields, so it must run
' before any output. The clsBasePrint overrides then name the sheet, build the query and write the
' header block. subOvrDataSet is left empty here; subclasses fill it, using fncGetRowCnt and
' subPageFormat to size each page and subOutputData to write each detail row at pro_intRowCnt.
Imports FarPoint.Win.Spread
Imports AdvanceSoftware.VBReport7

Public Class clsPrintShnKenshuu
    Inherits clsBasePrint

#Region "メンバー定数"
    '----- 帳票・シート・・非依存定数 -----
    'シート名
    Private Const pri_conSheet1 As String = "規格なし"
    Private Const pri_conSheet2 As String = "規格あり"

    '----- 帳票・シート依存定数 -----		
    '共通フォーマット・リスト位置情報
    ' Row
    Protected Enum c_list_col_com '出力順なので注意！
        title = 7 '納品確認書タイトル
        day = 7 '対象期間セット位置			
        nouday = 3 '納品日
        gyosha = 1 '業者        
        eda = 6 '枝番
        school = 18 '学校
        printymd = 20 '作成年月日
        ouin = 16 '押印欄
        ouin_offset = 4 '押印欄 - 押印欄タイトルのoffset(３人表示)
        shn_nm = 4 '品名
        naiyou = 6 '内容量
        hachu = 7 '発注量
        tani = 8 '発注量単位
        sanchi = 19 '産地
    End Enum

    '規格付帳票用フォーマット・リスト位置情報(１列オフセット)
    ' Row
    Protected Enum c_list_col_com_2 '出力順なので注意！
        title = 6 '納品確認書タイトル
        day = 6 '対象期間セット位置			
        nouday = 3 '納品日
        gyosha = 1 '業者        
        eda = 6 '枝番
        school = 19 '学校
        printymd = 21 '作成年月日
        ouin = 16 '押印欄
        ouin_offset = 4 + 13 '押印欄 - 押印欄タイトルのoffset(３人表示)
        shn_nm = 4 '品名
        kikaku = 6 '規格
        naiyou = 6 + 1 '内容量
        hachu = 7 + 1 '発注量
        tani = 8 + 1 '発注量単位
        sanchi = 19 + 1 '産地
    End Enum

    '共通フォーマット・サイズ情報
    Protected Enum c_list_com
        row_start_header = 1
        row_start_header_m = 6 '見出行
        row_start_item = 8 '項目開始行
        row_max = 30 '１ページ最大行数
        col_max = 20 '１ページ最大列数
    End Enum

    '----- 印刷条件 -----
    Protected Structure srtCdtn
        ' 共通
        Dim intSchoolNo() As Integer
        Dim intEdaNo() As Integer
        Dim strDate As String
        ''' <summary>
        ''' strS and strE go to fncGetSqlWhere as the date range and are formatted into the header
        ''' period.
        ''' </summary>
        Dim srtDate As CdtnSub_RangeDt
        Dim intGyoCdS As Integer
        Dim intGyoCdE As Integer
        ''' <summary>
        ''' Turned into the "1"/"0" option string sent with every query.
        ''' </summary>
        Dim blnPrintShukei As Boolean
        Dim blnMarume As Boolean
        ''' <summary>
        ''' 0 gives the 使用日 heading. 1 gives 納品時間 with ":" placeholders, and subOutputData then
        ''' writes no 献立日 values.
        ''' </summary>
        Dim intOutputItem As Integer
        '規格考慮用
        Dim intKikauDisp As Integer
    End Structure

#End Region 'メンバー定数

#Region "メンバ変数"

    ''' <summary>
    ''' Set by each subclass constructor, never by this class, so a field a subclass does not set
    ''' stays 0.
    ''' </summary>
    Protected pro_intCol_konday As Integer '献立日 列番号
    Protected pro_intCol_gyo_nm As Integer '業者名 列番号
    Protected pro_intCol_nouday As Integer '納品日 列番号
    '帳票・共通フォーマット位置情報 ※コンストラクタで初期化する (後ろのコメントは初期化しない場合の値)
    Protected pro_intCol_title As Integer ' タイトル位置 (全:7・規格付:6)
    ''' <summary>
    ''' These layout fields are filled in subSetCondition from the enum that intKikauDisp selects.
    ''' pro_intCol_kikaku is written only in the 規格 branch.
    ''' </summary>
    Protected pro_intCol_day As Integer ' 期間 (全:7・規格付:6)
    Protected pro_intCol_school As Integer '学校 (全:18・規格付:19)
    Protected pro_intCol_printymd As Integer '作成日 (全:20・規格付:21)
    Protected pro_intCol_ouin As Integer ' 押印 (共通:16)
    Protected pro_intCol_ouin_offset As Integer ' 押印offset (全:4・規格付:17)
    Protected pro_intCol_kikaku As Integer ' 規格 ※規格付帳票のみ
    Protected pro_intCol_naiyou As Integer '内容量 (全:6・規格付:7)
    Protected pro_intCol_hachu As Integer '発注  (全:7・規格付:8)
    Protected pro_intCol_tani As Integer '単位 (全:8・規格付:9)
    Protected pro_intCol_sanchi As Integer '産地 (全:19・規格付:20)
    '帳票・シート依存変数
    Protected pro_strOrder As String '品名順/発注量順
    Protected pro_intSchoolNo() As Integer

    '----- 印刷条件 -----
    Protected pro_srtCdtn As srtCdtn

#End Region 'メンバ変数

    '===================================================================================================
    ' メソッド
    '===================================================================================================
#Region "コンストラクタ"

    ''' <summary>
    ''' Sets no column fields; each subclass sets its own columns and pro_strOrder after this call.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        '基本クラスのコンストラクタを呼ぶ
        MyBase.New(prm_form)

    End Sub

#End Region 'コンストラクタ

#Region "publicメソッド"

    ''' <summary>
    ''' Stores the print conditions and picks the layout. The arrays are kept by reference, not
    ''' copied, and neither may be Nothing, because subOvrHeadItemSet reads their Length. A
    ''' prm_intKikauDisp of 1 selects c_list_col_com_2. 0 and the default -1 select c_list_col_com,
    ''' but fncOvrInitBefore names a sheet only for 0 or 1.
    ''' </summary>
    Sub subSetCondition(ByVal prm_intSchoolNo() As Integer, _
                        ByVal prm_intEdaNo() As Integer, _
                        ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                        ByVal prm_intGyoCdS As Integer, ByVal prm_intGyoCdE As Integer, _
                        ByVal prm_blnShukei As Boolean, ByVal prm_blnMarume As Boolean, _
                        Optional ByVal prm_intOutputItem As Integer = 0, Optional ByVal prm_intKikauDisp As Integer = -1)

        pro_srtCdtn.intSchoolNo = prm_intSchoolNo
        pro_srtCdtn.intEdaNo = prm_intEdaNo
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.intGyoCdS = prm_intGyoCdS
        pro_srtCdtn.intGyoCdE = prm_intGyoCdE
        pro_srtCdtn.blnPrintShukei = prm_blnShukei
        pro_srtCdtn.blnMarume = prm_blnMarume
        pro_srtCdtn.intOutputItem = prm_intOutputItem

        pro_srtCdtn.intKikauDisp = prm_intKikauDisp

        '印刷単位を考慮して変数を設定する
        If pro_srtCdtn.intKikauDisp = 1 Then
            ' 規格 layout: only the value 1 reaches this branch.
            pro_intCol_title = c_list_col_com_2.title
            pro_intCol_day = c_list_col_com_2.day
            pro_intCol_school = c_list_col_com_2.school
            pro_intCol_printymd = c_list_col_com_2.printymd
            pro_intCol_ouin = c_list_col_com_2.ouin
            pro_intCol_ouin_offset = c_list_col_com_2.ouin_offset
            pro_intCol_kikaku = c_list_col_com_2.kikaku
            pro_intCol_naiyou = c_list_col_com_2.naiyou
            pro_intCol_hachu = c_list_col_com_2.hachu
            pro_intCol_tani = c_list_col_com_2.tani
            pro_intCol_sanchi = c_list_col_com_2.sanchi
        Else
            ' Any other value, including -1, lands here and leaves pro_intCol_kikaku unchanged.
            ' subOutputData writes 規格 only when intKikauDisp is 1, so that column is never read in
            ' this layout.
            pro_intCol_title = c_list_col_com.title
            pro_intCol_day = c_list_col_com.day
            pro_intCol_school = c_list_col_com.school
            pro_intCol_printymd = c_list_col_com.printymd
            pro_intCol_ouin = c_list_col_com.ouin
            pro_intCol_ouin_offset = c_list_col_com.ouin_offset
            pro_intCol_naiyou = c_list_col_com.naiyou
            pro_intCol_hachu = c_list_col_com.hachu
            pro_intCol_tani = c_list_col_com.tani
            pro_intCol_sanchi = c_list_col_com.sanchi
        End If
    End Sub

#End Region 'publicメソッド

#Region "protectedメソッド"

    ''' <summary>
    ''' 初期処理(印刷対象のデータ取得前処理)のなかで呼ばれる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Dim exThrow As clsShard.ThrowException
        Dim exSystem As Exception

        Try
            ' シート名設定
            Select Case pro_srtCdtn.intKikauDisp
                ' Only 0 and 1 are handled; for any other value pro_strSheetNm is not assigned
                ' here.
                Case 0
                    pro_strSheetNm = pri_conSheet1
                Case 1
                    pro_strSheetNm = pri_conSheet2
            End Select

            ' Detail output starts at row_start_item (8); subPageFormat offsets its row copies
            ' from fncGetRowStart.
            subSetRowStart(c_list_com.row_start_item)
            Return True
        Catch exThrow
            ' A ThrowException gets this class and method appended by subAddKeiro and is rethrown
            ' as is. Any other exception is wrapped in a new ThrowException with the same
            ' location; every method below repeats this pattern.
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch exSystem
            Throw New clsShard.ThrowException(exSystem.Message, exSystem, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 印刷データ取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Dim exThrow As clsShard.ThrowException
        Dim exSystem As Exception

        Try
            Dim strWhere As String
            Dim strOption As String
            strWhere = ""

            '２．献立データを取得する
            'sstCd,edaNo_f,eiyokuデータ取得
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品", _
                                                       pro_srtCdtn.intSchoolNo, _
                                                       pro_srtCdtn.intEdaNo, _
                                                       pro_srtCdtn.srtDate.strS, _
                                                       pro_srtCdtn.srtDate.strE)
            ' Keeps rows whose 個付フラグ is 0, or is 1 with a nonzero 個付番号; rows flagged 1 with number
            ' 0 never print.
            strWhere &= " AND (T_献立予定食品.個付フラグ = 0 OR " & _
                                "(T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 <> 0))" & System.Environment.NewLine
            ' Rows with 発注量 of zero or less are dropped. The vendor clause that follows uses
            ' BETWEEN, so both intGyoCdS and intGyoCdE themselves are included.
            strWhere &= " AND T_献立予定食品.発注量 > 0" & System.Environment.NewLine

            '業者範囲 追加
            strWhere &= " AND T_献立予定食品.発注業者コード" & _
                                    " BETWEEN " & pro_srtCdtn.intGyoCdS & " AND " & pro_srtCdtn.intGyoCdE & System.Environment.NewLine

            'optionに、SQLのログイン以外のwhere句やorder句を指定する
            If pro_srtCdtn.blnPrintShukei = True Then
                ' strOption is a String, so the Integer 1 and 0 become "1" and "0".
                strOption = 1
            Else
                strOption = 0
            End If

            ' The option argument is the flag and pro_strOrder joined by a tab. For example, with
            ' blnPrintShukei True in clsPrintShnKenshuu_1 it is "1" & vbTab & "order:納品日".
            ' fncGetRowCnt sends the same data kind and option, so its counts come from this query
            ' narrowed to one page.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print29, "", strWhere, "", strOption & vbTab & pro_strOrder, "", clsEnum.e_db_kind.main)

        Catch exThrow
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch exSystem
            Throw New clsShard.ThrowException(exSystem.Message, exSystem, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' データ取得後の前処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Dim exThrow As clsShard.ThrowException
        Dim exSystem As Exception

        Try
            '一行目
            Dim intRow As Integer = 1
            'タイトル
            subHeadItemSetTitle(pro_intCol_title, intRow, "")

            '期間
            intRow = intRow + 2
            ' Row 3 holds the period: both ends are formatted by fncGetYmdJp and joined with " ～
            ' ", at column 7 or 6 depending on the layout.
            subHeadItemSetItem(pro_intCol_day, intRow, pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, False, True) & " ～ " & pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strE, False, True), False)

            '納品確認書(枝番ある時のみ)
            intRow = intRow + 1
            ' School and 枝番 names go on row 4 only when exactly one is selected; with several,
            ' those cells are not written.
            If pro_srtCdtn.intSchoolNo.Length = 1 Then
                subHeadItemSetItem(pro_intCol_school, intRow, pro_clsPrintFunc.fncGetSstNm(pro_srtCdtn.intSchoolNo(0)), False)
            End If
            If pro_srtCdtn.intEdaNo.Length = 1 Then
                ' The 枝番 column comes from c_list_col_com in both layouts, so it is 6 even in the
                ' 規格 layout.
                subHeadItemSetItem(c_list_col_com.eda, intRow, pro_clsPrintFunc.fncGetEdaNm(pro_srtCdtn.intEdaNo(0)), False)
            End If

            '作成年月日
            subHeadItemSetPrintDate(pro_intCol_printymd, intRow)

            '押印欄
            subHeadItemSetOuin(pro_intCol_ouin, 1, pro_intCol_ouin_offset, 0)

            'ヘッダ部の項目リスト出力処理
            subOvrHeadItemSet_List()

        Catch exThrow
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch exSystem
            Throw New clsShard.ThrowException(exSystem.Message, exSystem, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 印刷用
    ''' 　　:一覧見出のヘッダー設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrHeadItemSet_List()
        Dim exThrow As clsShard.ThrowException
        Dim exSystem As Exception

        Try

            '一覧見出設定
            Dim intRow As Integer
            '使用日の帳票は別レイアウト
            Dim strHeader As String = ""
            ' Any intOutputItem other than 0 or 1 leaves the heading empty.
            Select Case pro_srtCdtn.intOutputItem
                Case 0 : strHeader = "使用日"
                Case 1 : strHeader = "納品時間"
            End Select
            ' Written in the subclass's 献立日 column at row 6, taken from c_list_col_com_2.title.
            ' This matches row_start_header_m.
            subHeadItemSetItem(pro_intCol_konday, c_list_col_com_2.title, strHeader, False)
            If pro_srtCdtn.intOutputItem = 1 Then
                ' For 納品時間 output, rows 8 to 37 (8 + 0 to 8 + 29, one row_max page) get ":" in the
                ' 献立日 column. subOutputData skips 献立日 for this output, so the ":" placeholders
                ' stay.
                For intCount As Integer = 0 To 29
                    intRow = 8 + intCount
                    subHeadItemSetItem(pro_intCol_konday, intRow, ":", False)
                Next
            End If
        Catch exThrow
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch exSystem
            Throw New clsShard.ThrowException(exSystem.Message, exSystem, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Grows the detail area when a page has more than row_max (30) rows, with one
    ''' subRowInsertCopied call per extra row using positions one and two below fncGetRowStart. For
    ''' 35 rows the loop runs from 31 to 35, making five calls; for 30 or fewer nothing is inserted.
    ''' </summary>
    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)
        Dim exThrow As clsShard.ThrowException
        Dim exSystem As Exception

        Try
            '出力件数が指定行数を超える場合は行の挿入を実施する
            If prm_RowCnt > c_list_com.row_max Then
                For intCntRow As Integer = c_list_com.row_max + 1 To prm_RowCnt
                    subRowInsertCopied(1 + fncGetRowStart(), 2 + fncGetRowStart())
                Next
            End If

        Catch exThrow
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch exSystem
            Throw New clsShard.ThrowException(exSystem.Message, exSystem, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Counts the rows of one page with the same filters as fncOvrGetDataTable plus a page key, and
    ''' returns 0 when nothing matches. When pro_printNo is p_ShnKenshuu1 the page is one 納品日 within
    ''' the vendor range; otherwise it is one 発注業者コード with no date or range limit.
    ''' </summary>
    Protected Function fncGetRowCnt(ByVal prm_GyoushaCd As Integer, ByVal prm_Nouday As String) As Integer
        Dim exThrow As clsShard.ThrowException
        Dim exSystem As Exception

        Try
            Dim intRowCnt As Integer = 0

            Dim strWhere As String
            Dim strOption As String
            strWhere = ""

            '２．献立データを取得する
            '納品確認書で印刷する場合は以下に統合
            strWhere = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品", _
                                                       pro_srtCdtn.intSchoolNo, _
                                                       pro_srtCdtn.intEdaNo, _
                                                       pro_srtCdtn.srtDate.strS, _
                                                       pro_srtCdtn.srtDate.strE)

            strWhere &= " AND (T_献立予定食品.個付フラグ = 0 OR " & _
                                "(T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 <> 0))" & System.Environment.NewLine
            strWhere &= " AND T_献立予定食品.発注量 > 0" & System.Environment.NewLine

            If pro_printNo = clsEnum.e_gmn_prt_no.p_ShnKenshuu1 Then

                ' Single quotes in the date are doubled so the value stays inside its SQL string
                ' literal.
                strWhere &= " AND T_献立予定食品.納品日 = '" & Replace(prm_Nouday, "'", "''") & "'" & System.Environment.NewLine

                '業者範囲 追加
                strWhere &= " AND T_献立予定食品.発注業者コード" & _
                                        " BETWEEN " & pro_srtCdtn.intGyoCdS & " AND " & pro_srtCdtn.intGyoCdE & System.Environment.NewLine
            Else
                ' prm_Nouday is not used in this branch.
                strWhere &= " AND T_献立予定食品.発注業者コード = " & prm_GyoushaCd & System.Environment.NewLine
            End If
            'optionに、SQLのログイン以外のwhere句やorder句を指定する
            If pro_srtCdtn.blnPrintShukei = True Then
                strOption = 1
            Else
                strOption = 0
            End If

            ' The table is only counted and is disposed when the Using block ends.
            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print29, "", strWhere, "", strOption & vbTab & pro_strOrder, "", clsEnum.e_db_kind.main)
                If dt.Rows.Count > 0 Then
                    intRowCnt = dt.Rows.Count
                End If
            End Using

            Return intRowCnt
        Catch exThrow
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch exSystem
            Throw New clsShard.ThrowException(exSystem.Message, exSystem, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                              System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Left empty, so this class writes no detail rows itself; clsPrintShnKenshuu_1 and _2 override
    ''' it.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

    End Sub

    ''' <summary>
    ''' Writes one detail row at row pro_intRowCnt; the caller advances pro_intRowCnt afterwards.
    ''' The three flags let the caller leave repeated 納品日, 献立日 and vendor cells blank within a
    ''' group. 品名, 発注量, unit name and 産地 are written on every call.
    ''' </summary>
    Protected Sub subOutputData(ByVal prm_dtRow As DataRow, ByVal prm_blnNouday As Boolean, ByVal prm_blnKonday As Boolean, ByVal prm_blnGyosha As Boolean)
        Dim exThrow As clsShard.ThrowException
        Dim exSystem As Exception

        Try
            '曜日を取得
            Dim strYoubi As String = ""
            '納品日
            If prm_blnNouday = True Then
                ' An empty 納品日 prints the placeholder "  /  (  )". Otherwise the yyyyMMdd text is
                ' parsed and shown as month/day without leading zeros, plus the weekday text from
                ' fncGetYoubiName. Text in another form throws FormatException, which is wrapped
                ' below.
                If prm_dtRow.Item("納品日") <> "" Then
                    Dim nouday As Date = Date.ParseExact(prm_dtRow.Item("納品日"), "yyyyMMdd", Nothing)
                    '曜日取得
                    strYoubi = pro_clsDate.fncGetYoubiName(nouday, clsEnum.e_week_fmt.kakko)
                    subDataItemSet(pro_intCol_nouday, pro_intRowCnt, nouday.Month & "/" & nouday.Day & strYoubi, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                Else
                    subDataItemSet(pro_intCol_nouday, pro_intRowCnt, "  /  (  )", False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                End If
            End If

            '献立日
            If prm_blnKonday = True And pro_srtCdtn.intOutputItem <> 1 Then
                ' 献立日 must be yyyyMMdd text here, because there is no empty-value case. The
                ' weekday is appended only for p_ShnKenshuu1.
                Dim konday As Date = Date.ParseExact(prm_dtRow.Item("献立日"), "yyyyMMdd", Nothing)
                If pro_printNo = clsEnum.e_gmn_prt_no.p_ShnKenshuu1 Then
                    '曜日取得
                    strYoubi = pro_clsDate.fncGetYoubiName(konday, clsEnum.e_week_fmt.kakko)
                    subDataItemSet(pro_intCol_konday, pro_intRowCnt, konday.Month & "/" & konday.Day & strYoubi, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                Else
                    subDataItemSet(pro_intCol_konday, pro_intRowCnt, konday.Month & "/" & konday.Day, False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                End If
            End If

            '業者
            If prm_blnGyosha = True Then
                subDataItemSet(pro_intCol_gyo_nm, pro_intRowCnt, prm_dtRow.Item("業者略称").ToString(), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            End If
            ' The 規格 cell is written only in the 規格 layout, the only case where pro_intCol_kikaku
            ' is set.
            If pro_srtCdtn.intKikauDisp = 1 Then
                ' 規格付の場合は設定
                ' 規格
                subDataItemSet(pro_intCol_kikaku, pro_intRowCnt, prm_dtRow.Item("規格").ToString(), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            End If
            ' 呼び名
            subDataItemSet(c_list_col_com.shn_nm, pro_intRowCnt, prm_dtRow.Item("呼び名").ToString(), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            ' 内容量
            If Decimal.Parse(prm_dtRow.Item("発注量単位")) > 1 Or prm_dtRow("個付フラグ") = True Then
                ' 内容量 shows only when 発注量単位 parses above 1 or 個付フラグ is True; a unit of 1 with the
                ' flag off leaves it blank.
                subDataItemSet(pro_intCol_naiyou, pro_intRowCnt, Decimal.Parse(prm_dtRow.Item("内容量")), CType(&H70000000, xlColor))
            End If
            ' 発注量
            Dim decHachu As Decimal = Nothing
            If pro_srtCdtn.blnMarume Then
                ' With blnMarume, fncHachuMarume receives the total together with 発注まるめ and
                ' 発注まるめ桁; otherwise the parsed total prints unchanged.
                decHachu = pro_clsPrintFunc.fncHachuMarume(prm_dtRow.Item("発注量合計"), prm_dtRow.Item("発注まるめ"), prm_dtRow.Item("発注まるめ桁"))
            Else
                decHachu = Decimal.Parse(prm_dtRow.Item("発注量合計"))
            End If
            subDataItemSet(pro_intCol_hachu, pro_intRowCnt, decHachu, CType(&H70000000, xlColor))
            ' 発注量単位
            subDataItemSet(pro_intCol_tani, pro_intRowCnt, prm_dtRow.Item("発注量単位名").ToString(), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
            ' 産地
            subDataItemSet(pro_intCol_sanchi, pro_intRowCnt, prm_dtRow.Item("産地略称").ToString(), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
        Catch exThrow
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch exSystem
            Throw New clsShard.ThrowException(exSystem.Message, exSystem, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region 'protectedメソッド

End Class ' clsPrintShnKenshuu
