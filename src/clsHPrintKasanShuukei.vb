' Builds a per-resident meal tally report: one sheet line per resident with meal counts for time
' slots 1, 3 and 5, split into addition-marked and unmarked meals. subSetCondition stores the
' filters and fncOvrInitBefore loads the calendar for the period. fncOvrGetDataTable keeps only
' residents with at least one counted meal, and subOvrDataSet writes their lines. For each
' resident, pri_ListPrintInfo is reset to one entry per calendar date, and subSetSyoriMain fills
' it from that resident's history rows in change-date order. fncExistPrintTaisyo then decides
' whether the resident prints, and subOutputData turns the marks into counts.
Option Strict Off
Option Explicit On

Imports AdvanceSoftware.VBReport7

Public Class clsHPrintKasanShuukei
    Inherits clsBasePrint

#Region "enum"
    ''' <summary>
    ''' Header positions passed as the first argument of the header helpers; shisetsu and kikan
    ''' share the value 1, and ouin_offx is added to ouin, so with 0 it leaves the position at 11.
    ''' </summary>
    Private Enum c_header_col
        title = 4
        shisetsu = 1
        kikan = 1
        print_date = 16
        ouin = 11
        ouin_offx = 0
    End Enum

    ''' <summary>
    ''' The detail template runs from row_start_item to row_max, 7 to 52, which is 46 rows and
    ''' equals row_item_max; once more lines are needed, subOvrDataSet grows the sheet by copying
    ''' rows.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_start_item = 7
        row_max = 52
        col_max = 16
        row_item_max = 46
    End Enum

    ''' <summary>
    ''' These column numbers match the literal columns 1 to 16 that subOutputData writes, so a
    ''' layout change must update both places.
    ''' </summary>
    Private Enum c_list_col
        name = 1
        kojin_id = 2
        tou = 3
        room = 4
        total = 5
        kasan = 6
        hikasan = 7
        kei_asa = 8
        kei_hiru = 9
        kei_yoru = 10
        kei_asa_kasan = 11
        kei_hiru_kasan = 12
        kei_yoru_kasan = 13
        kei_asa_hikasan = 14
        kei_hiru_hikasan = 15
        kei_yoru_hikasan = 16
    End Enum

    '　日付フォーマット(フォーム上部)
    Protected Enum pro_DateFormat
        header_date = 0
    End Enum

