' Fills a monthly menu sheet in two column layouts that share one fill routine.
' clsHPrintGekkanKon_1_1 writes to the sheet "おやつあり" with four meal slots. clsHPrintGekkanKon_1_2
' keeps its header and data methods but writes to "おやつなし" with three slots. Each constructor
' stores column positions and a time-kbn-to-slot map in protected fields, and subOvrDataSet reads
' only those fields, so the subclass changes the layout by overwriting them after the base
' constructor has run. The fill groups the rows into one block per menu date and one column band
' per time kbn, writing dish names, per-meal nutrition and a per-day total: seven days down the
' left half, seven down the right, then a new page.
Option Strict On
Option Explicit On

Imports ComCalLib.clsShard

Public Class clsHPrintGekkanKon_1_1
    Inherits clsHPrintGekkanKon

#Region "定数定義"

    ''' <summary>
    ''' シート名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const pri_conSheet As String = "おやつあり"

    ''' <summary>ヘッダ項目インデックス</summary>
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' subOvrHeadItemSet puts title and ouin on header row 1, facility on row 2 and the rest on
        ''' row 3. Members that share a value (shisetsu and konYM are both 1, title and sel both 15)
        ''' therefore sit on different rows and do not collide.
        ''' </summary>
        title = 15
        shisetsu = 1
        konYM = 1
        shokushu = 6
        sel = 15
        print_date = 56
        ouin = 43
        ''' <summary>
        ''' Passed with the ouin column as the third argument of subHeadItemSetOuin; the _1_2 layout
        ''' sets it to 0.
        ''' </summary>
        ouin_offx = 5
    End Enum

    ''' <summary>一覧関連</summary>
    Private Enum c_list As Integer
        row_start_header = 1
        ''' <summary>
        ''' First sheet row of the day blocks. fncOvrInitBefore hands it to subSetRowStart, and
        ''' subOvrDataSet adds kon_row_span per day to fncGetRowStart().
        ''' </summary>
        row_start_item = 6

        ''' <summary>
        ''' Days per half page. After seven dates the fill moves from the left half to the right
        ''' half, and after seven more it starts a new page, which gives fourteen dates per page.
        ''' </summary>
        meisai_max = 7

        ''' <summary>
        ''' Rows given to the dish names of one meal; that meal's nutrition values start this many
        ''' rows below the block's top row.
        ''' </summary>
        ryo_row_span = 6
        eiyo_row_span = 3
        ''' <summary>
        ''' Height of one day block. Block k (counting from 0) on a half starts at fncGetRowStart()
        ''' + 9 * k, so the third day starts at +18.
        ''' </summary>
        kon_row_span = 9
    End Enum

    ''' <summary>一覧項目インデックス</summary>
    Private Enum c_list_col As Integer
        day = 1
        ''' <summary>
        ''' Column of the first meal slot. Slot n starts at 2 + (n - 1) * timekbn_span, so slots 1
        ''' to 4 start at 2, 8, 14 and 20.
        ''' </summary>
        ryo = 2

        ''' <summary>
        ''' Column of the day total, placed just after slot 4, which covers columns 20 to 25.
        ''' </summary>
        eiyo_avr = 26

        timekbn_span = 6

        eiyo_span = 3

        ''' <summary>
        ''' Offset added to every column when filling the right half, so the right half's day label
        ''' goes in column 1 + 28 = 29.
        ''' </summary>
        col_left_last = 28
    End Enum

#End Region

#Region "変数定義"

    ''' <summary>栄養価合計</summary>
    Private pri_dblEiyokaNetuTtl() As Double

    ''' <summary><para>ヘッダ項目インデックス</para>
    ''' <para>※frm_header_actionのインデックスに合わせること</para></summary>
    Protected pro_intCol_title As Integer
    Protected pro_intCol_shisetsu As Integer
    Protected pro_intCol_konYM As Integer
    Protected pro_intCol_shokushu As Integer
    Protected pro_intCol_sel As Integer
    Protected pro_intCol_print_date As Integer
    Protected pro_intCol_ouin As Integer
    Protected pro_intCol_ouin_offx As Integer

    ''' <summary>一覧関連</summary>
    Protected pro_lstColIdx As New Hashtable

    ''' <summary>一覧項目インデックス</summary>
    Protected pro_intCol_eiyo_avr As Integer

    Protected pro_intCol_left_last As Integer

