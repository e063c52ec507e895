' Produces a per-facility meal-count sheet: one printed row per 食種区分 / 入所者区分 / 時間区分 combination
' and one column per date and 献立枝番, holding the 実人数 value picked by the chosen 献立 kind.
' subSetCondition stores the conditions in pro_srtCdtn, which every query and header method reads.
' fncOvrGetDataTable must run before subOvrDataSet, because it seeds pro_ListColInfo with the
' period's dates and pro_ListRowInfo with the row skeleton that subOvrDataSet looks keys up in.
' subOvrDataSet then sums the fetched rows into the three dictionaries, writes the left-hand
' labels and row totals, and fills date columns left to right, starting a new sheet and repeating
' the labels whenever the columns would pass 22.
Option Explicit On


Public Class clsHPrintSelShokusuuList
    Inherits clsBasePrint

    ''' <summary>
    ''' Helper created in the constructor with this instance passed to it.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc
#Region "共通　列挙体・構造体"
    ''' <summary>
    ''' 印刷時条件構造体
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        Dim srtShisetu As CdtnSub_No        '施設
        ''' <summary>
        ''' strS and strE are read as yyyyMMdd text: fncConvDateFormat slices characters 0 to 7 of
        ''' each, so anything shorter than 8 characters throws there.
        ''' </summary>
        Dim srtDate As CdtnSub_RangeDt      '対象期間
        ''' <summary>
        ''' intNo 0 means every 食種区分 above zero in the queries below; a positive value restricts
        ''' them to that one 食種区分.
        ''' </summary>
        Dim srtShokushu As CdtnSub_No       '食種
        Dim srtKonKind As clsEnum.e_kon_kind      '献立 1:基本, 2:選択1, 3:選択1, 4:選択2, 5:選択3, 6:選択4 
        Dim srtKonKindName As String        '献立 名称
        Dim printKind As clsEnum.e_print_kind 'クラス分け区分
    End Structure
#End Region

#Region "印刷用　列挙体・定数"
    ''' <summary>
    ''' Sheet layout rows and limits. Detail rows start at row 7, and the totals row is pushed down
    ''' to at least row_item_max + 6 = 23, the same as row_max. col_item_max is the number of
    ''' date/branch columns one sheet holds.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_meisai_header = 5
        row_start_item = 7
        row_max = 23
        col_max = 26
        row_item_max = 17
        col_item_max = 22
    End Enum

    '明細列 列挙体
    Private Enum c_list_col
        shokushu = 1        '食種名
        nyushosha = 2       '入所者区分名
        jikan = 3           '時間区分
        meisai_kinon = 4    '明細起点  
        row_total = 26      '行計

    End Enum

    '印刷列
    '個人情報の際は、開始列をずらす
    Private Enum c_header_col
        ''' <summary>
        ''' Header row 1 holds the title at column 8 and the stamp at column 22 plus ouin_offx; row
        ''' 3 holds period, 食種 and 種別 at columns 1, 8 and 13.
        ''' </summary>
        title = 8           '題名開始位置
        shisetsu = 1        '施設開始位置
        taisyo_date = 1     '対象期間開始位置
        shokushu = 8       '食種開始位置
        syubetsu = 13       '種別開始位置
        print_date = 26     '作成日時印刷開始位置

        ouin = 22
        ouin_offx = 0

    End Enum

#End Region

