''' <summary>
''' Fills one monthly report layout by supplying the column and row positions and the dish placement
''' rules that the base class clsPrintHaifuKon calls back into. The constructor copies this layout's
''' enum values into the base's protected fields. subOvrAddRyoInfo sorts each dish row into one of
''' three pro_ListRyo buckets. subOvrSetListDataRyo then writes those buckets into the dish columns
''' of the current row, pro_intRowCnt. At most one dish per pass is treated as the milk dish,
''' tracked through the shared flag pro_blnKonMilkExists. subOvrPageFormat adds template rows when
''' the output count is larger than the 23 detail rows the sheet holds by default.
''' </summary>
Public Class clsPrintHaifuKon_1
    Inherits clsPrintHaifuKon

    ''' <summary>
    ''' Header cell columns for this layout; title and date_YM both point at column 1.
    ''' </summary>
    Private Enum c_header_col
        title = 1
        date_YM = 1
        eda = 3
        school = 10
        print_date = 14
    End Enum

    ''' <summary>
    ''' meisai_max is the default number of detail rows on the sheet, and row_footer is the row
    ''' where the alert comment is written.
    ''' </summary>
    Private Enum c_list
        meisai_max = 23
        row_span = 4
        row_footer = 101
    End Enum

    ''' <summary>
    ''' List column positions: dishes start at column 2, ingredients at 6, the "other" ingredient
    ''' column is 12 and nutrients start at 13.
    ''' </summary>
    Private Enum c_list_col
        day = 1
        ryo_start = 2
        shn_start = 6
        shn_other = 12
        eiyo_start = 13
    End Enum

    ''' <summary>
    ''' Bucket indexes into pro_ListRyo; the third bucket, for all remaining dishes, is used as the
    ''' literal 3.
    ''' </summary>
    Private Const pri_conChoDai_Shu As Integer = 1
    Private Const pri_conChoDai_Milk As Integer = 2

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
        pro_intCol_shn_other = c_list_col.shn_other
        pro_intCol_eiyo_start = c_list_col.eiyo_start

        pro_intRowSpan = c_list.row_span
        pro_intMeisaiMax = c_list.meisai_max
        ' One past the nutrient start column, giving 13 + 1 = 14.
        pro_intColEnd = c_list_col.eiyo_start + 1

    End Sub

    Protected Overrides Sub subOvrPageFormat()

        Try


            '栄養素項目の書き出し
            '栄養素４が最後
            subPageFormatEiyo(pro_intCol_eiyo_start, c_list.meisai_max, -1)

            'アラートコメント
            If pro_srtCdtn.blnAlrMark = True Then
                ' The alert text goes in column 1 of footer row 101, only when the print condition
                ' asks for alert marks.
                subDataItemSet(1, c_list.row_footer, pro_conAlrComment, False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            End If


            '明細数が超える場合、行を追加する
            If pro_intOutputCnt > 23 Then
                pro_intMeisaiMax = pro_intOutputCnt
                subAddRow(pro_intOutputCnt - 23)
            End If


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
    Protected Overrides Sub subOvrHeadItemSet_List()

        Try
            ' The list header spans columns 6 to 13, which are the ingredient start column and the
            ' nutrient start column.
            subSetListHeader(6, 13)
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
    ''' Puts the dish name into bucket 1 (category 1), bucket 2 (a category 2 dish that passes
    ''' fncChkMilkRyo while no milk dish has been taken yet) or bucket 3 (everything else). For
    ''' example, two category 2 dishes that both pass the check go first to bucket 2 and then to
    ''' bucket 3. A category value that is not numeric makes Integer.Parse throw, and the catch
    ''' below wraps that error.
    ''' </summary>
    Protected Overrides Sub subOvrAddRyoInfo(ByVal prm_dtRow As DataRow)

        Dim hasi As Integer
        Dim strRyoNm As String

        Try
            strRyoNm = fncGetRyoNm(prm_dtRow)

            '調理形態判断
            Select Case Integer.Parse(CStr(prm_dtRow("調理形態大分類")))
                Case pri_conChoDai_Shu
                    hasi = pri_conChoDai_Shu
                Case pri_conChoDai_Milk
                    ' Because of OrElse, the flag is only read when the milk check returns True.
                    If pro_clsPrintFunc.fncChkMilkRyo(CInt(prm_dtRow("施設番号")), _
                                                      CInt(prm_dtRow("献立枝番")), _
                                                      CStr(prm_dtRow("献立日")), _
                                                      CInt(prm_dtRow("料理番号"))) = False OrElse _
                       pro_blnKonMilkExists = True Then

                        hasi = 3
                    Else
                        hasi = pri_conChoDai_Milk
                        ' Marks that a milk dish is taken, so any later category 2 dish falls to
                        ' bucket 3; nothing here clears the flag.
                        pro_blnKonMilkExists = True
                    End If
                Case Else
                    hasi = 3
            End Select
            pro_ListRyo(hasi).Add(strRyoNm)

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
    ''' Writes bucket 1 from column 2, puts a mark in column 4 when bucket 2 holds a dish, and
    ''' writes bucket 3 from column 5, all on the current row.
    ''' </summary>
    Protected Overrides Sub subOvrSetListDataRyo()

        Dim intCol As Integer


        Try

            '帳票に値を設定する（料理列）
            intCol = pro_intCol_ryo_start
            subSetListDataRyoExec(intCol, pro_ListRyo(pri_conChoDai_Shu))
            intCol = pro_intCol_ryo_start + 2
            If pro_ListRyo(pri_conChoDai_Milk).Count > 0 Then
                ' Only a "○" mark is printed for the milk dish, not its name.
                subDataItemSet(intCol, pro_intRowCnt, "○", False, CType(1879048192, AdvanceSoftware.VBReport7.xlColor), CType(1879048192, AdvanceSoftware.VBReport7.xlColor))
            End If
            intCol = pro_intCol_ryo_start + 3
            subSetListDataRyoExec(intCol, pro_ListRyo(3))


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