#End Region

#Region "事前チェック"

#End Region

#Region "実行"

#Region "初期処理"

    ''' <summary>コンストラクタ</summary>
    ''' <param name="prm_form">[IN]Form呼び出し元</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The base constructor runs first. Every field assigned below replaces what was there
        ' before, and the _1_2 constructor in turn replaces these values.
        MyBase.New(prm_form)

        pro_strSheetNm = pri_conSheet

        pro_intCol_title = CInt(c_header_col.title)
        pro_intCol_shisetsu = CInt(c_header_col.shisetsu)
        pro_intCol_konYM = CInt(c_header_col.konYM)
        pro_intCol_shokushu = CInt(c_header_col.shokushu)
        pro_intCol_sel = CInt(c_header_col.sel)
        pro_intCol_print_date = CInt(c_header_col.print_date)
        pro_intCol_ouin = CInt(c_header_col.ouin)
        pro_intCol_ouin_offx = CInt(c_header_col.ouin_offx)

        pro_intCol_eiyo_avr = CInt(c_list_col.eiyo_avr)

        pro_intCol_left_last = CInt(c_list_col.col_left_last)

        'インデックス設定
        pro_lstColIdx.Clear()

        ' Maps a time kbn to its meal slot, 1 to 4. Keys are boxed Integer, so lookups must also
        ' pass an Integer. oyatu shares the fourth (snack) slot with saji.
        pro_lstColIdx.Add(Integer.Parse(CStr(clsEnum.e_jikan_kbn.asa)), 1)
        pro_lstColIdx.Add(Integer.Parse(CStr(clsEnum.e_jikan_kbn.hiru)), 2)
        pro_lstColIdx.Add(Integer.Parse(CStr(clsEnum.e_jikan_kbn.yakan)), 3)
        pro_lstColIdx.Add(Integer.Parse(CStr(clsEnum.e_jikan_kbn.saji)), 4)
        pro_lstColIdx.Add(Integer.Parse(CStr(clsEnum.e_jikan_kbn.oyatu)), 4)
    End Sub

    ''' <summary>
    ''' <para>初期処理</para>
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Sets the first item row before any data is written, because subOvrDataSet derives every
        ' block row from fncGetRowStart().
        Try

            '一覧開始行設定
            subSetRowStart(CInt(c_list.row_start_item))

            Return True

        Catch exThrow As clsShard.ThrowException
            ' An existing ThrowException only gets this class and method added to its route and is
            ' rethrown; any other exception is wrapped in a new ThrowException. Every method here
            ' follows this pattern.
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

#Region "帳票取得時に必要な条件設定処理"

    ''' <summary>
    ''' <para>食数取得時の食種取得用の時間区分プロパティを設定する</para>
    ''' </summary>
    ''' <returns>対象時間区分</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetTimeKbn() As Integer()

        ' These are the time kbns fetched. Each must also be a key in pro_lstColIdx, because
        ' subOvrDataSet looks up the slot of every row's time kbn there.
        Try

            ' oyatu prints in the snack slot with saji.
            Dim ary() As Integer = {CInt(clsEnum.e_jikan_kbn.asa) _
                                    , CInt(clsEnum.e_jikan_kbn.oyatu) _
                                    , CInt(clsEnum.e_jikan_kbn.hiru) _
                                    , CInt(clsEnum.e_jikan_kbn.yakan) _
                                    , CInt(clsEnum.e_jikan_kbn.saji)}

            Return ary

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

#End Region

#End Region