#Region "印刷用　列挙体・定数"
    ''' <summary>
    ''' One entry per date. strMenu0..strMenu4 hold the branch number as text once that 献立枝番 appears
    ''' on the date, and intCount counts how many distinct branches were seen, which is the number
    ''' of columns the date takes.
    ''' </summary>
    Protected Structure srtColInfo
        Dim intCount As Integer
        Dim strMenu0 As String
        Dim strMenu1 As String
        Dim strMenu2 As String
        Dim strMenu3 As String
        Dim strMenu4 As String

    End Structure
    ''' <summary>
    ''' Keyed by the calendar's 年月日 text; columns are laid out in the order this dictionary
    ''' enumerates its entries.
    ''' </summary>
    Protected pro_ListColInfo As New Dictionary(Of String, srtColInfo)

    ''' <summary>
    ''' Per printed row: lngTotal sums 実人数 over all dates and branches, and blnDisp keeps a row with
    ''' a zero total on the sheet.
    ''' </summary>
    Protected Structure srtRowInfo
        Dim lngTotal As Long
        Dim strShk_name As String
        Dim strNss_name As String
        Dim strJkn_name As String
        Dim blnDisp As Boolean

    End Structure
    ''' <summary>
    ''' Keyed as "食種区分 入所者区分 時間区分" joined by single spaces, e.g. "3 1 2"; entries are added in the
    ''' order fncGetKihonData returns rows, which becomes the printed row order.
    ''' </summary>
    Protected pro_ListRowInfo As New Dictionary(Of String, srtRowInfo)
    ''' <summary>
    ''' Keyed as the row key plus " 献立日 献立枝番", e.g. "3 1 2 &lt;献立日&gt; 0", holding that cell's 実人数.
    ''' </summary>
    Protected pro_ListPrintInfo As New Dictionary(Of String, Long)

    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Indexed by 献立枝番 0 to 4 to get the branch caption printed under each date.
    ''' </summary>
    Protected pro_arrEdaName() As String = {"基本", "選択1", "選択2", "選択3", "選択4"}

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    ''' <summary>
    ''' フォーム情報を設定
    ''' 　　フォーム以外から印刷時に、呼び出し
    ''' </summary>
    ''' <param name="prm_intShisetsuNo"></param>
    ''' <param name="prm_strShisetsuNm"></param>
    ''' <param name="prm_strDateS"></param>
    ''' <param name="prm_strDateE"></param>
    ''' <param name="prm_intShokushuNo"></param>
    ''' <param name="prm_strShokushuNm"></param>
    ''' <param name="prm_intKonKindNo"></param>
    ''' <param name="prm_strKonKindNm"></param>
    ''' <param name="prm_printkind"></param>
    ''' <remarks></remarks>
    Public Sub subSetCondition( _
                            ByVal prm_intShisetsuNo As Integer _
                            , ByVal prm_strShisetsuNm As String _
                            , ByVal prm_strDateS As String _
                            , ByVal prm_strDateE As String _
                            , ByVal prm_intShokushuNo As Integer _
                            , ByVal prm_strShokushuNm As String _
                            , ByVal prm_intKonKindNo As clsEnum.e_kon_kind _
                            , ByVal prm_strKonKindNm As String _
                            , ByVal prm_printkind As clsEnum.e_print_kind _
                            )

        '画面の検索条件をクラス変数へ格納
        '施設
        pro_srtCdtn.srtShisetu.intNo = prm_intShisetsuNo
        ' Stores the screen conditions so the queries and headers can read them when printing is
        ' not started from the form.
        pro_srtCdtn.srtShisetu.strNm = prm_strShisetsuNm

        '対象期間
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE

        '食種
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        '献立種類
        pro_srtCdtn.srtKonKind = prm_intKonKindNo
        ' srtKonKind also indexes pro_strKonKind in subOvrDataSet to choose which 実人数 column is
        ' read.
        pro_srtCdtn.srtKonKindName = prm_strKonKindNm

        '帳票種類
        pro_srtCdtn.printKind = prm_printkind

    End Sub

#Region "印刷用共通 オーバーライド関数"

    ''' <summary>
    ''' 帳票初期化
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Returns True to continue printing; the early Exit Function leaves the default False, so
        ' the print stops after the no-data message.
        Try

            'データなしの場合、処理中止
            If fncIsExsistPrintData() = False Then
                ' Checks the whole period for any calendar row matching the facility and 食種
                ' condition before any layout work begins.
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, Me.pro_GmnInfo.sgGmnName, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                Exit Function
            End If

            '基点の行を設定
            Call Me.subSetRowStart(CInt(c_list.row_start_item))


            ' The start row handed over just before this is c_list.row_start_item (7), which
            ' fncGetRowStart supplies later when detail rows are written.
            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this type and method added to its trail and is rethrown; any
            ' other exception is wrapped in a new ThrowException carrying the same location. The
            ' methods below follow the same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' データ抽出SQL
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try
            '抽出SQL
            Dim strGet As String = ""
            Dim strWhere As String = ""
            Dim strOrder As String = ""
            Dim strParam As String = ""      'タブで連結して渡す

            'ここで、心得1のレコードをとって、クラスに保持する
            Dim dtShokushu As DataTable = Me.pro_clsDate.fncGetCalenDtEx(pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, True)

            ' Each calendar row becomes an empty column entry; a repeated 年月日 would make Add
            ' throw. Dates with no data keep intCount 0 and are skipped when printing.
            Using dtShokushu

                '対象期間内を列で保持する
                Dim strDate As String

                For idx As Integer = 0 To dtShokushu.Rows.Count - 1
                    strDate = dtShokushu.Rows(idx).Item("年月日").ToString

                    pro_ListColInfo.Add(strDate, New srtColInfo)

                Next

            End Using


            Dim strKey As String
            Dim srtRowInfo As srtRowInfo
            ' Must produce the same text as the pageindx format in subOvrDataSet, or the row
            ' lookup there throws KeyNotFoundException.
            Dim strKeyFmt As String = "{0} {1} {2}"

            ' Row skeleton comes from the master tables, so combinations with no data still get a
            ' row that can print as zero.
            Dim dtShksyu As DataTable = fncGetKihonData()
            Using dtShksyu

                '行情報として保持する

                For idx As Integer = 0 To dtShksyu.Rows.Count - 1

                    '表示対象 【食種区分】でデータがあるもののみ

                    If fncIsExsistPrintData(Integer.Parse(CStr(dtShksyu.Rows(idx).Item("食種区分")))) Then

                        '行情報をDictionaryへ格納
                        strKey = String.Format(strKeyFmt, dtShksyu.Rows(idx).Item("食種区分").ToString, dtShksyu.Rows(idx).Item("入所者区分").ToString, dtShksyu.Rows(idx).Item("時間区分").ToString)

                        ' Only reached for a 食種区分 with at least one calendar row in the period.
                        ' Every row the main query returns must map to a key added here, otherwise
                        ' the indexer lookup in subOvrDataSet throws.
                        srtRowInfo = New srtRowInfo
                        srtRowInfo.lngTotal = 0
                        srtRowInfo.strShk_name = dtShksyu.Rows(idx).Item("食種名").ToString
                        srtRowInfo.strNss_name = dtShksyu.Rows(idx).Item("入所者区分名").ToString
                        srtRowInfo.strJkn_name = dtShksyu.Rows(idx).Item("時間区分略称").ToString
                        ' 表示 decides whether a row whose total stays 0 is still printed.
                        srtRowInfo.blnDisp = CBool(dtShksyu.Rows(idx).Item("表示"))

                        ' A repeated 食種区分/入所者区分/時間区分 combination would make Add throw.
                        pro_ListRowInfo.Add(strKey, srtRowInfo)
                    End If
                Next

            End Using

            'SELECT 共通
            strWhere = "M_施設.施設番号 = {0} "
            ' strGet is the extra WHERE text passed to fncGetTblData for data kind s_shs28;
            ' facility and 食種 numbers are formatted straight in as integers.
            strGet = String.Format(strWhere, pro_srtCdtn.srtShisetu.intNo)

            '食種
            If pro_srtCdtn.srtShokushu.intNo >= 1 Then
                strWhere = "AND M_施設食種.食種区分 = {0} " + Environment.NewLine
                strGet = strGet + String.Format(strWhere, pro_srtCdtn.srtShokushu.intNo)
            Else
                ' Without a specific 食種, every positive 食種区分 is fetched.
                strGet = strGet + "AND M_施設食種.食種区分 > 0 " + Environment.NewLine
            End If

            'ORDER BY
            strOrder = "ORDER BY 食種区分, 入所者区分, 時間区分, 献立日"

            ' Period start, end and ORDER BY are joined with tabs into one parameter string, e.g.
            ' "S<TAB>E<TAB>ORDER BY …". Cell placement later uses dictionary keys, so this
            ' ordering does not change the layout.
            strWhere = Me.pro_srtCdtn.srtDate.strS & vbTab & Me.pro_srtCdtn.srtDate.strE
            strParam = strWhere & vbTab & strOrder

            ' The returned rows must carry 食種区分, 入所者区分, 時間区分, 献立日, 献立枝番 and the chosen kind's 実人数
            ' column, which subOvrDataSet reads by name.
            Return pro_clsDb.fncGetTblData( _
                                         clsEnum.e_data_kind.s_shs28 _
                                       , "" _
                                       , strGet _
                                       , "" _
                                       , strParam _
                                       , "" _
                                       )

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' ヘッダー・フッダー項目設定
    ''' 　　帳票に印字するヘッダー項目を設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            ''題名部
            ''対象年月印字

            Dim intRow As Integer = 1

            ' Row 1: title and stamp area.
            Call Me.subHeadItemSetTitle(CInt(c_header_col.title), intRow)
            Call Me.subHeadItemSetOuin_S(CInt(c_header_col.ouin) + CInt(c_header_col.ouin_offx), intRow)

            intRow = intRow + 1
            ' Row 2: facility name.
            Call Me.subHeadItemSetItem(CInt(c_header_col.shisetsu), intRow, pro_srtCdtn.srtShisetu.strNm)

            intRow = intRow + 1
            ' Row 3: period as "yyyy年 M月 d日 ～ …", 献立 kind name at column 13 and 食種 name at column
            ' 8; the print date also goes on this row.
            Call Me.subHeadItemSetItem(CInt(c_header_col.taisyo_date), intRow, Me.fncConvDateFormat(1, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE))
            Call Me.subHeadItemSetItem(CInt(c_header_col.syubetsu), intRow, pro_srtCdtn.srtKonKindName)
            Call Me.subHeadItemSetItem(CInt(c_header_col.shokushu), intRow, pro_srtCdtn.srtShokushu.strNm)

            '作成日時
            Call Me.subHeadItemSetPrintDate(c_header_col.print_date, intRow)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
    ''' <summary>
    ''' 印字処理
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try
            Dim strTMP As String = ""

            Dim intTEMP As Integer = 0
            Dim PAGE_CNT As Integer = 0
            Dim pageindx As String = "{0} {1} {2}"
            Dim strPrintKeyFmt As String = "{0} {1} {2} {3} {4}"
            Dim intPages As Integer
            Dim intRows As Integer = 0
            Dim longTmp As Long = 0
            ' The facility's standard decides whether the note is printed under the column totals.
            Dim intRole As clsEnum.e_kijun_shokusuu = Me.pro_clsCom.fncGetSisetuKijunSsu(pro_srtCdtn.srtShisetu.intNo, 0)
            Dim strGetField As String
            Dim lngKontSuu As Long


            '印刷項目数は、DtListの項目数
            For intIdx As Integer = 0 To prm_dt.Rows.Count - 1
                With prm_dt.Rows(intIdx)
                    Dim intShokusyuKbn As Integer = Integer.Parse(CStr(.Item("食種区分")))
                    Dim intNssKbn As Integer = Integer.Parse(CStr(.Item("入所者区分")))
                    Dim intJknKbn As Integer = Integer.Parse(CStr(.Item("時間区分")))
                    Dim strDate As String = .Item("献立日").ToString
                    Dim intEda As Integer = Integer.Parse(CStr(.Item("献立枝番")))

                    ' The column prefix comes from pro_strKonKind for the selected kind, and "実人数"
                    ' is appended to form the field name.
                    strGetField = pro_strKonKind(pro_srtCdtn.srtKonKind)
                    lngKontSuu = Long.Parse(CStr(.Item(strGetField & "実人数")))

                    '占有データ取得
                    Dim arrWrk As srtColInfo = pro_ListColInfo(strDate)
                    ' Marks each branch the first time it appears on this date. For rows on one
                    ' date with branches 0, 1, 0, strMenu0 becomes "0", strMenu1 becomes "1" and
                    ' intCount ends at 2. Branches outside 0 to 4 add no column, and a 献立日 missing
                    ' from the calendar makes the indexer above throw.
                    Select Case intEda
                        Case 0
                            If IsNothing(arrWrk.strMenu0) Then
                                arrWrk.strMenu0 = CStr(intEda)
                                arrWrk.intCount += 1
                            End If
                        Case 1
                            If IsNothing(arrWrk.strMenu1) Then
                                arrWrk.strMenu1 = CStr(intEda)
                                arrWrk.intCount += 1
                            End If
                        Case 2
                            If IsNothing(arrWrk.strMenu2) Then
                                arrWrk.strMenu2 = CStr(intEda)
                                arrWrk.intCount += 1
                            End If
                        Case 3
                            If IsNothing(arrWrk.strMenu3) Then
                                arrWrk.strMenu3 = CStr(intEda)
                                arrWrk.intCount += 1
                            End If
                        Case 4
                            If IsNothing(arrWrk.strMenu4) Then
                                arrWrk.strMenu4 = CStr(intEda)
                                arrWrk.intCount += 1
                            End If
                    End Select
                    ' srtColInfo is a structure, so the edited copy has to be written back or the
                    ' marks are lost; the same applies to the row total below.
                    pro_ListColInfo(strDate) = arrWrk

                    '行集計作成
                    strTMP = String.Format(pageindx, intShokusyuKbn, intNssKbn, intJknKbn)
                    ' Accumulates this row's 実人数 into the per-row total shown in column 26.
                    Dim srtRowInfo As srtRowInfo = pro_ListRowInfo(strTMP)
                    srtRowInfo.lngTotal += lngKontSuu
                    pro_ListRowInfo(strTMP) = srtRowInfo

                    ' Add throws if prm_dt holds two rows with the same row key, date and branch.
                    strTMP = String.Format(strPrintKeyFmt, intShokusyuKbn, intNssKbn, intJknKbn, strDate, intEda)

                    '印刷用リスト設定 JH列名:実人数
                    pro_ListPrintInfo.Add(strTMP, lngKontSuu)

                    ' A False result ends printing at once, before any cells are written.
                    If Me.fncPrgrsBarCountUp() = False Then
                        Exit Sub
                    End If

                End With
            Next

            intPages = 0
            intRows = 0
            ' Data rows start at the row set in fncOvrInitBefore.
            Dim intRow As Integer = Me.fncGetRowStart()

            Dim strSyk As String = ""
            Dim strTotalRowNss As Long = 0
            Dim lngTotalRow As Long = 0

            Dim srtRowWrk As New srtRowInfo
            Dim intPrintMeisai As Integer = 0

            Dim arrKeyRow As New ArrayList
            Dim arrKeyCol As New ArrayList
            Dim arrTotal As New ArrayList
            Dim strPreSyk As String = ""
            Dim strPreNss As String = ""

            ' Keeps rows with a nonzero total, plus zero-total rows flagged 表示, preserving
            ' dictionary order.
            For Each row In pro_ListRowInfo
                With row.Value
                    If .lngTotal = 0 Then
                        If row.Value.blnDisp Then
                            '0人の場合、表示対象なら追加
                            arrKeyRow.Add(row.Key)
                        End If

                    Else
                        arrKeyRow.Add(row.Key)

                    End If
                End With
            Next

            ' One extra row for the totals. With 20 printed rows, 21 is passed and subPageFormat
            ' adds 4 rows.
            Call Me.subPageFormat(arrKeyRow.Count + 1)

            '１ページに20行入る計算を行う　列ごとに行う
            Dim longTmpAdd As Long

            For idx As Integer = 0 To arrKeyRow.Count - 1

                ' Writes the fixed left side of the sheet: 食種名 only where it changes, then 入所者区分名,
                ' 時間区分略称 and the row total.
                pro_ListRowInfo.TryGetValue(arrKeyRow(idx).ToString, srtRowWrk)
                intPrintMeisai = 1
                If strPreSyk <> srtRowWrk.strShk_name Then
                    Call Me.subDataItemSet(intPrintMeisai, intRow, srtRowWrk.strShk_name)
                    strPreSyk = srtRowWrk.strShk_name
                    strPreNss = ""
                End If

                intPrintMeisai = 2
                ' strPreNss is cleared when 食種名 changes, so a new 食種 always shows its first
                ' 入所者区分名.
                If strPreNss <> srtRowWrk.strNss_name Then
                    Call Me.subDataItemSet(intPrintMeisai, intRow, srtRowWrk.strNss_name)
                    strPreNss = srtRowWrk.strNss_name
                End If

                intPrintMeisai = 3
                Call Me.subDataItemSet(intPrintMeisai, intRow, srtRowWrk.strJkn_name)

                intPrintMeisai = c_list_col.row_total
                Call Me.subDataItemSet(intPrintMeisai, intRow, srtRowWrk.lngTotal)
                ' Grand total of the printed rows, reused on every later sheet.
                longTmpAdd += srtRowWrk.lngTotal
                intRow = intRow + 1
            Next

            ' Totals row sits at row 23 or just below the last detail row. From row 7 with 5 rows,
            ' intRow reaches 12 and is raised to 23; with 20 rows it stays at 27.
            If intRow < CInt(c_list.row_item_max) + 6 Then
                intRow = CInt(c_list.row_item_max) + 6
            End If
            intPrintMeisai = 1
            Call Me.subDataItemSet(intPrintMeisai, intRow, "合　計")
            Call Me.subMergeCells(intPrintMeisai, intRow, intPrintMeisai + 1, intRow)
            intPrintMeisai = c_list_col.row_total
            Call Me.subDataItemSet(intPrintMeisai, intRow, longTmpAdd)

            ' intIdxCol counts the detail columns already used on the current sheet; intPages is
            ' the offset from column 4 for the next date.
            Dim intIdxCol As Integer = 0

            For Each pCol In pro_ListColInfo
                With pCol.Value
                    ' Dates with no data take no columns.
                    If .intCount > 0 Then

                        intIdxCol = intIdxCol + pCol.Value.intCount

                        ' Starts a new sheet when this date would push usage past 22 columns. With
                        ' 3 columns per date, seven dates use 21, and the eighth makes 24, so it
                        ' moves to a fresh sheet.
                        If intIdxCol > CInt(c_list.col_item_max) Then
                            '一旦　19行にて罫線を閉じる

                            '19行ぶんの罫線を設定する
                            intTEMP = intRow - fncGetRowStart()
                            ' intTEMP is the distance from the start row to the totals row, e.g.
                            ' 23 - 7 = 16. When it is an exact multiple of 17, one less is passed
                            ' for the border height.
                            PAGE_CNT = intTEMP \ CInt(c_list.row_item_max)
                            intRows = intTEMP Mod CInt(c_list.row_item_max)
                            If intRows > 0 Then
                                subNewPageLine(6, CInt(c_list.col_max), CInt(c_list.row_item_max), intTEMP)
                            Else
                                subNewPageLine(6, CInt(c_list.col_max), CInt(c_list.row_item_max), intTEMP - 1)
                            End If

                            ' Closes the filled sheet's borders before opening the next sheet and
                            ' expanding it like the first.
                            Call Me.subNewPage("Sheet1")

                            Call Me.subPageFormat(arrKeyRow.Count + 1)

                            intRow = fncGetRowStart()
                            strPreSyk = ""
                            strPreNss = ""

                            'SRCより転記
                            For idx As Integer = 0 To arrKeyRow.Count - 1

                                ' Repeats the left-side labels and row totals on the new sheet,
                                ' with the grand total carried over from the first pass.
                                pro_ListRowInfo.TryGetValue(arrKeyRow(idx).ToString, srtRowWrk)
                                intPrintMeisai = 1
                                If strPreSyk <> srtRowWrk.strShk_name Then
                                    Call Me.subDataItemSet(intPrintMeisai, intRow, srtRowWrk.strShk_name)
                                    strPreSyk = srtRowWrk.strShk_name
                                    strPreNss = ""
                                End If

                                intPrintMeisai = 2
                                If strPreNss <> srtRowWrk.strNss_name Then
                                    Call Me.subDataItemSet(intPrintMeisai, intRow, srtRowWrk.strNss_name)
                                    strPreNss = srtRowWrk.strNss_name
                                End If

                                intPrintMeisai = 3
                                Call Me.subDataItemSet(intPrintMeisai, intRow, srtRowWrk.strJkn_name)

                                intPrintMeisai = c_list_col.row_total
                                Call Me.subDataItemSet(intPrintMeisai, intRow, srtRowWrk.lngTotal)

                                intRow = intRow + 1
                            Next

                            If intRow < CInt(c_list.row_item_max) + 6 Then
                                intRow = CInt(c_list.row_item_max) + 6
                            End If

                            intPrintMeisai = 1
                            Call Me.subDataItemSet(intPrintMeisai, intRow, "合　計")
                            Call Me.subMergeCells(intPrintMeisai, intRow, intPrintMeisai + 1, intRow)
                            intPrintMeisai = c_list_col.row_total
                            Call Me.subDataItemSet(intPrintMeisai, intRow, longTmpAdd)


                            ' The overflowing date becomes the first on the new sheet, so usage
                            ' restarts at its own column count and its columns begin at column 4.
                            intIdxCol = .intCount

                            intPages = 0


                        End If

                        ' Lists the present branches in order 0 to 4 with a zero total for each.
                        ' Every intCount increment sets exactly one slot, so the list length
                        ' equals intCount.
                        arrKeyCol.Clear()
                        arrTotal.Clear()
                        If Not IsNothing(pCol.Value.strMenu0) Then
                            arrKeyCol.Add(pCol.Value.strMenu0)
                            arrTotal.Add(0)
                        End If
                        If Not IsNothing(pCol.Value.strMenu1) Then
                            arrKeyCol.Add(pCol.Value.strMenu1)
                            arrTotal.Add(0)
                        End If
                        If Not IsNothing(pCol.Value.strMenu2) Then
                            arrKeyCol.Add(pCol.Value.strMenu2)
                            arrTotal.Add(0)
                        End If
                        If Not IsNothing(pCol.Value.strMenu3) Then
                            arrKeyCol.Add(pCol.Value.strMenu3)
                            arrTotal.Add(0)
                        End If
                        If Not IsNothing(pCol.Value.strMenu4) Then
                            arrKeyCol.Add(pCol.Value.strMenu4)
                            arrTotal.Add(0)
                        End If

                        '新ページの1行目に何を印字する？
                        'ページトータル
                        '集計対象　　指定のキー(施設、食種）
                        intRow = 5
                        ' Row 5 takes the date caption, the day without a leading zero plus
                        ' weekday, at column 4 + intPages. It is merged and underlined across the
                        ' date's columns; with intPages 3 and two branches that spans columns 7 to
                        ' 8.
                        intPrintMeisai = 4 + intPages
                        strTMP = Me.fncConvDateFormat(2, pCol.Key)
                        Call Me.subDataItemSet(intPrintMeisai, intRow, strTMP)
                        If arrKeyCol.Count >= 1 Then
                            Call Me.subMergeCells(intPrintMeisai, intRow, intPrintMeisai + arrKeyCol.Count - 1, intRow)
                            '罫線区切り　　
                            Call Me.subSetLineBottom(intPrintMeisai, intPrintMeisai + arrKeyCol.Count - 1, intRow)
                        End If

                        ' Row 6 takes each branch caption. The stored branch digit is parsed back
                        ' to index pro_arrEdaName.
                        intRow = intRow + 1
                        For idxShksyu As Integer = 0 To arrKeyCol.Count - 1
                            intPrintMeisai = 4 + intPages + idxShksyu
                            strTMP = pro_arrEdaName(Integer.Parse(CStr(arrKeyCol(idxShksyu))))
                            Call Me.subDataItemSet(intPrintMeisai, intRow, strTMP)
                        Next

                        intRow = fncGetRowStart()

                        '印字項目はObjectデータを散りばめる
                        For idx1 As Integer = 0 To arrKeyRow.Count - 1
                            For idx2 As Integer = 0 To arrKeyCol.Count - 1
                                ' Rebuilds the five-part print key from the row key, date and
                                ' branch.
                                strTMP = arrKeyRow(idx1).ToString & " {0} {1}"
                                strTMP = String.Format(strTMP, pCol.Key, arrKeyCol(idx2))
                                ' On a miss TryGetValue sets longTmp to 0. A Long is never
                                ' Nothing, so the cell is still written and combinations with no
                                ' data print as 0.
                                Me.pro_ListPrintInfo.TryGetValue(strTMP, longTmp)

                                If Not IsNothing(longTmp) Then
                                    intPrintMeisai = 4 + intPages + idx2
                                    Call Me.subDataItemSet(intPrintMeisai, intRow, longTmp)
                                    ' Adds the cell value to its column's total.
                                    arrTotal(idx2) += longTmp
                                End If
                            Next
                            intRow = intRow + 1
                        Next

                        ' Column totals go on the same row as the grand total, at row 23 or below.
                        If intRow < CInt(c_list.row_item_max) + 6 Then
                            intRow = CInt(c_list.row_item_max) + 6
                        End If
                        For idxTotal As Integer = 0 To arrTotal.Count - 1
                            intPrintMeisai = 4 + intPages + idxTotal
                            Call Me.subDataItemSet(intPrintMeisai, intRow, Long.Parse(CStr(arrTotal(idxTotal))))
                            ' This writes the note in column 1 of the row below the totals, once
                            ' per column into the same cell.
                            If intRole = clsEnum.e_kijun_shokusuu.shokusyu Then
                                Call Me.subDataItemSet(1, intRow + 1, pro_conRyoShokusuuComment)
                            End If
                        Next

                        ' Moves the next date past this date's columns.
                        intPages = intPages + .intCount

                        '進捗バー処理
                        If Me.fncPrgrsBarCountUp() = False Then
                            Exit Sub
                        End If
                    End If
                End With

                '進捗バー処理
                If Me.fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next


            '19行ぶんの罫線を設定する
            intTEMP = intRow - fncGetRowStart()
            ' Draws borders for the last sheet in the same way as before a sheet change.
            PAGE_CNT = intTEMP \ CInt(c_list.row_item_max)
            intRows = intTEMP Mod CInt(c_list.row_item_max)
            If intRows > 0 Then
                subNewPageLine(6, CInt(c_list.col_max), CInt(c_list.row_item_max), intTEMP)
            Else
                subNewPageLine(6, CInt(c_list.col_max), CInt(c_list.row_item_max), intTEMP - 1)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 明細行数に応じて行を挿入する
    ''' </summary>
    ''' <param name="prm_RowCnt"></param>
    ''' <remarks></remarks>
    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Try
            ' Inserts one copied row for each row beyond 17. For prm_RowCnt 21, the loop runs for
            ' 18 to 21, making 4 calls; 17 or fewer inserts nothing.
            If prm_RowCnt > CInt(c_list.row_item_max) Then
                For idx As Long = CInt(c_list.row_item_max) + 1 To prm_RowCnt
                    Call Me.subRowInsertCopied(fncGetRowStart + 1, fncGetRowStart + 2)

                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

#Region "機能別関数"
    ''' <summary>
    ''' 日付のフォーマット変換
    ''' </summary>
    ''' <param name="prm_intFlg"></param>
    ''' <param name="prm_Date"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncConvDateFormat(ByVal prm_intFlg As Integer, ByVal prm_Date As String, Optional ByVal prm_Date2 As String = "") As String

        Try
            Dim retDate As String = ""

            ' Flag 1 ignores the date arguments and formats the stored period, replacing a leading
            ' zero of month or day with a space (month "04" becomes " 4"). Flag 2 formats
            ' prm_Date. Any other flag returns "".
            Select Case prm_intFlg
                Case 1
                    '印刷条件　対象年月
                    retDate = String.Format("{0}年{1}月{2}日 ～ {3}年{4}月{5}日" _
                                            , pro_srtCdtn.srtDate.strS.Substring(0, 4) _
                                            , IIf(pro_srtCdtn.srtDate.strS.Substring(4, 1) = "0", " ", pro_srtCdtn.srtDate.strS.Substring(4, 1)) & pro_srtCdtn.srtDate.strS.Substring(5, 1) _
                                            , IIf(pro_srtCdtn.srtDate.strS.Substring(6, 1) = "0", " ", pro_srtCdtn.srtDate.strS.Substring(6, 1)) & pro_srtCdtn.srtDate.strS.Substring(7, 1) _
                                            , pro_srtCdtn.srtDate.strE.Substring(0, 4) _
                                            , IIf(pro_srtCdtn.srtDate.strE.Substring(4, 1) = "0", " ", pro_srtCdtn.srtDate.strE.Substring(4, 1)) & pro_srtCdtn.srtDate.strE.Substring(5, 1) _
                                            , IIf(pro_srtCdtn.srtDate.strE.Substring(6, 1) = "0", " ", pro_srtCdtn.srtDate.strE.Substring(6, 1)) & pro_srtCdtn.srtDate.strE.Substring(7, 1) _
                                            )

                ' prm_Date must be exact yyyyMMdd or ParseExact throws. The day is parsed to an
                ' integer to drop the zero, e.g. "09" gives 9, followed by the weekday in the
                ' kakko style.
                Case 2
                    '印刷条件　対象年月
                    'ddにてゼロサプレス

                    Dim dtCnvChk As DateTime
                    Dim strYoubibi As String
                    dtCnvChk = DateTime.ParseExact(prm_Date, "yyyyMMdd", Nothing)

                    '曜日取得
                    strYoubibi = Me.pro_clsDate.fncGetYoubiName(dtCnvChk, clsEnum.e_week_fmt.kakko)

                    retDate = String.Format("{0}{1}" _
                                            , Integer.Parse(prm_Date.Substring(6, 2)) _
                                             , strYoubibi _
                                            )
            End Select

            Return retDate

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' 印刷データ存在チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncIsExsistPrintData() As Boolean

        Try
            ' Starts as True and becomes False only when the query returns no rows.
            fncIsExsistPrintData = True
            Dim strQuery As String = ""
            Dim strParam As String = ""
            strQuery = "SELECT * FROM T_献立カレンダー " + Environment.NewLine
            ' With 食種 0 the operator becomes ">", and formatting 0 into {1} gives 食種区分>0;
            ' otherwise it is an exact match. Only 時間区分 0, 献立枝番 above -1 and 実施フラグ 1 count.
            strQuery = strQuery + "WHERE 施設番号={0} AND 時間区分=0 AND 食種区分" & _
                       If(pro_srtCdtn.srtShokushu.intNo = 0, ">", "=") & _
                       "{1} AND 献立枝番>-1 AND 献立日 BETWEEN '{2}' AND '{3}' AND 実施フラグ=1"
            ' Single quotes in the date texts are doubled before being placed inside the quoted
            ' BETWEEN bounds.
            strQuery = String.Format(strQuery, pro_srtCdtn.srtShisetu.intNo, pro_srtCdtn.srtShokushu.intNo, Replace(pro_srtCdtn.srtDate.strS, "'", "''"), Replace(pro_srtCdtn.srtDate.strE, "'", "''"))
            Using dt As DataTable = pro_clsDb.fncGetQueryData(strQuery)

                If dt.Rows.Count = 0 Then
                    fncIsExsistPrintData = False
                End If
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' 印刷データ存在チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncIsExsistPrintData(ByVal prm_intShokusyu As Integer) As Boolean

        Try
            ' Same check for one given 食種区分, called once for each skeleton row in
            ' fncOvrGetDataTable.
            fncIsExsistPrintData = True
            Dim strQuery As String = ""
            Dim strParam As String = ""
            strQuery = "SELECT * FROM T_献立カレンダー " + Environment.NewLine
            strQuery = strQuery + "WHERE 施設番号={0} AND 時間区分=0 AND 食種区分={1} AND 献立枝番>-1 AND 献立日 BETWEEN '{2}' AND '{3}' AND 実施フラグ=1"
            strQuery = String.Format(strQuery, pro_srtCdtn.srtShisetu.intNo, prm_intShokusyu, Replace(pro_srtCdtn.srtDate.strS, "'", "''"), Replace(pro_srtCdtn.srtDate.strE, "'", "''"))
            Using dt As DataTable = pro_clsDb.fncGetQueryData(strQuery)

                If dt.Rows.Count = 0 Then
                    fncIsExsistPrintData = False
                End If
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function


    ''' <summary>
    ''' 基本枠となる印刷時抽出データ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetKihonData() As DataTable

        ' An exception is rethrown, so this table is only returned after the query succeeds.
        Dim dtRtn As New DataTable
        Try
            Dim strQueryFmt As String = ""

            strQueryFmt = "SELECT " + Environment.NewLine
            strQueryFmt = strQueryFmt + "   SSS.食種区分" + Environment.NewLine
            strQueryFmt = strQueryFmt + " , SNY.入所者区分" + Environment.NewLine
            strQueryFmt = strQueryFmt + " , STM.時間区分" + Environment.NewLine
            strQueryFmt = strQueryFmt + " , MSS.食種名" + Environment.NewLine
            strQueryFmt = strQueryFmt + " , MNY.入所者区分名" + Environment.NewLine
            strQueryFmt = strQueryFmt + " , MTM.時間区分略称 " + Environment.NewLine
            strQueryFmt = strQueryFmt + " , STM.表示" + Environment.NewLine

            strQueryFmt = strQueryFmt + "FROM " + Environment.NewLine
            strQueryFmt = strQueryFmt + "   M_施設食種 SSS " + Environment.NewLine
            ' 入所者 and 時間 are joined on 施設番号 alone, so each 食種 gets every 入所者区分 × 時間区分 combination
            ' of the facility.
            strQueryFmt = strQueryFmt + "   INNER JOIN M_施設入所者 SNY ON SSS.施設番号=SNY.施設番号 " + Environment.NewLine
            strQueryFmt = strQueryFmt + "   INNER JOIN M_施設時間 STM ON SSS.施設番号=STM.施設番号 " + Environment.NewLine
            strQueryFmt = strQueryFmt + "   INNER JOIN M_食種 MSS ON SSS.食種区分=MSS.食種区分 " + Environment.NewLine
            strQueryFmt = strQueryFmt + "   INNER JOIN M_時間区分 MTM ON STM.時間区分=MTM.時間区分 " + Environment.NewLine
            strQueryFmt = strQueryFmt + "   INNER JOIN M_入所者区分 MNY ON SNY.入所者区分=MNY.入所者区分 " + Environment.NewLine

            strQueryFmt = strQueryFmt + "WHERE " + Environment.NewLine
            strQueryFmt = strQueryFmt + "   SSS.施設番号={0} AND SSS.食種区分{1}" + Environment.NewLine

            strQueryFmt = strQueryFmt + "ORDER BY " + Environment.NewLine
            ' This ordering becomes the printed row order through pro_ListRowInfo.
            strQueryFmt = strQueryFmt + "   SSS.表示順" + Environment.NewLine
            strQueryFmt = strQueryFmt + " , SNY.入所者区分" + Environment.NewLine
            strQueryFmt = strQueryFmt + " , STM.時間区分" + Environment.NewLine

            ' {1} becomes ">0" for 食種 0, or "=n" for a specific 食種区分 n.
            strQueryFmt = String.Format(strQueryFmt, pro_srtCdtn.srtShisetu.intNo _
                                                   , IIf(pro_srtCdtn.srtShokushu.intNo = 0 _
                                                         , ">0" _
                                                         , "=" & CStr(pro_srtCdtn.srtShokushu.intNo))
                                       )

            dtRtn = pro_clsDb.fncGetQueryData(strQueryFmt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        Return dtRtn
    End Function

#End Region


End Class
