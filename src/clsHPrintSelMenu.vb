' Prints a menu sheet for one facility and date range. subSetCondition stores the conditions and
' slot names, fncOvrGetDataTable turns them into a WHERE clause, subOvrHeadItemSet writes the
' header, and subOvrDataSet lays dish names out in day blocks. A page holds up to seven blocks of
' seven rows from row 9, with up to two time slots side by side and separate columns for branch 0
' and the selected branch. The other three methods read pri_srtCdtn and pri_TimeKbnNm, so
' subSetCondition must run before them.
Option Explicit On
Option Strict On

Public Class clsHPrintSelMenu
    Inherits clsBasePrint

    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' システム管理範疇
    ''' </summary>
    Public Sub New(prm_form As frmBasePrintOrg)
        Call MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' Sheet layout: header from row 2, dish rows from row 9, date labels from row 11, each day
    ''' block 7 rows tall.
    ''' </summary>
    Private Enum c_list
        row_start_header = 2
        row_start_item = 9

        row_date_start = 11
        row_date_item = 7
        kon_cnt = 7
        row_max = 7
        row_footer = 67

        col_start_footer = 2
        col_date_item = 4
        col_Ttime_item = 2
    End Enum

    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' 検索条件項目構造体
    ''' </summary>
    Private Structure srtCdtn
        Public srtShisetsu As clsBasePrint.CdtnSub_No
        Public srtDate As clsBasePrint.CdtnSub_RangeDt
        Public srtShokushu As CdtnSub_No
        Public srtEda As CdtnSub_No
        ''' <summary>
        ''' Slot codes in display order; the first selects the left-hand columns, and only a second
        ''' one is shown on the right.
        ''' </summary>
        Public intTimeKbn() As Integer
    End Structure

    ''' <summary>
    ''' 時間区分の名称保持用
    ''' </summary>
    Private pri_TimeKbnNm As Hashtable = New Hashtable

    ''' <summary>
    ''' 表示条件項目の設定
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer,
                                    ByVal prm_strShisetsuNm As String,
                                    ByVal prm_strDateS As String, ByVal prm_strDateE As String,
                                    ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String,
                                    ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String,
                                    ByVal prm_intTimeKbnNo() As Integer, ByVal prm_strTimeKbnNm() As String)

        '表示条件項目の設定
        pri_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pri_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE

        ' -1 for the meal type or the branch means no filter in fncOvrGetDataTable.
        pri_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pri_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pri_srtCdtn.srtEda.intNo = prm_intSelNo
        pri_srtCdtn.srtEda.strNm = prm_strSelNm

        pri_srtCdtn.intTimeKbn = prm_intTimeKbnNo

        For i As Integer = 0 To pri_srtCdtn.intTimeKbn.Length - 1
            ' Names pair with codes by index, so the name array must be at least as long.
            ' Hashtable.Add throws on a repeated code, including codes left from an earlier call,
            ' because the table is not cleared here.
            Me.pri_TimeKbnNm.Add(pri_srtCdtn.intTimeKbn(i), prm_strTimeKbnNm(i))
        Next

    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            Dim bln As Boolean = MyBase.fncOvrInitBefore

            'ページごとの開始行を指定
            Call subSetRowStart(c_list.row_start_item)

            Return bln
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                    System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' 印刷用データの取得
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            'WHERE句の生成
            Dim WHERE As String = ""
            Dim WHERE_CHILD As String = ""

            'Fromディミニジョン
            Dim T_献立予定料理 As String = "T_献立予定料理"

            ' Doubling single quotes keeps the dates inside their quoted literals.
            Dim strDateS As String = Replace(pri_srtCdtn.srtDate.strS, "'", "''")
            Dim strDateE As String = Replace(pri_srtCdtn.srtDate.strE, "'", "''")

            ' Each template takes the arguments it needs; {3} is the table name.
            WHERE_CHILD = "{3}.施設番号 = {0} " & Environment.NewLine
            WHERE = WHERE & String.Format(WHERE_CHILD,
                    pri_srtCdtn.srtShisetsu.intNo, strDateS, strDateE, T_献立予定料理)

            WHERE_CHILD = "AND {3}.献立日 BETWEEN '{1}' AND '{2}' " & Environment.NewLine
            WHERE = WHERE & String.Format(WHERE_CHILD,
                     pri_srtCdtn.srtShisetsu.intNo, strDateS, strDateE, T_献立予定料理)

            If pri_srtCdtn.srtShokushu.intNo <> -1 Then
                WHERE_CHILD = "AND {1}.食種区分 = {0} " & Environment.NewLine
                WHERE = WHERE & String.Format(WHERE_CHILD,
                     pri_srtCdtn.srtShokushu.intNo, T_献立予定料理)
            End If

            ' Branch 0 is always selected, and a chosen branch is added beside it, e.g. branch 3
            ' gives 献立枝番 in ( 0,3 ).
            If pri_srtCdtn.srtEda.intNo <> -1 Then
                WHERE_CHILD = "AND {1}.献立枝番 in ( {0} ) " & Environment.NewLine
                WHERE = WHERE & String.Format(WHERE_CHILD,
                     "0," & pri_srtCdtn.srtEda.intNo, T_献立予定料理)
            Else
                WHERE_CHILD = "AND {1}.献立枝番 in ( {0} ) " & Environment.NewLine
                WHERE = WHERE & String.Format(WHERE_CHILD,
                     "0", T_献立予定料理)
            End If

            ' No slot filter is added for Nothing or an empty array, since joining an empty array
            ' yields an empty string.
            If IsNothing(pri_srtCdtn.intTimeKbn) = False Then
                Dim str時間区分 As String = String.Join(",", pri_srtCdtn.intTimeKbn)
                If str時間区分 <> "" Then
                    WHERE_CHILD = "AND {1}.時間区分 IN ({0}) " & Environment.NewLine
                    WHERE = WHERE & String.Format(WHERE_CHILD, str時間区分, T_献立予定料理)
                End If
            End If

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, "", WHERE)
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                    System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' ヘッダ項目の設定
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim row As Integer

            ' Title on row 2, facility on row 4, date range and print date on row 5, slot names on
            ' row 7, branch names on row 8.
            row = c_list.row_start_header
            Call subHeadItemSetTitle(10, row, "")

            row = row + 1

            row = row + 1
            Call subHeadItemSetItem(1, row, pri_srtCdtn.srtShisetsu.strNm)

            row = row + 1
            Call subHeadItemSetItem(1, row,
                    Me.fncGetYmdJp(pri_srtCdtn.srtDate))


            Call subHeadItemSetPrintDate(31, row)

            row = row + 1

            row = row + 1
            ' An empty code array fails at index 0; a third code or more is never shown.
            Call subHeadItemSetItem(4, row, Me.pri_TimeKbnNm.Item(pri_srtCdtn.intTimeKbn(0)).ToString)
            If pri_srtCdtn.intTimeKbn.Length = 2 Then
                Call subHeadItemSetItem(18, row, Me.pri_TimeKbnNm.Item(pri_srtCdtn.intTimeKbn(1)).ToString)
            End If

            row = row + 1
            Call subHeadItemSetItem(11, row, pri_srtCdtn.srtEda.strNm)
            ' With one slot, column 18 of row 8 is written blank instead of a second branch name.
            If pri_srtCdtn.intTimeKbn.Length = 2 Then
                Call subHeadItemSetItem(25, row, pri_srtCdtn.srtEda.strNm)
            Else
                Call subHeadItemSetItem(18, row, "")
            End If

            '外院区分
            Call Me.subHeadItemSetOuin_S(23, 1, 0, 0)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                    System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Dish names past the sixth in the current slot and branch, joined with commas; cleared on
    ''' each new date and each slot or branch change.
    ''' </summary>
    Dim pri_ovr_RyouriNm As String

    Protected Overrides Sub subOvrDataSet(prm_dt As DataTable)
        Try
            Dim strRyouriNm As String
            Dim row As Integer
            Dim col_Dt As Integer

            Dim row_items As Integer

            Dim str時間区分 As String

            Dim str_献立日_zen As String = ""
            Dim int時間区分_zen As Integer = -1
            Dim int献立枝番_zen As Integer = -1
            ' int献立数 counts day blocks used on this page; int料理数 counts dishes written in the
            ' current slot and branch.
            Dim int献立数 As Integer = 0
            Dim int料理数 As Integer = 0


            For i As Integer = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow = prm_dt.Rows(i)

                Dim str献立日 = dr.Item("献立日").ToString
                Dim int時間区分 = Integer.Parse(CStr(dr.Item("時間区分")))

                If str献立日 <> str_献立日_zen Then
                    ' Once seven blocks are used, a new date forces a page break and block
                    ' numbering restarts at 0. Dates are compared as text, so rows of one date
                    ' must be contiguous.
                    If int献立数 + 1 > c_list.row_date_item Then
                        If str_献立日_zen <> "" Then
                            '新しいページへ
                            Call subNewPage("Sheet1") '改頁
                        End If

                        int献立数 = 0
                    End If

                    '日付出力
                    row_items = c_list.row_date_start + int献立数 * c_list.row_date_item

                    '月日
                    strRyouriNm = pro_clsDate.fncGetYmdJp(str献立日, False)
                    ' Block k (from 0) has its date on row 11 + 7k and weekday below it, e.g. k =
                    ' 2 uses rows 25 and 26.
                    Me.subDataItemSet(1, row_items,
                            strRyouriNm)

                    '曜日
                    row_items = row_items + 1
                    strRyouriNm = pro_clsDate.fncGetYoubiName(str献立日, clsEnum.e_week_fmt.kakko)
                    Me.subDataItemSet(1, row_items,
                            strRyouriNm)

                    ' The footer gives each day four columns from column 2, with the date on row
                    ' 67 and slot names on row 68, e.g. k = 2 uses columns 10 and 12.
                    col_Dt = c_list.col_start_footer + int献立数 * 4
                    row_items = 67

                    '年月日
                    strRyouriNm = pro_clsDate.fncSetYmdSlash(str献立日, False)
                    Me.subDataItemSet(col_Dt, row_items,
                            strRyouriNm)

                    '時間区分（列が違う）
                    row_items = row_items + 1

                    '時間
                    col_Dt = c_list.col_start_footer + int献立数 * 4

                    strRyouriNm = Me.pri_TimeKbnNm.Item(pri_srtCdtn.intTimeKbn(0)).ToString
                    Me.subDataItemSet(col_Dt, row_items,
                            strRyouriNm)

                    If pri_srtCdtn.intTimeKbn.Length = 2 Then
                        col_Dt = c_list.col_start_footer + int献立数 * 4 + 2
                        strRyouriNm = Me.pri_TimeKbnNm.Item(pri_srtCdtn.intTimeKbn(1)).ToString

                        Me.subDataItemSet(col_Dt, row_items,
                                strRyouriNm)
                    End If


                    ' The count rises after this day's cells, so below (int献立数 - 1) is the current
                    ' block index. The codes reset to -1 so the day's first dish starts a fresh
                    ' slot.
                    int献立数 += 1
                    int料理数 = 0

                    pri_ovr_RyouriNm = ""

                    str_献立日_zen = str献立日
                    int時間区分_zen = -1
                    int献立枝番_zen = -1

                End If


                '献立情報補足（料理毎）------------------------------------------
                strRyouriNm = dr.Item("料理名").ToString
                ' A slot or branch change restarts the dish count and the overflow text, so each
                ' slot and branch column runs from the block's first row.
                If CDbl(dr.Item("時間区分").ToString) <> int時間区分_zen Or
                    CDbl(dr.Item("献立枝番").ToString) <> int献立枝番_zen Then
                    '時間区分代わり

                    int料理数 = 0

                    pri_ovr_RyouriNm = ""


                    int時間区分_zen = CInt(dr.Item("時間区分").ToString)
                    int献立枝番_zen = CInt(dr.Item("献立枝番").ToString)
                End If

                '行数
                row = c_list.row_start_item + (int献立数 - 1) * c_list.row_date_item + int料理数


                ' Dish row = 9 + 7 × block index + dish count, e.g. block 2 on the page (int献立数 =
                ' 2), third dish: 9 + 7 + 2 = 18. From the seventh dish, names are joined and
                ' rewritten on the block's last row, so dishes A then B show as A,B.
                If int料理数 >= 6 Then
                    '６行を超える場合はカンマで連結

                    pri_ovr_RyouriNm = pri_ovr_RyouriNm & strRyouriNm & ","
                    strRyouriNm = Left(pri_ovr_RyouriNm, Len(pri_ovr_RyouriNm) - 1)

                    row = c_list.row_start_item + (int献立数 - 1) * c_list.row_date_item + 6
                End If


                str時間区分 = dr.Item("時間区分").ToString

                ' Rows of the first selected slot go to column 4 for branch 0 or column 11
                ' otherwise; any other slot code goes to columns 18 or 25.
                If str時間区分 = CStr(pri_srtCdtn.intTimeKbn(0)) Then
                    '料理名

                    If CDbl(dr.Item("献立枝番").ToString) = 0 Then
                        Me.subDataItemSet(c_list.col_Ttime_item + 2, row,
                                strRyouriNm)
                    Else
                        Me.subDataItemSet(c_list.col_Ttime_item + 9, row,
                                strRyouriNm)
                    End If

                Else
                    If CDbl(dr.Item("献立枝番").ToString) = 0 Then
                        Me.subDataItemSet(c_list.col_Ttime_item + 16, row,
                               strRyouriNm)
                    Else
                        Me.subDataItemSet(c_list.col_Ttime_item + 23, row,
                               strRyouriNm)
                    End If

                End If

                int料理数 += 1

                ' A False return stops the loop and later rows are not placed.
                If Me.fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If
            Next

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                    System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


End Class