#Region "ヘッダ項目設定"

    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intRowCnt As Integer = 0

            ' Header rows are fixed offsets from row_start_header: +0 for title and ouin, +1 for
            ' facility, +2 for print date, menu month, shokushu and eda.
            intRowCnt = CInt(c_list.row_start_header)

            'タイトル
            subHeadItemSetTitle(pro_intCol_title, intRowCnt)

            '往信
            subHeadItemSetOuin(pro_intCol_ouin, intRowCnt, pro_intCol_ouin_offx)

            intRowCnt = CInt(c_list.row_start_header) + 1

            '施設名
            subHeadItemSetItem(pro_intCol_shisetsu, intRowCnt, pro_srtCdtn.srtShisetsu.strNm)

            intRowCnt = CInt(c_list.row_start_header) + 2

            '印刷日時
            subHeadItemSetPrintDate(pro_intCol_print_date, intRowCnt)

            '献立年月
            subHeadItemSetItem(pro_intCol_konYM, intRowCnt, pro_clsDate.fncGetYmdJp(pro_srtCdtn.strDate, True, True))

            '食種
            subHeadItemSetItem(pro_intCol_shokushu, intRowCnt, pro_srtCdtn.srtShokushu.strNm)

            '枝番
            subHeadItemSetItem(pro_intCol_sel, intRowCnt, pro_srtCdtn.srtEda.strNm)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

#End Region

