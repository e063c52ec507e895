''' <summary>
''' Fills a two-block report layout in which a second set of columns sits 12 columns to the right of
''' the first, and each block holds half of the output. The constructor loads the left block's
''' positions into the base class fields. subOvrChangeColIndex shifts the day, dish, ingredient and
''' nutrient columns by list_span so that later writes land in the right block. subOvrPageFormat
''' writes nutrient headings for both blocks and sizes the rows from half the output count, rounded
''' up. Every dish goes into the single bucket pro_ListRyo(1) and is written from the current dish
''' column.
''' </summary>
Public Class clsPrintHaifuKon_2
    Inherits clsPrintHaifuKon


    ''' <summary>
    ''' Header cell columns; title and date_YM share column 1, and the school and print date sit
    ''' further right than in the single-block layout.
    ''' </summary>
    Private Enum c_header_col
        title = 1
        date_YM = 1
        eda = 3
        school = 19
        print_date = 23
    End Enum

    ''' <summary>
    ''' list_span is the column distance from the left block to the right block, and row_footer is
    ''' the footer row for the alert comment.
    ''' </summary>
    Private Enum c_list
        meisai_max = 13
        row_span = 5
        list_span = 12
        row_footer = 74
    End Enum

    ''' <summary>
    ''' Left-block list columns; the right block adds list_span to each of them.
    ''' </summary>
    Private Enum c_list_col
        day = 1
        ryo_start = 2
        shn_start = 3
        eiyo_start = 10
    End Enum

    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

        '列indexの初期化
        pro_intCol_title = c_header_col.title
        pro_intCol_date_YM = c_header_col.date_YM
        pro_intCol_eda = c_header_col.eda
        pro_intCol_school = c_header_col.school
        pro_intCol_print_date = c_header_col.print_date

        pro_intCol_day = c_list_col.day
        pro_intCol_ryo_start = c_list_col.ryo_start
        pro_intCol_shn_start = c_list_col.shn_start
        ' This layout has no separate "other" ingredient column.
        pro_intCol_shn_other = -1
        pro_intCol_eiyo_start = c_list_col.eiyo_start

        pro_intRowSpan = c_list.row_span
        pro_intMeisaiMax = c_list.meisai_max
        ' 10 + 12 + 1 = 23, one past the right block's nutrient start column.
        pro_intColEnd = c_list_col.eiyo_start + c_list.list_span + 1

    End Sub

    Protected Overrides Sub subOvrPageFormat()

        Try


            '栄養素項目の書き出し
            '栄養素４が最後
            subPageFormatEiyo(pro_intCol_eiyo_start, c_list.meisai_max, -1)
            ' 10 + 13 - 1 = 22, the same column that subOvrChangeColIndex gives the right block's
            ' nutrients (10 + 12).
            subPageFormatEiyo(pro_intCol_eiyo_start + c_list.meisai_max - 1, c_list.meisai_max, -1)


            'アラートコメント
            If pro_srtCdtn.blnAlrMark = True Then
                subDataItemSet(1, c_list.row_footer, pro_conAlrComment, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            End If


            '明細数が超える場合、行を追加する
            Dim decOutputCntHalf As Decimal
            Dim intOutputCntHalf As Integer
            ' The / operator gives a fractional result, so 27 output lines become 13.5 here.
            decOutputCntHalf = CDec(pro_intOutputCnt / 2)
            ' Rounds up to 0 decimal places, so 13.5 becomes 14, and 14 > 13 sets the detail
            ' maximum to 14 and adds 1 row; 26 lines give 13 and add none.
            intOutputCntHalf = Integer.Parse(CStr(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kiriage, decOutputCntHalf, 0)))
            If intOutputCntHalf > c_list.meisai_max Then
                pro_intMeisaiMax = intOutputCntHalf
                subAddRow(intOutputCntHalf - 13)
            End If


        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this class and method name appended to its route and is
            ' rethrown, and any other exception is wrapped in a new ThrowException with the same
            ' names.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                        System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Sub
    Protected Overrides Sub subOvrHeadItemSet_List()

        Try
            ' The two header spans are columns 3 to 10 and 15 to 22, the left block's
            ' ingredient-to-nutrient range and that same range shifted by 12.
            subSetListHeader(3, 10)
            subSetListHeader(15, 22)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' Unlike the single-block layout, there is no milk or category split here: every dish goes
    ''' into bucket 1.
    ''' </summary>
    Protected Overrides Sub subOvrAddRyoInfo(ByVal prm_dtRow As DataRow)

        Dim strRyoNm As String

        Try
            strRyoNm = fncGetRyoNm(prm_dtRow)
            pro_ListRyo(1).Add(strRyoNm)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Protected Overrides Sub subOvrSetListDataRyo()

        Dim intCol As Integer

        Try

            '帳票に値を設定する（料理列）
            intCol = pro_intCol_ryo_start

            ' pro_intCol_ryo_start is 2 for the left block, or 14 after subOvrChangeColIndex has
            ' run.
            subSetListDataRyoExec(intCol, pro_ListRyo(1))
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Moves the day, dish, ingredient and nutrient columns to 13, 14, 15 and 22. The header
    ''' columns and the "other" column are left alone, and nothing here moves them back.
    ''' </summary>
    Protected Overrides Sub subOvrChangeColIndex()
        '2列目以降用　列番号の再設定
        Try

            pro_intCol_day = c_list_col.day + c_list.list_span
            pro_intCol_ryo_start = c_list_col.ryo_start + c_list.list_span
            pro_intCol_shn_start = c_list_col.shn_start + c_list.list_span
            pro_intCol_eiyo_start = c_list_col.eiyo_start + c_list.list_span

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                   System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
End Class