#End Region

    ''' <summary>
    ''' Created in New with this instance, and used for the time-slot name list.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    '　印刷条件
    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Filled only by subSetCondition; every query and header in this class reads it, so it must be
    ''' set before printing starts.
    ''' </summary>
    Protected Structure srtCdtn
        Public srtShisetsu As clsBasePrint.CdtnSub_No
        Public srtDate As clsBasePrint.CdtnSub_RangeDt
        Public intTou As Integer
        Public intRoom As Integer

        ''' <summary>
        ''' Only a one-element array narrows the queries to one resident; an empty or longer array
        ''' adds no resident filter, and a Nothing array throws when Length is read.
        ''' </summary>
        Public intKojinCode() As Integer
        Public blnKojinSitei As Boolean
        Public printKind As clsEnum.e_print_kind
    End Structure

    '　明細データ
    Protected Structure srtPrintHead
        ''' <summary>
        ''' fncCreatePrintHeader sets only the code, ID, name, building name, room name and the
        ''' zeroed totals; subOutputData reads the name, ID, building and room.
        ''' </summary>
        Public strNyusyoDate As String
        Public intTimeKubun As Integer
        Public intKojinCode As Integer
        Public strId As String
        Public strSimei As String
        Public strFurigana As String
        Public intNenrei As Integer
        Public strSex As String
        Public strShokushu As String
        Public strToumei As String
        Public strHeyamei As String
        Public intKasan As Integer
        Public intHikasan As Integer
        Public intGoukei As Integer
        Public intSelCnt As Integer
    End Structure

    ''' <summary>
    ''' One value per calendar date. It is a structure, but its only field is a reference to a
    ''' SortedList, so copies of the structure still edit the same slot list.
    ''' </summary>
    Protected Structure srtPrintMeisai
        '朝・昼・夜・深夜・変更前・計●を時間区分毎に集計用
        Public strTimeKubun As SortedList(Of Integer, srtPrintMeisaiTime)
        ''' <summary>
        ''' Seeds slots 1 to 7 with default values, then sets empty strings in the slots the
        ''' facility uses; because VB string comparison treats Nothing like "", both kinds compare
        ''' as empty later.
        ''' </summary>
        Sub New(ByVal prm_TimeKubun() As String)
            strTimeKubun = New SortedList(Of Integer, srtPrintMeisaiTime)
            strTimeKubun.Add(1, New srtPrintMeisaiTime()) '朝
            strTimeKubun.Add(2, New srtPrintMeisaiTime()) '昼
            strTimeKubun.Add(3, New srtPrintMeisaiTime()) '夕
            strTimeKubun.Add(4, New srtPrintMeisaiTime()) '就寝
            strTimeKubun.Add(5, New srtPrintMeisaiTime()) '変更前
            strTimeKubun.Add(6, New srtPrintMeisaiTime()) '変更後
            strTimeKubun.Add(7, New srtPrintMeisaiTime()) '深夜【マスタ】

            ' Each code in prm_TimeKubun must convert to 1 through 7, otherwise reading the slot
            ' throws; a Nothing array throws at Length.
            For cnt As Integer = 0 To prm_TimeKubun.Length - 1
                Dim TimeKbn As srtPrintMeisaiTime
                ' srtPrintMeisaiTime is a value type, so the slot is copied out, changed and
                ' stored back; editing the copy alone would leave the list unchanged.
                TimeKbn = strTimeKubun(CInt(prm_TimeKubun(cnt)))
                TimeKbn.strShokuji = ""
                TimeKbn.strSyori = ""
                TimeKbn.strKasan = ""
                TimeKbn.strSentaku = ""
                strTimeKubun(CInt(prm_TimeKubun(cnt))) = TimeKbn
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' Scratch state for the resident currently being processed, keyed by the calendar date string.
    ''' It is cleared and rebuilt before each resident and read by fncExistPrintTaisyo and
    ''' subOutputData, so a resident's data is valid only until the next reset.
    ''' </summary>
    Private pri_ListPrintInfo As New SortedList(Of String, srtPrintMeisai)
    ''' <summary>
    ''' Each string is either empty or a mark such as "*" or "→"; counts come only from non-empty
    ''' strShokuji, strKasan and strSentaku values.
    ''' </summary>
    Protected Structure srtPrintMeisaiTime
        Public intTimeKubun As Integer '時間区分
        Public strShokuji As String '食事情報
        Public strSyori As String '処理
        Public strKasan As String '加算
        Public strSentaku As String '選択
    End Structure

    '　施設の時間区分設定
    Private pri_SisetuTimeKbn() As String = Nothing
    Private pri_TimeKbnNmList As New Hashtable

    ''' <summary>
    ''' Number of calendar rows in the print period, taken in fncOvrInitBefore.
    ''' </summary>
    Private pri_TaisyotukiNissu As Integer
    Private pri_PrintKensuu As Integer
    ''' <summary>
    ''' Column 0 of each row supplies the date keys for pri_ListPrintInfo, and row 0 receives
    ''' history that lies outside the range.
    ''' </summary>
    Private pri_TaishoCalendar As DataTable

#Region "sub"
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' Only copies the arguments into pro_srtCdtn; no checks are made, and the date strings must
    ''' have at least eight characters for fncConvDateFormat.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, _
                             ByVal prm_strShisetsuNm As String, _
                             ByVal prm_strDateS As String, _
                             ByVal prm_strDateE As String, _
                             ByVal prm_intTou As Integer, _
                             ByVal prm_intRoom As Integer, _
                             ByVal prm_kojin_code() As Integer, _
                             ByVal prm_kojin_sitei As Boolean, _
                             ByVal prm_printkind As clsEnum.e_print_kind)

        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.intTou = prm_intTou
        pro_srtCdtn.intRoom = prm_intRoom
        pro_srtCdtn.intKojinCode = prm_kojin_code
        pro_srtCdtn.blnKojinSitei = prm_kojin_sitei
        pro_srtCdtn.printKind = prm_printkind

    End Sub


    ''' <summary>
    ''' Prepares shared state before any data is read: the detail start row that fncGetRowStart
    ''' later returns, the time-slot names and the period calendar.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            '　明細の開始行を設定する
            subSetRowStart(c_list.row_start_item)

            '時間区分名称取得
            pri_TimeKbnNmList = pro_clsHPrintFunc.fncGetTimeKbnNmList("時間区分略称")

            '　暦情報を取得する
            Using dtCalendar As DataTable = pro_clsDate.fncGetCalenDtEx(pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, True)
                ' The row count and the table are both kept, because later methods rebuild
                ' pri_ListPrintInfo from this calendar for each resident.
                pri_TaisyotukiNissu = dtCalendar.Rows.Count
                pri_TaishoCalendar = dtCalendar
            End Using
            Return True


        Catch exT As clsShard.ThrowException
            ' A ThrowException already raised gets this class and method appended to its route and
            ' is rethrown; any other exception is wrapped with the same location, and the same
            ' pattern repeats in every method below.
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function
    ''' <summary>
    ''' Returns the residents to print, with each resident's building and room names replaced by
    ''' current ones and rows sorted by reading. A resident is imported only when the same marking
    ''' that subOvrDataSet repeats later yields at least one meal in slot 1, 3 or 5 over the period.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        '　データテーブル生成
        Dim dtPrint As New DataTable

        Try

            '施設の時間区分取得
            pri_SisetuTimeKbn = pro_clsCom.fncGetSisetuTimeDisp(pro_srtCdtn.srtShisetsu.intNo)


            ' Residents are read as of the period start with the building and room filters; the
            ' resident code argument is the single selected code, or 0 when the array has any
            ' other length.
            Using dtKojin As DataTable = _
                pro_clsCom.fncGetKojinDt(pro_srtCdtn.srtShisetsu.intNo, _
                                         pro_srtCdtn.srtDate.strS, _
                                         True, True, True, _
                                         -1, _
                If(pro_srtCdtn.intKojinCode.Length = 1, pro_srtCdtn.intKojinCode(0), 0), "", "", _
                                         pro_srtCdtn.intTou, pro_srtCdtn.intRoom, 0, 0, 1, pro_srtCdtn.srtDate.strE, False, False)

                ' With no residents, dtPrint is returned with no columns and no rows.
                If dtKojin.Rows.Count > 0 Then
                    Dim strToday As String = Now.ToString("yyyyMMdd")

                    '部屋番号をNowから取得するよう修正
                    For p As Integer = 0 To dtKojin.Rows.Count - 1
                        ' Each resident is read again as of today's date so that the building and
                        ' room shown come from the current record, not the record at the period
                        ' start.
                        Dim intCode As Integer = Integer.Parse(dtKojin.Rows(p)("個人情報_個人コード"))
                        Using dtKojins As DataTable = _
                            pro_clsCom.fncGetKojinDt(pro_srtCdtn.srtShisetsu.intNo, _
                                                     strToday, _
                                                     False, True, True, -1, _
                                                     intCode, "", "", _
                                                     0, 0, 0, 0, 1, "", False, False)

                            ' When no current record is found, the values from the period-start
                            ' query stay in place.
                            If dtKojins.Rows.Count > 0 Then
                                dtKojin.Rows(p)("棟番号") = dtKojins.Rows(0)("棟番号")
                                dtKojin.Rows(p)("部屋番号") = dtKojins.Rows(0)("部屋番号")
                                dtKojin.Rows(p)("棟名") = dtKojins.Rows(0)("棟名")
                                dtKojin.Rows(p)("部屋名") = dtKojins.Rows(0)("部屋名")
                            End If
                        End Using
                    Next

                    '　S動Dataに顎情報をコピーする
                    For Each clm As DataColumn In dtKojin.Columns
                        ' dtPrint gets the same columns as dtKojin so that ImportRow below can
                        ' copy whole rows.
                        dtPrint.Columns.Add(clm.ColumnName, clm.DataType)
                    Next

                    'クローンを利用
                    Dim dtGet As DataTable = dtKojin.Copy()

                    ' The order is reading, then building, room and resident code; this is the
                    ' order in which subOvrDataSet receives and groups the rows.
                    Dim dv As New DataView(dtGet)
                    Dim strSort As String
                    strSort = "フリガナ, 棟番号, 部屋番号, 個人情報_個人コード"
                    dv.Sort = strSort

                    ' For each resident, the slot grid is rebuilt from scratch, so marks never
                    ' carry over from the previous resident.
                    For Each dr As DataRowView In dv

                        '前月情報削除
                        Dim dic As SortedList(Of String, srtPrintMeisai) = pri_ListPrintInfo
                        ' dic refers to the same list as pri_ListPrintInfo, so Clear and Add here
                        ' change the shared field.
                        dic.Clear()

                        '個人情報、期間格納
                        For i = 0 To pri_TaishoCalendar.Rows.Count - 1
                            Dim strDate As String = pri_TaishoCalendar.Rows(i)(0).ToString
                            dic.Add(strDate, New srtPrintMeisai(pri_SisetuTimeKbn))
                        Next
                        dic = Nothing

                        ' This filter uses the facility number from the resident row, while
                        ' subOvrDataSet uses the facility number from the print conditions.
                        Dim strRead As String = fncGetReadWhere(Integer.Parse(dr.Row("施設番号")), Integer.Parse(dr.Row("個人情報_個人コード")))
                        Dim strOrder As String = "ORDER BY JR.変更日, JR.時間区分 "

                        Using dtData As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print139, "", strRead, "", strOrder)

                            For ctr As Integer = 0 To dtData.Rows.Count - 1
                                Dim row As DataRow = dtData.Rows(ctr)

                                ' Only rows with history flag "1" are applied; out-of-range rows
                                ' with processing mode 11 are skipped. The string-to-number
                                ' comparison works because Option Strict is Off.
                                If row("履歴存在フラグ").ToString = "1" Then
                                    If row("範囲外").ToString = "1" AndAlso row("個人処理区分").ToString = 11 Then
                                        Continue For
                                    End If

                                    Dim intTimeKbn As Integer = Integer.Parse(row("時間区分"))
                                    Dim intOutrange As Integer = Integer.Parse(row("範囲外"))

                                    ' A change made before the period is applied as if it happened
                                    ' at slot 1 on the first calendar date, so its effect carries
                                    ' into the period.
                                    If intOutrange = 1 Then
                                        'pri_TaishoCalendarの先頭の日付に設定
                                        subSetSyoriMain(pri_TaishoCalendar.Rows(0)(0).ToString, 1, row)
                                    Else
                                        subSetSyoriMain(row("変更日").ToString, intTimeKbn, row)
                                    End If
                                End If
                            Next

                        End Using

                        ' Uses the grid just filled; fncExistPrintTaisyo returns False when no
                        ' slot 1, 3 or 5 has a meal mark.
                        If fncExistPrintTaisyo() Then
                            dtPrint.ImportRow(dr.Row)
                        End If
                    Next

                End If

            End Using

        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' Assigning the result in Finally still returns the columns and rows built so far;
            ' after an exception the caller gets the exception instead.
            fncOvrGetDataTable = dtPrint
        End Try

    End Function

    ''画面指定時の設定の取得方法は各帳票で固有である
    ''よって 各帳票クラスでこのメソッドをオーバーライドし処理を記述する
    Protected Function fncGetReadWhere() As String
        ' Builds the filter from the stored conditions (facility, one resident only when exactly
        ' one code is given, and building and room when they are above 0).
        Dim strRead As String

        '　個人情報
        strRead = String.Format("M_個人情報.施設番号={0} ", pro_srtCdtn.srtShisetsu.intNo)
        ' A code array with length other than 1 adds no resident condition.
        If pro_srtCdtn.intKojinCode.Length = 1 Then
            strRead &= String.Format("AND M_個人情報.個人コード={0} ", pro_srtCdtn.intKojinCode(0))
        End If
        If pro_srtCdtn.intTou > 0 Then
            strRead &= String.Format("AND T_個人履歴.棟番号={0} ", pro_srtCdtn.intTou)
        End If
        If pro_srtCdtn.intRoom > 0 Then
            strRead &= String.Format("AND T_個人履歴.部屋番号={0} ", pro_srtCdtn.intRoom)
        End If

        ' Output is five tab-separated parts: the same condition twice, the start date, the end
        ' date and the resident-type clause ending in CRLF, which is the layout used for
        ' fncGetTblData here.
        strRead = String.Format("{0}" & vbTab & _
                                "{1}" & vbTab & _
                                "{2}" & vbTab & _
                                "{3}" & vbTab & _
                                "{4}", _
                                strRead, strRead, _
                                pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, _
                                String.Format("(入所者区分{0}) " & vbCrLf, ">-1"))

        Return strRead
    End Function

    ''' <summary>
    ''' The counter passed as the second argument starts at 1 for the title and the ouin item,
    ''' becomes 2 for the facility name and 3 for the period and the print date.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intCol As Integer = 0
            Dim intBlankDataSet As Integer = 0
            Dim strBodyHaniGai As String = ""

            '　期間（指定マスタ・個人）出力
            intCol = CInt(c_header_col.shisetsu)

            '　表題部設定
            subHeadItemSetTitle(c_header_col.title, intCol, "")

            '　往診先
            subHeadItemSetOuin_S(c_header_col.ouin + c_header_col.ouin_offx, intCol, 0, 0)

            ' Each step moves the next header item on by one; the print date reuses the final
            ' value 3.
            intCol += 1
            subHeadItemSetItem(c_header_col.shisetsu, intCol, pro_srtCdtn.srtShisetsu.strNm, False)

            intCol += 1
            subHeadItemSetItem(c_header_col.kikan, intCol, _
                                fncConvDateFormat(pro_DateFormat.header_date, _
                                                  pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE), False)

            '　印刷日付出力
            subHeadItemSetPrintDate(c_header_col.print_date, intCol)


        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''画面指定により表題の期間項目を見やすく組み立てなければならない
    ''それは各帳票で書式が異なる為 その組立処理を行う関数を用意した
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat, ByVal prm_DateS As String, ByVal prm_DateE As String) As String
        ' Each date must be yyyyMMdd with at least eight characters, or Substring throws. A
        ' leading zero in the month or day becomes a space, so month "03" prints as " 3" and "12"
        ' stays "12"; any other format code returns "".
        Try

            Dim strRetDate As String
            strRetDate = ""

            Select Case prm_FormatKbn
                Case pro_DateFormat.header_date
                    ' Both ends are formatted the same way and joined with " ～ ".
                    strRetDate = _
                        String.Format("{0}年{1}月{2}日 ～ {3}年{4}月{5}日", _
                                       prm_DateS.Substring(0, 4), _
                                       CStr(IIf(prm_DateS.Substring(4, 1) = "0", " ", prm_DateS.Substring(4, 1))) & prm_DateS.Substring(5, 1), _
                                       CStr(IIf(prm_DateS.Substring(6, 1) = "0", " ", prm_DateS.Substring(6, 1))) & prm_DateS.Substring(7, 1), _
                                       prm_DateE.Substring(0, 4), _
                                       CStr(IIf(prm_DateE.Substring(4, 1) = "0", " ", prm_DateE.Substring(4, 1))) & prm_DateE.Substring(5, 1), _
                                       CStr(IIf(prm_DateE.Substring(6, 1) = "0", " ", prm_DateE.Substring(6, 1))) & prm_DateE.Substring(7, 1))

            End Select

            Return strRetDate
        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    '明細行を必要数コピー・追加
    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)
        Try
            ' Adds one copied row for each line beyond the 46 template rows: for 50 lines the loop
            ' runs from 47 to 50, which is four inserts, and for 46 or fewer lines nothing is
            ' inserted.
            If prm_RowCnt > c_list.row_item_max Then
                For intRowCnt As Long = 47 To prm_RowCnt
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If

        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''画面指定時の設定の取得方法は各帳票で固有である
    ''よって 各帳票クラスでこのメソッドをオーバーライドし処理を記述する
    Protected Function fncGetReadWhere(ByVal prm_intShisetsuNo As Integer, ByVal prm_intKojinCode As Integer) As String
        ' Same five-part tab-separated layout as the parameterless overload, but limited to one
        ' facility and one resident, with no building or room filter.
        Dim strRead As String

        '　個人情報
        strRead = String.Format("M_個人情報.施設番号={0} ", prm_intShisetsuNo)
        strRead &= String.Format("AND M_個人情報.個人コード={0} ", prm_intKojinCode)

        ' The condition is repeated in the first two parts, followed by the period and the
        ' resident-type clause.
        strRead = String.Format("{0}" & vbTab & _
                                "{1}" & vbTab & _
                                "{2}" & vbTab & _
                                "{3}" & vbTab & _
                                "{4}", _
                                strRead, strRead, _
                                pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, _
                                String.Format("(入所者区分{0}) " & vbCrLf, ">-1"))

        Return strRead
    End Function

    ''' <summary>
    ''' Writes one sheet line per resident, starting at the detail start row. Consecutive rows with
    ''' the same resident code share one slot grid and one header and produce one line when the code
    ''' changes or the loop ends. This grouping relies on each resident's rows being next to each
    ''' other in prm_dt.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Dim intNyukyoKubun As Integer = 0
        Dim strNyusyoDate As String = ""
        Dim intPreviewKojinCode As Integer = -1
        Dim intPreviewTime As Integer = -1

        Dim blnImport As Boolean = False

        Dim blnSyukeiNull As Boolean = False
        Dim blnTyoseiNull As Boolean = False
        Dim blnKouseitouNull As Boolean = False

        Dim srtPrintHead As New srtPrintHead

        Dim intRangkaiwase As Integer = 0

        Try
            ''　データ分繰り返し（印刷する件数分）
            Dim intRowsCount As Integer = fncGetRowStart()

            ' intRowsCount is the next free sheet row; subOutputData advances it through its ByRef
            ' parameter.
            For intPrintDataCount As Integer = 1 To prm_dt.Rows.Count
                Dim drPrintData As DataRow = prm_dt.Rows(intPrintDataCount - 1)
                Dim intKojinCode As Integer = Integer.Parse(drPrintData("個人情報_個人コード"))

                Dim intProcessingMode As Integer = Integer.Parse(drPrintData("個人処理区分"))
                Dim intKyusyoku As Integer = Integer.Parse(If(CBool(drPrintData("給食フラグ")), 1, 0))

                ' A change of resident code first writes the finished resident; the very first row
                ' skips this because the previous code is still -1.
                If intPreviewKojinCode <> intKojinCode Then
                    If intPreviewKojinCode <> -1 Then
                        blnImport = fncExistPrintTaisyo()

                        If blnImport Then

                            ' Beyond row 52 the template has no rows left, so a copy of the
                            ' previous row is inserted, its copied values are cleared, and the
                            ' borders are redrawn: thin under the previous row and medium under
                            ' the new last row.
                            If intRowsCount > c_list.row_max Then

                                subRowInsertCopied(intRowsCount - 1, intRowsCount)

                                subDataClear(c_list_col.name, intRowsCount, c_list_col.kei_yoru_hikasan, intRowsCount)
                                subSetLineBottom(c_list_col.name, c_list_col.kei_yoru_hikasan, intRowsCount - 1, BorderStyle.Thin)
                                subSetLineBottom(c_list_col.name, c_list_col.kei_yoru_hikasan, intRowsCount, BorderStyle.Medium)
                            End If

                            ' The line is written only when the grid still holds a counted meal,
                            ' so a resident without one takes no row.
                            subOutputData(srtPrintHead, intRowsCount)

                        End If
                        ' Resetting to -1 makes the block below start a new header and an empty
                        ' grid for the current row.
                        intPreviewKojinCode = -1
                        intPreviewTime = -1
                        srtPrintHead = Nothing
                    End If

                End If


                ' A new grid is built only at the start of a resident; later rows with the same
                ' code keep adding marks to the same grid.
                If intPreviewKojinCode = -1 Then

                    srtPrintHead = fncCreatePrintHeader(drPrintData)

                    Dim dic As SortedList(Of String, srtPrintMeisai) = pri_ListPrintInfo
                    dic.Clear()

                    '個人情報、期間格納
                    For i = 0 To pri_TaishoCalendar.Rows.Count - 1
                        Dim strDate As String = pri_TaishoCalendar.Rows(i)(0).ToString
                        dic.Add(strDate, New srtPrintMeisai(pri_SisetuTimeKbn))
                    Next
                    dic = Nothing

                End If

                ' The history query is run again here, so the marks come from the database and not
                ' from the filtering done in fncOvrGetDataTable.
                Dim strRead As String = fncGetReadWhere(pro_srtCdtn.srtShisetsu.intNo, intKojinCode)
                Dim strOrder As String = "ORDER BY JR.変更日, JR.時間区分 "

                Using dtData As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print139, "", strRead, "", strOrder)

                    For i As Integer = 0 To dtData.Rows.Count - 1
                        Dim row As DataRow = dtData.Rows(i)

                        ' Same skip and out-of-range rules as in fncOvrGetDataTable, so both
                        ' methods reach the same grid for a resident.
                        If row("履歴存在フラグ").ToString = "1" Then
                            If row("範囲外").ToString = "1" AndAlso row("個人処理区分").ToString = 11 Then
                                Continue For
                            End If

                            Dim intTimeKbn As Integer = Integer.Parse(row("時間区分"))
                            Dim intOutrange As Integer = Integer.Parse(row("範囲外"))

                            If intOutrange = 1 Then
                                'pri_TaishoCalendarの先頭の日付に設定
                                subSetSyoriMain(pri_TaishoCalendar.Rows(0)(0).ToString, 1, row)
                            Else
                                subSetSyoriMain(row("変更日").ToString, intTimeKbn, row)
                            End If
                        End If
                    Next

                End Using


                ' intPreviewTime is set but not read in this method.
                intPreviewKojinCode = intKojinCode
                intPreviewTime = intProcessingMode

                ' If the progress bar step returns False, the method returns at once; the last
                ' resident is not written and the page lines are not drawn.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next

            ' Writes the last resident, which no later code change can trigger.
            If intPreviewKojinCode <> -1 Then


                blnImport = fncExistPrintTaisyo()

                If blnImport Then

                    If intRowsCount > c_list.row_max Then

                        subRowInsertCopied(intRowsCount - 1, intRowsCount)

                        subDataClear(c_list_col.name, intRowsCount, c_list_col.kei_yoru_hikasan, intRowsCount)
                        subSetLineBottom(c_list_col.name, c_list_col.kei_yoru_hikasan, intRowsCount - 1, BorderStyle.Thin)
                        subSetLineBottom(c_list_col.name, c_list_col.kei_yoru_hikasan, intRowsCount, BorderStyle.Medium)

                    End If

                    subOutputData(srtPrintHead, intRowsCount)
                End If

            End If

            ' Offset of the last written line from the start row: with start row 7 and three lines
            ' written, intRowsCount is 10, so the value is 2.
            Dim intTotalRowCount As Integer = intRowsCount - 1 - fncGetRowStart()
            Dim intChkPage As Integer = intTotalRowCount \ c_list.row_item_max
            Dim intChkPages As Integer = intTotalRowCount Mod c_list.row_item_max

            ' When the offset is an exact multiple of 46 (for example 46 after 47 lines), one less
            ' is passed; otherwise the offset is passed as is.
            If intChkPages > 0 Then
                subNewPageLine(CInt(c_list_col.kasan), CInt(c_list.col_max), CInt(c_list.row_item_max), intTotalRowCount, 0, False)
            Else
                subNewPageLine(CInt(c_list_col.kasan), CInt(c_list.col_max), CInt(c_list.row_item_max), intTotalRowCount - 1, 0, False)
            End If


        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Applies one history row to pri_ListPrintInfo at the given date and starting slot. Meal,
    ''' addition and selection marks come from the processing mode, and the first qualifying slot is
    ''' filled. Modes 2 to 19 then fill the rest of that day and every later date in the range, so
    ''' each later row, arriving in change-date order, replaces what earlier rows set from its own
    ''' date onward.
    ''' </summary>
    Protected Sub subSetSyoriMain(ByVal prm_strDate As String, _
                                   ByVal prm_intTime As Integer, _
                                   ByVal prm_dtRow As DataRow)
        Try

            Dim intProcessingMode As Integer = Integer.Parse(prm_dtRow("個人処理区分"))

            ' The first two characters of the process name become the slot label; a shorter name
            ' throws.
            Dim strShortName As String = prm_dtRow("処理名").ToString.Substring(0, 2)

            Dim intTaiinKeishoku As Integer = Integer.Parse(prm_dtRow("治療食"))

            Dim strKasan As String = ""
            Dim strShokuji As String = ""
            Dim strSentaku As String = ""

            Dim srtMeisai As srtPrintMeisai
            Dim srtMeisaiTime As srtPrintMeisaiTime

            ' Modes 11, 12 and 31 to 33 leave the meal mark empty; every other mode marks "*",
            ' which fncExistPrintTaisyo and subOutputData count.
            Select Case intProcessingMode
                Case 11, 12, 31 To 33
                    strShokuji = ""
                Case Else
                    strShokuji = "*"
            End Select
            ' The addition mark is set only when 治療食 is 1 and the mode also sets a meal mark, so
            ' an addition count can never exceed the meal count.
            If intTaiinKeishoku = 1 Then
                Select Case intProcessingMode
                    Case 11, 12, 31 To 33
                        strKasan = ""
                    Case Else
                        strKasan = "*"
                End Select
            End If
            ' Only modes 20 to 24 set the selection mark.
            Select Case intProcessingMode

                '　マスタ（宿）～ マスタ（加）
                Case 20 To 24
                    strSentaku = "*"
            End Select

            Dim strReadKyusyokuBi As String = prm_dtRow("給食曜日").ToString
            Dim strReadKyusyokuTime As String = prm_dtRow("給食時間").ToString

            Dim htReadKyusyokuTime As New Hashtable
            Dim htReadKyusyokuBi As New Hashtable

            Dim intjikan As Integer = 0
            Dim clsCalendarPosi As clsDate.srtCalendarPosition

            Dim intDayofweek As Integer = 0

            '就寝処理は時間区分、給食の値は0  
            If intProcessingMode = 11 Then
                ' Mode 11 turns all weekday and slot flags on, so its first slot always qualifies.
                strReadKyusyokuBi = "1111111"
                strReadKyusyokuTime = "1111111"
            End If

            ' Weekday flags are keyed 0 to 6 by position in the 給食曜日 string; each character must
            ' be a digit and the string must be at least seven long.
            For p As Integer = 0 To 6
                htReadKyusyokuBi.Add(p, Integer.Parse(strReadKyusyokuBi.Substring(p, 1)) <> 0)
            Next
            ' Slot flags are keyed 1 to 7 to match the slot numbers in srtPrintMeisai.
            For p As Integer = 0 To 6
                htReadKyusyokuTime.Add(p + 1, Integer.Parse(strReadKyusyokuTime.Substring(p, 1)) <> 0)
            Next

            ' prm_strDate must be one of the calendar keys, or the lookup throws.
            srtMeisai = pri_ListPrintInfo(prm_strDate)
            ' The weekday index from getWeekday is looked up in htReadKyusyokuBi, whose keys are 0
            ' to 6.
            intDayofweek = clsCalendarPosi.getWeekday(CDate(pro_clsDate.fncSetYmdSlash(prm_strDate, True)))

            '開始時間区分設定
            'Timeループ
            For intjikan = prm_intTime To 7
                ' And binds tighter than OrElse, so a mode of 20 or above always takes the
                ' starting slot, while other modes need both the slot flag and the weekday flag.
                If intProcessingMode >= 20 OrElse htReadKyusyokuTime(intjikan) = True And htReadKyusyokuBi(intDayofweek) = True Then
                    '値がTrue（朝昼夜）の場合
                    srtMeisaiTime = srtMeisai.strTimeKubun(intjikan)
                    srtMeisaiTime.strSyori = strShortName
                    srtMeisaiTime.strShokuji = strShokuji
                    srtMeisaiTime.strKasan = strKasan
                    srtMeisaiTime.strSentaku = strSentaku
                    Exit For
                End If
            Next

            ' Stores the slot back under the final counter value, which is the matched slot when
            ' the loop exited early.
            srtMeisai.strTimeKubun(intjikan) = srtMeisaiTime
            pri_ListPrintInfo(prm_strDate) = srtMeisai

            '次の日にかかる場合処理
            If intProcessingMode > 1 AndAlso intProcessingMode < 20 Then
                ' In modes 2 to 19 only 11 and 12 fall in this list, and they carry an empty label
                ' forward; the other modes carry "→".
                Select Case intProcessingMode
                    Case 11, 12, 31 To 33
                        strShortName = ""
                    Case Else
                        strShortName = "→"
                End Select

                ' Later slots on the same day are cleared except for the selection mark, then
                ' refilled where the slot flag is on. The weekday flag is not checked for this
                ' day.
                For i As Integer = intjikan + 1 To 7
                    srtMeisaiTime = srtMeisai.strTimeKubun(i)
                    srtMeisaiTime.strSyori = ""
                    srtMeisaiTime.strShokuji = ""
                    srtMeisaiTime.strKasan = ""
                    srtMeisai.strTimeKubun(i) = srtMeisaiTime
                    ' Under Option Strict Off the Hashtable value is read as Object, and CBool
                    ' turns it back into a Boolean.
                    If CBool(htReadKyusyokuTime(i)) = True Then
                        srtMeisaiTime = srtMeisai.strTimeKubun(i)
                        srtMeisaiTime.strSyori = strShortName
                        srtMeisaiTime.strShokuji = strShokuji
                        srtMeisaiTime.strKasan = strKasan
                        srtMeisai.strTimeKubun(i) = srtMeisaiTime
                    End If

                Next
                pri_ListPrintInfo(prm_strDate) = srtMeisai

                ' 一覧設定格納
                Dim clsKasanCheck As New clsDate.srtCalendarPosition

                Dim intWeekDay As Integer = 0

                ' Works on each date after prm_strDate: all seven slots are cleared, then refilled
                ' where both that date's weekday flag and the slot flag are on. The dates are
                ' compared as strings, which gives calendar order only while every key has the
                ' same fixed-width digit format.
                For Each de As KeyValuePair(Of String, srtPrintMeisai) In pri_ListPrintInfo
                    With de
                        If .Key > prm_strDate Then
                            Dim Cns As srtPrintMeisai

                            For i As Integer = 1 To 7
                                ' Cns is a copy of the date's value, but it shares the slot list
                                ' with the stored entry, so writing through Cns changes
                                ' pri_ListPrintInfo directly.
                                Cns = .Value
                                srtMeisaiTime = Cns.strTimeKubun(i)
                                srtMeisaiTime.strSyori = ""
                                srtMeisaiTime.strShokuji = ""
                                srtMeisaiTime.strKasan = ""
                                Cns = .Value
                                Cns.strTimeKubun(i) = srtMeisaiTime
                            Next

                            intWeekDay = clsKasanCheck.getWeekday(CDate(pro_clsDate.fncSetYmdSlash(.Key, True)))
                            If CBool(htReadKyusyokuBi(intWeekDay)) = True Then
                                For j As Integer = 1 To 7
                                    If CBool(htReadKyusyokuTime(j)) = True Then
                                        Cns = .Value
                                        srtMeisaiTime = Cns.strTimeKubun(j)
                                        srtMeisaiTime.strSyori = strShortName
                                        srtMeisaiTime.strShokuji = strShokuji
                                        srtMeisaiTime.strKasan = strKasan
                                        Cns = .Value
                                        Cns.strTimeKubun(j) = srtMeisaiTime
                                    End If

                                Next
                            End If

                        End If
                    End With
                Next
            End If

        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Only the fields that subOutputData prints are filled; the counters start at 0.
    ''' </summary>
    Protected Function fncCreatePrintHeader(ByVal prm_dtRow As DataRow) As srtPrintHead

        Dim srtPrintHead As New srtPrintHead

        Try
            srtPrintHead.intKojinCode = Integer.Parse(prm_dtRow("個人情報_個人コード"))
            srtPrintHead.strId = prm_dtRow("個人情報_個人ID").ToString()
            srtPrintHead.strSimei = prm_dtRow("氏名").ToString()
            srtPrintHead.strToumei = prm_dtRow("棟名").ToString()
            srtPrintHead.strHeyamei = prm_dtRow("部屋名").ToString()
            srtPrintHead.intKasan = 0
            srtPrintHead.intHikasan = 0
            srtPrintHead.intGoukei = 0
            srtPrintHead.intSelCnt = 0

            Return srtPrintHead

        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' Returns True as soon as any date has a meal mark in slot 1, 3 or 5; an empty grid returns
    ''' False.
    ''' </summary>
    Protected Function fncExistPrintTaisyo() As Boolean

        Dim blnExist As Boolean = False

        Try
            Dim dic As SortedList(Of String, srtPrintMeisai) = pri_ListPrintInfo

            For Each de As KeyValuePair(Of String, srtPrintMeisai) In dic
                With de.Value

                    For Each dr As KeyValuePair(Of Integer, srtPrintMeisaiTime) In .strTimeKubun
                        Select Case dr.Key
                            ' Other slots are ignored, so marks placed only in slots 2, 4, 6 or 7
                            ' never make a resident print.
                            Case 1, 3, 5
                                With dr.Value

                                    If .strShokuji <> "" Then
                                        blnExist = True
                                    End If

                                End With
                        End Select

                        If blnExist Then
                            Exit For
                        End If
                    Next

                End With
                If blnExist = True Then
                    Exit For
                End If
            Next

            Return blnExist
        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Writes one line at prm_intRowCnt and moves the row on by one. Meal marks and addition marks
    ''' are counted over all dates in slots 1, 3 and 5. For example, 30 dates with meals in all
    ''' three slots and additions in 10 of them per slot give 90, 30 and 60 in columns 5 to 7; 30
    ''' each in 8 to 10; 10 each in 11 to 13; and 20 each in 14 to 16.
    ''' </summary>
    Protected Sub subOutputData(ByVal prm_PrintHead As srtPrintHead, ByRef prm_intRowCnt As Integer)

        Dim intCol As Integer = 0
        Dim intRow As Integer = 0

        Dim intSelCnt As Integer = 0

        Dim strSelect As String = ""

        Dim i_Break_Chk1 As Integer = 0
        Dim i_Break_Chk2 As Integer = 0
        Dim i_Break_Chk3 As Integer = 0

        Dim i_Asa_Chk As Integer = 0
        Dim i_Hiru_Chk As Integer = 0
        Dim i_Yoru_Chk As Integer = 0


        Dim i_Kasan_Asa_Chk As Integer = 0
        Dim i_Kasan_Hiru_Chk As Integer = 0
        Dim i_Kasan_Yoru_Chk As Integer = 0

        Dim int_Break_Check As Integer = 0


        ' Works on a local copy of the row; the Finally block returns it through the ByRef
        ' parameter.
        intRow = prm_intRowCnt

        Try
            intCol = 1
            subDataItemSet(intCol, intRow, prm_PrintHead.strSimei, False, xlColor.ColorAuto, xlColor.ColorAuto)

            'ID 個人id
            intCol = 2
            subDataItemSet(intCol, intRow, prm_PrintHead.strId, False, xlColor.ColorAuto, xlColor.ColorAuto)

            '棟 部屋番号
            intCol = 3
            subDataItemSet(intCol, intRow, prm_PrintHead.strToumei, False, xlColor.ColorAuto, xlColor.ColorAuto)

            intCol = 4
            subDataItemSet(intCol, intRow, prm_PrintHead.strHeyamei, False, xlColor.ColorAuto, xlColor.ColorAuto)

            '上記情報を書き込む
            For Each row As KeyValuePair(Of String, srtPrintMeisai) In pri_ListPrintInfo
                With row.Value

                    ' Slot 1 feeds columns 8, 11 and 14; slot 3 feeds 9, 12 and 15; slot 5 feeds
                    ' 10, 13 and 16. Each one also adds to the totals in columns 5 to 7.
                    For Each time As KeyValuePair(Of Integer, srtPrintMeisaiTime) In .strTimeKubun
                        Select Case time.Key
                            Case 1, 3, 5
                                With time.Value
                                    If .strShokuji <> "" Then
                                        i_Break_Chk1 += 1
                                    End If
                                End With
                                With time.Value
                                    If .strKasan <> "" Then
                                        i_Break_Chk2 += 1
                                    End If
                                End With

                                '選択数
                                With time.Value
                                    If .strSentaku <> "" Then
                                        i_Break_Chk3 += 1
                                    End If
                                End With

                                If time.Key = 1 Then
                                    With time.Value
                                        If .strShokuji <> "" Then
                                            i_Asa_Chk += 1
                                        End If
                                    End With
                                    With time.Value
                                        If .strKasan <> "" Then
                                            i_Kasan_Asa_Chk += 1
                                        End If
                                    End With
                                End If

                                If time.Key = 3 Then
                                    With time.Value
                                        If .strShokuji <> "" Then
                                            i_Hiru_Chk += 1
                                        End If
                                    End With
                                    With time.Value
                                        If .strKasan <> "" Then
                                            i_Kasan_Hiru_Chk += 1
                                        End If
                                    End With
                                End If

                                If time.Key = 5 Then
                                    With time.Value
                                        If .strShokuji <> "" Then
                                            i_Yoru_Chk += 1
                                        End If
                                    End With
                                    With time.Value
                                        If .strKasan <> "" Then
                                            i_Kasan_Yoru_Chk += 1
                                        End If
                                    End With
                                End If
                        End Select
                    Next

                End With
            Next


            ' A count of 0 is not written, so that cell keeps whatever the template holds.
            If i_Break_Chk1 > 0 Then
                intCol = 5
                subDataItemSet(intCol, intRow, i_Break_Chk1, xlColor.ColorAuto)
            End If

            If i_Break_Chk2 > 0 Then
                intCol = 6
                subDataItemSet(intCol, intRow, i_Break_Chk2, xlColor.ColorAuto)
            End If

            ' Meals without an addition mark; this can't go below 0 because an addition mark is
            ' only ever set together with a meal mark.
            int_Break_Check = i_Break_Chk1 - i_Break_Chk2
            If int_Break_Check > 0 Then
                intCol = 7
                subDataItemSet(intCol, intRow, i_Break_Chk1 - i_Break_Chk2, xlColor.ColorAuto)
            End If

            int_Break_Check = i_Asa_Chk
            If int_Break_Check > 0 Then
                intCol = 8
                subDataItemSet(intCol, intRow, int_Break_Check, xlColor.ColorAuto)
            End If

            int_Break_Check = i_Hiru_Chk
            If int_Break_Check > 0 Then
                intCol = 9
                subDataItemSet(intCol, intRow, int_Break_Check, xlColor.ColorAuto)
            End If

            int_Break_Check = i_Yoru_Chk
            If int_Break_Check > 0 Then
                intCol = 10
                subDataItemSet(intCol, intRow, int_Break_Check, xlColor.ColorAuto)
            End If

            If i_Kasan_Asa_Chk > 0 Then
                intCol = 11
                subDataItemSet(intCol, intRow, i_Kasan_Asa_Chk, xlColor.ColorAuto)
            End If

            If i_Kasan_Hiru_Chk > 0 Then
                intCol = 12
                subDataItemSet(intCol, intRow, i_Kasan_Hiru_Chk, xlColor.ColorAuto)
            End If

            If i_Kasan_Yoru_Chk > 0 Then
                intCol = 13
                subDataItemSet(intCol, intRow, i_Kasan_Yoru_Chk, xlColor.ColorAuto)
            End If

            ' Per-slot meals without an addition mark, for the same reason never negative.
            int_Break_Check = i_Asa_Chk - i_Kasan_Asa_Chk
            If int_Break_Check > 0 Then
                intCol = 14
                subDataItemSet(intCol, intRow, int_Break_Check, xlColor.ColorAuto)
            End If

            int_Break_Check = i_Hiru_Chk - i_Kasan_Hiru_Chk
            If int_Break_Check > 0 Then
                intCol = 15
                subDataItemSet(intCol, intRow, int_Break_Check, xlColor.ColorAuto)
            End If

            int_Break_Check = i_Yoru_Chk - i_Kasan_Yoru_Chk
            If int_Break_Check > 0 Then
                intCol = 16
                subDataItemSet(intCol, intRow, int_Break_Check, xlColor.ColorAuto)
            End If

            ' After a normal run the caller's row counter moves on to the next line.
            intRow += 1

        Catch exT As clsShard.ThrowException
            exT.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex As Exception
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            ' Also runs after an exception, but the increment is reached only when every cell was
            ' written.
            prm_intRowCnt = intRow
        End Try

    End Sub

#End Region

End Class