#Region "データアイテム設定"
    ''' <summary>データアイテム設定</summary>
    ''' <param name="prm_dt">[IN]帳票出力対象データ</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        ' Rows must arrive sorted by menu date and then by time kbn. A new group starts whenever
        ' either value differs from the previous row, so a date that appears again later opens a
        ' second day block. Each group's dish names are buffered in strRyoNm and written only when
        ' the next group starts or after the loop ends.
        Try

            Dim intColStart As Integer

            Dim strKonDate As String = ""
            ' The empty date and -1 make the first row always open a new group and a new date,
            ' while the flush branches are skipped.
            Dim intTimeKbn As Integer = -1

            Dim intEiyoCol As Integer = 0

            ' True while filling the left half. When it is False, every column computed below gets
            ' pro_intCol_left_last added.
            Dim blnLeft As Boolean = True

            Dim intMeisaiRow As Integer = 0
            ' Counts the time-kbn groups of the current date; the count is passed to
            ' subSetEiyoSumData.
            Dim intKonCnt As Integer = 0

            Dim dr As DataRow

            Dim strTempKonDate As String
            Dim intTempTimeKbn As Integer

            Dim i As Integer

            Dim strRyoNm() As String = {}
            Dim intRyoRowCnt As Integer

            For i = 0 To prm_dt.Rows.Count - 1

                dr = prm_dt.Rows(i)

                strTempKonDate = dr.Item("献立日").ToString
                intTempTimeKbn = Integer.Parse(CStr(dr.Item("時間区分")))

                If strTempKonDate <> strKonDate Or intTempTimeKbn <> intTimeKbn Then

                    ' Flushes the finished group. Its names go into its column band from the
                    ' block's top row, and subSetEiyoData writes its nutrition and adds it to the
                    ' day total. This must happen before the day total below is printed.
                    If strKonDate <> "" Then
                        Call subDataItemSetRyoNm(intColStart, pro_intRowCnt, strRyoNm, CInt(c_list.ryo_row_span))

                        Call subSetEiyoData(strKonDate, intTimeKbn, pro_intRowCnt, intColStart)

                    End If

                    ' ReDim without Preserve empties the name buffer down to one slot for the new
                    ' group.
                    intRyoRowCnt = 0
                    ReDim strRyoNm(intRyoRowCnt)

                    If strTempKonDate <> strKonDate Then

                        If strKonDate <> "" Then

                            ' Writes the previous date's total while pro_intRowCnt and blnLeft
                            ' still describe that date's block, which is why this runs before both
                            ' change below.
                            intEiyoCol = pro_intCol_eiyo_avr

                            If Not blnLeft Then
                                intEiyoCol += pro_intCol_left_last
                            End If

                            Call subSetEiyoSumData(intKonCnt, pro_intRowCnt, intEiyoCol)

                        End If

                        ' The eighth date finds intMeisaiRow at 7 on the left half, so it moves to
                        ' the right half at block 0. The fifteenth date finds 7 on the right half,
                        ' so a new page is started and the fill returns to the left.
                        If intMeisaiRow >= CInt(c_list.meisai_max) Then
                            If Not blnLeft Then
                                Call subNewPage(pro_strSheetNm)
                            End If

                            blnLeft = Not blnLeft

                            intMeisaiRow = 0
                        End If

                        intKonCnt = 0

                        ' ReDim resets the day totals to zero for the new date. When
                        ' pro_intEiyoMax is 0 the array is left alone, and the summing loops,
                        ' which run to pro_intEiyoMax - 1, add nothing.
                        If pro_intEiyoMax > 0 Then
                            ReDim pri_dblEiyokaNetuTtl(pro_intEiyoMax - 1)
                        End If

                        pro_intRowCnt = fncGetRowStart() + intMeisaiRow * CInt(c_list.kon_row_span)

                        ' Characters 6 and 7 of the menu date are taken as the day, and
                        ' Integer.Parse drops a leading zero, so "05" prints as "5". The menu date
                        ' must therefore be at least eight characters long.
                        Dim strDay As String = CStr(Integer.Parse(strTempKonDate.Substring(6, 2)))

                        Dim dtDate As Date = pro_clsDate.fncCnvDateTime(strTempKonDate)

                        Dim strYoubi As String = pro_clsDate.fncGetYoubiName(dtDate, clsEnum.e_week_fmt.str1)

                        ' The weekday name from fncGetYoubiName is added in parentheses after a
                        ' line feed, under the day number.
                        strDay += vbLf & "(" & strYoubi & ")"

                        ' The day label always goes in column 1, or in column 29 on the right
                        ' half.
                        intEiyoCol = 1

                        If Not blnLeft Then
                            intEiyoCol += pro_intCol_left_last
                        End If

                        Call subDataItemSet(intEiyoCol, pro_intRowCnt, strDay)

                        intMeisaiRow += 1

                    End If

                    ' hiru maps to slot 2, so its band starts at 2 + 1 * 6 = 8, or 36 on the right
                    ' half; saji and oyatu both land on 20.
                    intColStart = (CInt(c_list_col.ryo) _
                                    + (Integer.Parse(CStr(pro_lstColIdx.Item(intTempTimeKbn))) - 1) * CInt(c_list_col.timekbn_span))

                    If Not blnLeft Then
                        intColStart += pro_intCol_left_last
                    End If

                    intKonCnt += 1

                End If

                '配列を拡張する。
                ReDim Preserve strRyoNm(intRyoRowCnt)

                ' ReDim Preserve above grows the buffer by one per row and keeps the earlier
                ' names. The first row of a group reuses the single slot left by the reset.
                strRyoNm(intRyoRowCnt) = dr.Item("料理名").ToString

                intRyoRowCnt += 1

                strKonDate = strTempKonDate
                intTimeKbn = intTempTimeKbn

                ' If fncPrgrsBarCountUp returns False, the routine returns at once, so the
                ' buffered group and the current day's total are not written.
                If Not fncPrgrsBarCountUp() Then
                    Return
                End If

            Next i

            ' Flushes the last group and the last date's total, which the loop writes only when a
            ' following row differs. An empty table skips this because strKonDate stays empty.
            If strKonDate <> "" Then
                Call subDataItemSetRyoNm(intColStart, pro_intRowCnt, strRyoNm, CInt(c_list.ryo_row_span))
                Call subSetEiyoData(strKonDate, intTimeKbn, pro_intRowCnt, intColStart)

                intEiyoCol = pro_intCol_eiyo_avr

                If Not blnLeft Then
                    intEiyoCol += pro_intCol_left_last
                End If

                Call subSetEiyoSumData(intKonCnt, pro_intRowCnt, intEiyoCol)

            End If

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub subSetEiyoData(ByVal prm_strDate As String _
                            , ByVal prm_intTimeKbn As Integer _
                            , ByVal prm_intRowStart As Integer _
                            , ByVal prm_intColStart As Integer)

        Try

            Dim dblEiyokaNetu() As Double

            ' Fetches this meal's values and writes them ryo_row_span rows below the block top,
            ' inside the meal's band. It then adds them into pri_dblEiyokaNetuTtl, which
            ' subOvrDataSet sized when the date began. The returned array must hold at least
            ' pro_intEiyoMax values.
            dblEiyokaNetu = fncGetEiyo(pro_srtEiyoInfo, prm_strDate, prm_intTimeKbn)

            Dim i As Integer

            Call subDataItemSetEiyo(prm_intColStart, prm_intRowStart + CInt(c_list.ryo_row_span), dblEiyokaNetu, 2)

            ' The day total adds the values exactly as fncGetEiyo returns them, that is, after
            ' fncEiyoDecKetaFormat.
            For i = 0 To pro_intEiyoMax - 1
                pri_dblEiyokaNetuTtl(i) += dblEiyokaNetu(i)
            Next

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Protected Overloads Function fncGetEiyo(ByVal prm_strEiyoInfo() As srtEiyoka _
                                , ByVal prm_strDate As String _
                                , ByVal prm_intTimeKbn As Integer) As Double()

        Try

            Dim dblEiyo() As Double

            ' Asks fncGetKonEiyokaSisetu for the facility, shokushu and eda chosen in pro_srtCdtn,
            ' at the given date and time kbn, for the yotei menu kind.
            dblEiyo = pro_clsCom.fncGetKonEiyokaSisetu(prm_strEiyoInfo _
                                                , pro_srtCdtn.srtShisetsu.intNo _
                                                , prm_intTimeKbn _
                                                , pro_srtCdtn.srtShokushu.intNo _
                                                , pro_srtCdtn.srtEda.intNo _
                                                , prm_strDate _
                                                , -1 _
                                                , pro_sys_inf.netu _
                                                , 0 _
                                                , clsEnum.e_kon_kind.yotei _
                                                , CType(1, clsEnum.e_zanshoku))

            ' Passes the result through fncEiyoDecKetaFormat with the same nutrient info before
            ' returning it.
            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyo, prm_strEiyoInfo)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    Private Sub subSetEiyoAvrData(ByVal prm_intKonCnt As Integer _
                                    , ByVal prm_intRowStart As Integer _
                                    , ByVal prm_intColStart As Integer)

        Try

            Dim i As Integer

            Dim dblAvr() As Double
            Dim dblEiyo() As Double

            ReDim dblAvr(pro_intEiyoMax - 1)

            For i = 0 To pro_intEiyoMax - 1
                dblAvr(i) = Me.pri_dblEiyokaNetuTtl(i) / prm_intKonCnt
            Next

            dblEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblAvr, pro_srtEiyoInfo)
            Call subDataItemSetEiyo(prm_intColStart, prm_intRowStart + 2, dblEiyo, 1)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    Private Sub subSetEiyoSumData(ByVal prm_intKonCnt As Integer _
                                    , ByVal prm_intRowStart As Integer _
                                    , ByVal prm_intColStart As Integer)

        Try

            Dim i As Integer

            Dim dblSum() As Double
            Dim dblEiyo() As Double

            ' Copies the day totals into a new array, formats it and writes it two rows below the
            ' block top. The column is the one subOvrDataSet passes: eiyo_avr, plus the left-half
            ' width on the right half.
            ReDim dblSum(pro_intEiyoMax - 1)

            For i = 0 To pro_intEiyoMax - 1
                dblSum(i) = pri_dblEiyokaNetuTtl(i)
            Next

            dblEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblSum, pro_srtEiyoInfo)
            Call subDataItemSetEiyo(prm_intColStart, prm_intRowStart + 2, dblEiyo, 1)

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


