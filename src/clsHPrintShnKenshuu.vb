' Supplies the conditions, data query and helpers for a printed list of ordered foods, while the
' page layout and row output come from a subclass. subSetCondition stores the search values in
' pri_srtCdtn. fncOvrGetDataTable turns those values into a filter and sort order and returns the
' query rows. fncOvrInitBefore loads the time-slot name table and reads pro_row_start_item, so a
' subclass must fill the layout fields (pro_row_*, pro_h_col_*, pro_d_col_*) before this version
' runs, because they stay 0 until then. pri_ListPrintInfo is the buffer of srtPrintInfo entries
' that a subclass fills and prints one delivery date at a time.
Imports FarPoint.Win.Chart

''' <summary>
''' 発注一覧表
''' </summary>
''' <remarks>
''' </remarks>
Public Class clsHPrintShnKenshuu
    Inherits clsBasePrint

    '出力形状を変更　2011/08/02
    '大枠のフレームに沿った改修を行う　2011/08/23
    '入力条件用構造体
    Protected Structure srtCdtn
        ''' <summary>
        ''' Formatted straight into the SQL filter on MS.発注グループ番号, and also passed to
        ''' subInsWokrHachuGrp together with the period.
        ''' </summary>
        Dim intHacchuuNo As Integer                 '発注グループ番号
        Dim strHacchuuGrp As String                 '発注グループ名
        Dim srtDate As CdtnSub_RangeDt              '対象期間
        ''' <summary>
        ''' Above 0 selects one supplier code, 0 selects every code except 0, and -1 selects only
        ''' code 0; any other negative value adds no supplier filter.
        ''' </summary>
        Dim intGyoushaNo As Integer                 '発注業者
        Dim blnEiyoushiNm As Boolean                '栄養士名表示区分
        ''' <summary>
        ''' Read by fncOvrGetDataTable: 25361 and 25362 pick the two named sort orders, and any
        ''' other value leaves the sort order empty.
        ''' </summary>
        Dim intPrtNo As Integer                     '並び順
    End Structure

    '日付フォーマット
    '2011/08/02
    Protected Enum pro_DateFormat As Integer
        ''' <summary>
        ''' Chooses the output layout of fncConvDateFormat; only Kondate_Kikan reads the second
        ''' date.
        ''' </summary>
        NouhinDate_Kakko            '納品日(月/日(曜))
        NouhinDate_Week             '納品日(年月日(曜))
        ShiyouDate                  '使用日(月/日)
        ShiyouDate_Kakko            '使用日(月/日(曜))
        Kondate_Kikan               '献立期間
    End Enum

    ''' <summary>
    ''' Filled only by subSetCondition and read by fncOvrGetDataTable and the header, so it must be
    ''' set before printing starts.
    ''' </summary>
    Protected pri_srtCdtn As clsHPrintShnKenshuu.srtCdtn

    '帳票内行定数
    Protected pro_row_start_header As Integer
    ''' <summary>
    ''' First sheet row for detail lines; fncOvrInitBefore passes it to subSetRowStart, and
    ''' subOutputListData starts writing there.
    ''' </summary>
    Protected pro_row_start_item As Integer
    Protected pro_row_max As Integer
    Protected pro_col_max As Integer
    ''' <summary>
    ''' Number of detail rows a page holds as laid out; subPageFormat acts only on counts above it.
    ''' </summary>
    Protected pro_row_item_max As Integer

    '帳票内列定数
    Protected pro_h_col_title As Integer
    Protected pro_h_col_nouhinDate As Integer
    Protected pro_h_col_kikan As Integer
    Protected pro_h_col_gyousha As Integer
    Protected pro_h_col_hacchuu_gnm As Integer
    Protected pro_h_col_print_date As Integer
    Protected pro_h_col_ouin As Integer
    ''' <summary>
    ''' Offset passed together with the seal column to subHeadItemSetOuin_S.
    ''' </summary>
    Protected pro_intCol_ouin_offx As Integer

    '帳票内列定数
    Protected pro_d_col_nouhin_date As Integer
    Protected pro_d_col_nouhin_time As Integer
    Protected pro_d_col_shiyou_date As Integer
    Protected pro_d_col_shiyou_time As Integer
    Protected pro_d_col_gyousha As Integer
    Protected pro_d_col_shokuhin_nm As Integer
    Protected pro_d_col_mae_thori As Integer
    Protected pro_d_col_kikaku As Integer
    Protected pro_d_col_sanchi As Integer
    Protected pro_d_col_naiyou As Integer
    Protected pro_d_col_suuryou As Integer
    Protected pro_d_col_suuryou_tani As Integer

    'データ格納用　'2011 07 29
    Protected pri_ListPrintInfo As New ArrayList

    ''' <summary>
    ''' Built in the constructor around this instance; fncOvrInitBefore uses it to load the
    ''' time-slot names.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' Maps a time-slot code to its short name. It stays empty until fncOvrInitBefore replaces it,
    ''' so earlier lookups return an empty string.
    ''' </summary>
    Private pri_TimeKbnNmList As New Hashtable

    '条件のセット
    Public Sub subSetCondition(ByVal prm_intHacchuuGrpNo As Integer _
                                , ByVal prm_strHacchuuGrpNm As String _
                                , ByVal prm_strDateS As String _
                                , ByVal prm_strDateE As String _
                                , ByVal prm_intGyoushaNo As Integer _
                                , ByVal prm_blnEiyoushiNm As Boolean _
                                , ByVal prm_intPrtNo As Integer)

        ' Only stores the values and checks none of them, so the date strings reach the SQL
        ' exactly as given.
        pri_srtCdtn.intHacchuuNo = prm_intHacchuuGrpNo
        pri_srtCdtn.strHacchuuGrp = prm_strHacchuuGrpNm
        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE
        pri_srtCdtn.intGyoushaNo = prm_intGyoushaNo
        pri_srtCdtn.blnEiyoushiNm = prm_blnEiyoushiNm
        pri_srtCdtn.intPrtNo = prm_intPrtNo

    End Sub


    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' The key text selects which name set the helper returns; the result replaces the
            ' empty table created with the field.
            pri_TimeKbnNmList = pro_clsHPrintFunc.fncGetTimeKbnNmList("時間区分略称")

            ' Uses pro_row_start_item exactly as it stands, which is why the subclass assigns its
            ' layout values before calling this method.
            subSetRowStart(Me.pro_row_start_item)
            Return True

        Catch ex As clsShard.ThrowException
            ' Every method here handles errors the same way: a clsShard.ThrowException gets this
            ' class and method added to its trail by subAddKeiro and is rethrown with Throw, and
            ' any other exception is wrapped in a new clsShard.ThrowException that carries its
            ' message.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' データテーブルのディフォルト取得処理
    ''' </summary>
    ''' <remarks>実行有無は基底クラスのプロパティにより決定</remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            ' Called before the SQL is built, with the group number and period from pri_srtCdtn
            ' and fixed values for the remaining arguments.
            Call pro_clsCom.subInsWokrHachuGrp(Me.pri_srtCdtn.intHacchuuNo, Me.pri_srtCdtn.srtDate.strS, Me.pri_srtCdtn.srtDate.strE, True, "", "", -1, -1, False)

            Dim strTaiShouDtKbn As String = "T_献立予定食品"
            Dim strWhere As String = ""
            Dim strWhereGyousha As String = ""
            Dim strSortOrder As String = ""

            ' The group number is an Integer, so it is formatted in directly; the dates are text,
            ' so any single quote in them is doubled before they go inside the quoted BETWEEN
            ' range.
            strWhere &= String.Format(" MS.発注グループ番号 = {0} ", Me.pri_srtCdtn.intHacchuuNo)
            strWhere &= String.Format(" AND {0}.使用日 BETWEEN '{1}' AND '{2}' ", strTaiShouDtKbn, Replace(Me.pri_srtCdtn.srtDate.strS, "'", "''"), Replace(Me.pri_srtCdtn.srtDate.strE, "'", "''"))
            ' The supplier filter is kept apart from strWhere and handed to fncGetShnKenshuuSql as
            ' its own argument.
            If Me.pri_srtCdtn.intGyoushaNo > 0 Then
                '特定の業者を指定
                strWhereGyousha &= String.Format(" AND {0}.発注業者コード = {1} ", strTaiShouDtKbn, Me.pri_srtCdtn.intGyoushaNo)
            ElseIf Me.pri_srtCdtn.intGyoushaNo = 0 Then
                '全業者(但しコード0は除き)
                strWhereGyousha &= String.Format(" AND {0}.発注業者コード <> 0 ", strTaiShouDtKbn)
            ElseIf Me.pri_srtCdtn.intGyoushaNo = -1 Then
                '指定なし
                strWhereGyousha &= String.Format(" AND {0}.発注業者コード = 0 ", strTaiShouDtKbn)
            End If

            ' The subclass starts a new page whenever 納品日 differs from the previous row. An order
            ' that does not keep each delivery date together therefore spreads one date over
            ' several pages.
            Select Case Me.pri_srtCdtn.intPrtNo
                Case 25361
                    strSortOrder = "NOUHIN_DATE"
                Case 25362
                    strSortOrder = "GYOUSHA"
            End Select
            Dim clsPHPrtCom = New clsPrintHachuCom()
            Dim strSql = clsPHPrtCom.fncGetShnKenshuuSql(strSortOrder, strWhere, strWhereGyousha)
            Return Me.pro_clsDb.fncGetQueryData(strSql)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 時間区分名取得
    ''' </summary>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetTimeKbnNm(ByVal prm_intTimeKbn As Integer) As String
        Dim strTimeKbn As String = ""
        ' An unknown code gives an empty string instead of an exception.
        If pri_TimeKbnNmList.ContainsKey(prm_intTimeKbn) Then
            strTimeKbn = pri_TimeKbnNmList.Item(prm_intTimeKbn).ToString
        End If
        Return strTimeKbn
    End Function

    Protected Overrides Sub subOvrHeadItemSet()
        Try
            '発注グループ
            Dim intRowCnt As Integer = 0
            Dim intColCnt As Integer = 0
            ' The header is written downward from pro_row_start_header: title and seal on the
            ' first row, the group name on the next, and the print date on the one after.
            intRowCnt = pro_row_start_header

            subHeadItemSetTitle(pro_h_col_title, intRowCnt, "")                 'タイトル部

            subHeadItemSetOuin_S(pro_h_col_ouin, intRowCnt, pro_intCol_ouin_offx, 0) '応印+文字

            intRowCnt += 1

            ' The group name is the text given to subSetCondition, not a value read from the
            ' query.
            subHeadItemSetItem(pro_h_col_hacchuu_gnm, intRowCnt, pri_srtCdtn.strHacchuuGrp, False)
            intRowCnt += 1

            subHeadItemSetPrintDate(pro_h_col_print_date, intRowCnt)    '印刷日時

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 日付表記変換処理
    ''' 省略された表記は、その時の当年を自動補完
    ''' </summary>
    ''' <param name="prm_FormatKbn">書式区分</param>
    ''' <param name="prm_Date1">文字列表記YYYYMMDD(from)</param>
    ''' <param name="prm_Date2">文字列表記YYYMMDD(to)</param>
    ''' <remarks></remarks>
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat, _
                            ByVal prm_Date1 As String, _
                            Optional ByVal prm_Date2 As String = "") As String
        Try
            ' Returns an empty string when prm_Date1 is not eight characters long after trimming,
            ' for example an empty string or the eight blanks used for a missing delivery date.
            fncConvDateFormat = ""
            If prm_Date1.Trim.Length <> 8 Then Exit Function

            Select Case prm_FormatKbn
                ' Month and day are parsed to Integer, which drops leading zeros: month 03 and day
                ' 05 give 3/5, followed by the bracketed weekday from fncGetYoubiName.
                Case pro_DateFormat.NouhinDate_Kakko
                    fncConvDateFormat = String.Format("{0}/{1}{2}" _
                                                , Integer.Parse(prm_Date1.Substring(4, 2)) _
                                                , Integer.Parse(prm_Date1.Substring(6)) _
                                                , pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.kakko))

                ' Year, month and day are each parsed to Integer, and the weekday text from
                ' fncGetYoubiName in its str3 form is added after a space.
                Case pro_DateFormat.NouhinDate_Week
                    fncConvDateFormat = String.Format("{0}年 {1}月 {2}日 {3}" _
                                                , Integer.Parse(prm_Date1.Substring(0, 4)) _
                                                , Integer.Parse(prm_Date1.Substring(4, 2)) _
                                                , Integer.Parse(prm_Date1.Substring(6, 2)) _
                                                , pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.str3))

                ' The year text is used as is while month and day are parsed; prm_Date2 is read at
                ' the same positions as prm_Date1.
                Case pro_DateFormat.Kondate_Kikan
                    fncConvDateFormat = String.Format("{0}年 {1}月 {2}日 ～　{3}年 {4}月 {5}日" _
                                                , prm_Date1.Substring(0, 4) _
                                                , Integer.Parse(prm_Date1.Substring(4, 2)) _
                                                , Integer.Parse(prm_Date1.Substring(6, 2)) _
                                                , prm_Date2.Substring(0, 4) _
                                                , Integer.Parse(prm_Date2.Substring(4, 2)) _
                                                , Integer.Parse(prm_Date2.Substring(6, 2)))

                ' Gives month and day only, with no weekday: 03 and 05 become 3/5.
                Case pro_DateFormat.ShiyouDate
                    fncConvDateFormat = String.Format("{0}/{1}" _
                                                , Integer.Parse(prm_Date1.Substring(4, 2)) _
                                                , Integer.Parse(prm_Date1.Substring(6, 2)))

                Case (pro_DateFormat.ShiyouDate_Kakko)
                    ' Substring(6) takes the rest of the string, which after the length check is
                    ' just the two day digits.
                    fncConvDateFormat = String.Format("{0}/{1}{2}" _
                                                , Integer.Parse(prm_Date1.Substring(4, 2)) _
                                                , Integer.Parse(prm_Date1.Substring(6)) _
                                                , pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.kakko))

            End Select

            Return fncConvDateFormat

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 頁内印字処理
    ''' </summary>
    ''' <param name="prm_RowCntUp">MAX行(省ける)</param>
    ''' <remarks></remarks>
    Protected Sub subPageFormat(ByRef prm_RowCntUp As Long)
        Try
            ' A count up to pro_row_item_max fits the page as laid out, so the method returns at
            ' once; prm_RowCntUp is ByRef but is never changed.
            If prm_RowCntUp <= pro_row_item_max Then Exit Sub
            ' Makes one subRowInsertCopied call for each row beyond the maximum, with both
            ' positions just after fncGetRowStart(). For example, 45 rows against a maximum of 30
            ' make 15 calls.
            For intCnt As Long = pro_row_item_max + 1 To prm_RowCntUp
                subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
            Next

            Return

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '印字データ
    Protected Structure srtPrintInfo
        Dim strNouhinDate As String
        ''' <summary>
        ''' Key fields left at 0 or empty mean the value repeats the line above, and
        ''' subOutputListData leaves those cells blank.
        ''' </summary>
        Dim intJikoku As Integer
        Dim strKondateDate As String
        Dim intTimeKubun As Integer
        Dim strGyoushaNm As String
        Dim strShokuhinNM As String
        Dim strMaeThori As String
        Dim strKikaku As String
        Dim strSanchi As String
        ''' <summary>
        ''' Stays 0 unless the order unit code is above 1, and a 0 is not printed.
        ''' </summary>
        Dim dblNaiyouRyou As Double
        Dim dblSuuryou As Double
        Dim strSuuryouTani As String
    End Structure

    ''' <summary>
    ''' 印刷用大枠キー項目構造体のセット
    ''' </summary>
    ''' <param name="prm_strNouhinDate">納品日</param>
    ''' <remarks></remarks>
    Protected Function fncCreatePrintInfo(ByVal prm_strNouhinDate As String) As srtPrintInfo
        Try
            ' Every field except the delivery date keeps its default of 0 or Nothing; VB string
            ' comparison treats Nothing as equal to an empty string, so an unset text key counts
            ' as empty.
            Dim tmpStr As New srtPrintInfo

            tmpStr.strNouhinDate = prm_strNouhinDate

            fncCreatePrintInfo = tmpStr

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                                              System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

End Class