#End Region

#End Region

End Class

''' <summary>
''' Runs the same fill as clsHPrintGekkanKon_1_1 on "おやつなし", with only the asa, hiru and yakan
''' slots, so everything to the right of the third band moves six columns left.
''' </summary>
Public Class clsHPrintGekkanKon_1_2
    Inherits clsHPrintGekkanKon_1_1

#Region "定数定義"

    ''' <summary>
    ''' シート名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const pri_conSheet As String = "おやつなし"


    ''' <summary>ヘッダ項目インデックス</summary>
    Private Enum c_header_col As Integer
        ''' <summary>
        ''' Header columns for this narrower sheet. subOvrHeadItemSet from the base class reads them
        ''' through the protected fields set in the constructor.
        ''' </summary>
        title = 12
        shisetsu = 1
        konYM = 1
        shokushu = 6
        sel = 13
        print_date = 44
        ouin = 34
        ouin_offx = 0
    End Enum

    ''' <summary>一覧項目インデックス</summary>
    Private Enum c_list_col As Integer
        ''' <summary>
        ''' With three bands at 2, 8 and 14 (the last covering 14 to 19), the day total moves to
        ''' column 20. The right half starts 22 columns over, so its day label is in column 23 and
        ''' its first band at 24.
        ''' </summary>
        eiyo_avr = 20
        col_left_last = 22
    End Enum

#End Region

#Region "変数定義"

#End Region

#Region "事前チェック"

#End Region

#Region "実行"

#Region "初期処理"

    ''' <summary>クラス生成</summary>
    ''' <param name="prm_form">[IN]Form呼び出し元</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' The _1_1 constructor has already set every field, and the assignments below replace its
        ' layout values. Row spans, page size and band width still come from the private c_list
        ' and c_list_col of _1_1, which subOvrDataSet reads.
        MyBase.New(prm_form)

        pro_strSheetNm = pri_conSheet

        pro_intCol_title = CInt(c_header_col.title)
        pro_intCol_shisetsu = CInt(c_header_col.shisetsu)
        pro_intCol_konYM = CInt(c_header_col.konYM)
        pro_intCol_shokushu = CInt(c_header_col.shokushu)
        pro_intCol_sel = CInt(c_header_col.sel)
        pro_intCol_print_date = CInt(c_header_col.print_date)
        pro_intCol_ouin = CInt(c_header_col.ouin)
        pro_intCol_ouin_offx = CInt(c_header_col.ouin_offx)

        pro_intCol_eiyo_avr = CInt(c_list_col.eiyo_avr)
        pro_intCol_left_last = CInt(c_list_col.col_left_last)

        pro_lstColIdx.Clear()

        ' The base constructor has already added its entries. Clear runs first because
        ' Hashtable.Add throws on a duplicate key, and the snack times must lose their slot.
        pro_lstColIdx.Add(Integer.Parse(CStr(clsEnum.e_jikan_kbn.asa)), 1)
        pro_lstColIdx.Add(Integer.Parse(CStr(clsEnum.e_jikan_kbn.hiru)), 2)
        pro_lstColIdx.Add(Integer.Parse(CStr(clsEnum.e_jikan_kbn.yakan)), 3)
    End Sub

    Protected Overrides Function fncOvrGetTimeKbn() As Integer()

        ' Must list the same time kbns as the map built in the constructor, because a saji or
        ' oyatu row would find no slot in pro_lstColIdx.
        Try

            '時間区分をセット
            Dim ary() As Integer = {CInt(clsEnum.e_jikan_kbn.asa) _
                                    , CInt(clsEnum.e_jikan_kbn.hiru) _
                                    , CInt(clsEnum.e_jikan_kbn.yakan)}

            Return ary

        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

#End Region

#End Region

End Class
