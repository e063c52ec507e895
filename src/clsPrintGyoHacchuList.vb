''' <summary>
''' Prints a list of order quantities grouped by supplier for one month and a chosen set of schools
''' and branch numbers. subSetCondition must run before output, because it fills pri_srtCdtn, which
''' the overrides read to build the SQL filter, the header and the rows. subOvrDataSet walks the
''' rows from fncOvrGetDataTable and hands each to subOutputData. subOutputData writes the cells and
''' calls subGetBikou, which runs a second query with the same filters plus the row's key columns to
''' get its remark. A supplier's name is written only on the first row of each run of equal supplier
''' codes and again at the top of each new page.
''' </summary>
Public Class clsPrintGyoHacchuList
    Inherits clsBasePrint

#Region " 構造体/列挙 "

    ''' <summary>
    ''' Shared conditions, written only by subSetCondition and read by fncOvrGetDataTable,
    ''' subOvrHeadItemSet and subGetBikou.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' 業者発注一覧での条件構造体
    ''' </summary> 
    ''' <remarks></remarks>
    Private Structure srtCdtn
        Public intSchoolNo() As Integer
        Public intEdaNo() As Integer
        Public strDate As String
        ''' <summary>
        ''' Start and end of the month as yyyyMMdd strings, passed to fncGetSqlWhere in both
        ''' queries.
        ''' </summary>
        Public srtDate As CdtnSub_RangeDt
        Public intGyoCdS As Integer
        Public intGyoCdE As Integer
        ''' <summary>
        ''' A value of 0 filters suppliers by the inclusive range intGyoCdS to intGyoCdE. Any other
        ''' value restricts rows to supplier code 0.
        ''' </summary>
        Public intGyoSettei As Integer
    End Structure

    ''' <summary>
    ''' The header starts at row 1 and data at row 6. A new page starts once the row count exceeds
    ''' 47.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        row_start_item = 6
        row_max = 47
    End Enum

    ''' <summary>
    ''' Header items (title to ouin) and detail items (gyosha to bikou) are separate sets, so equal
    ''' numbers such as 1, 4, 9 and 11 do not clash.
    ''' </summary>
    Private Enum c_list_col As Integer
        title = 4
        konYM = 1
        eda = 3
        school = 11
        printymd = 13
        ouin = 9
        gyosha = 1
        shn_nm = 2
        naiyou = 4
        hachu = 5
        tani = 6
        tanka = 7
        firstday = 8
        sanchi = 9
        bikou = 11
    End Enum

#End Region

    'インスタンス
    Private pri_intSchoolNo() As Integer           '内部変数：学校番号

    ''' <summary>
    ''' 業者別発注一覧 - コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' クラス内で表示する条件を設定します。
    ''' </summary>
    ''' <param name="prm_intSchoolNo">学校番号</param>
    ''' <param name="prm_intEdaNo">枝番</param>
    ''' <param name="prm_strDate">年月</param>
    ''' <param name="prm_intGyoCdS">業者コードS</param>
    ''' <param name="prm_intGyoCdE">業者コードE</param>
    ''' <param name="prm_intGyoSettei">業者コードの取り方</param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intSchoolNo() As Integer, ByVal prm_intEdaNo() As Integer, _
                                ByVal prm_strDate As String, ByVal prm_intGyoCdS As Integer, ByVal prm_intGyoCdE As Integer, ByVal prm_intGyoSettei As Integer)

        ' Arrays are reference types, so the caller's arrays are kept, not copied. Later changes
        ' to them by the caller affect the print.
        pri_srtCdtn.intSchoolNo = prm_intSchoolNo
        pri_srtCdtn.intEdaNo = prm_intEdaNo
        '月末設定
        pri_srtCdtn.srtDate.strS = prm_strDate & "01"
        ' prm_strDate is a year-month. The start is that value plus "01", and the end is the
        ' month's last day formatted as yyyyMMdd, so the range covers the whole month.
        pri_srtCdtn.srtDate.strE = CStr(pro_clsDate.fncGetMonthLastDay(prm_strDate, clsEnum.e_date_type.text, "yyyyMMdd"))
        pri_srtCdtn.strDate = prm_strDate
        pri_srtCdtn.intGyoCdS = prm_intGyoCdS
        pri_srtCdtn.intGyoCdE = prm_intGyoCdE
        pri_srtCdtn.intGyoSettei = prm_intGyoSettei
    End Sub

    ''' <summary>
    ''' 出力前の初期設定を行います。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Sets the first data row to 6, below the header block, and returns True.
        Try

            'データ開始行の設定
            subSetRowStart(c_list.row_start_item)

            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException from deeper code gets this class and method added to its route and
            ' is rethrown. Any other exception is wrapped in a new ThrowException.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 印刷データを取得します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim strSQL As String

        Try
            strSQL = ""

            'SQL設定（共通項目）
            strSQL = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品", pri_srtCdtn.intSchoolNo, _
                                                     pri_srtCdtn.intEdaNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)

            '単品 OR 個付（番号あり）で
            strSQL &= " AND (T_献立予定食品.個付フラグ = 0 OR (T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 <> 0))" & Environment.NewLine

            '発注量 > 0 のデータのみ
            strSQL &= " AND T_献立予定食品.発注量 > 0" & Environment.NewLine

            '業者コードに範囲指定があれば
            If (pri_srtCdtn.intGyoSettei = 0) Then
                ' BETWEEN includes both ends, so S=10 and E=20 keeps codes 10 through 20. Both
                ' values are integers, so CStr needs no quoting.
                strSQL &= " AND T_献立予定食品.発注業者コード BETWEEN " & CStr(pri_srtCdtn.intGyoCdS) & " AND " & _
                        CStr(pri_srtCdtn.intGyoCdE) & Environment.NewLine
            Else
                strSQL &= " AND T_献立予定食品.発注業者コード = 0" & Environment.NewLine
            End If

            ' The columns read later, such as 発注業者コード, 業者略称 and 呼び名, come from this result. The
            ' name grouping in subOvrDataSet only works if one supplier's rows arrive one after
            ' another.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print27, "", strSQL, "", "", "")

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 印刷項目を設定します。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Dim intColNo As Integer
        Dim strSchoolNm As String
        Dim strEdaNm As String

        Try
            ' The title is placed with intColNo 1 and the later header items with intColNo 3,
            ' which is 1 + 2.
            intColNo = 1

            '「業者発注一覧」のタイトル
            subHeadItemSetTitle(c_list_col.title, intColNo, "")

            '2列目
            intColNo += 2

            '献立年月
            subHeadItemSetItem(c_list_col.konYM, intColNo, pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True), False)

            '学校名：選択された学校数が1ならば表示
            If pri_srtCdtn.intSchoolNo.Length = 1 Then
                ' The school name is printed only when exactly one school is selected. With zero
                ' or several, the cell stays empty.
                strSchoolNm = pro_clsPrintFunc.fncGetSstNm(pri_srtCdtn.intSchoolNo(0))
                subHeadItemSetItem(c_list_col.school, intColNo, strSchoolNm, False)
            End If

            '枝番：選択された枝番数が1ならば表示
            If pri_srtCdtn.intEdaNo.Length = 1 Then
                ' The branch name follows the same rule and is shown only for a single branch
                ' number.
                strEdaNm = pro_clsPrintFunc.fncGetEdaNm(pri_srtCdtn.intEdaNo(0))
                subHeadItemSetItem(c_list_col.eda, intColNo, strEdaNm, False)
            End If

            '印刷日
            subHeadItemSetPrintDate(c_list_col.printymd, intColNo)

            ' The arguments 1, 0, 0 are fixed and do not depend on the conditions.
            subHeadItemSetOuin_S(c_list_col.ouin, 1, 0, 0)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 印刷データを設定します。
    ''' </summary>
    ''' <param name="prm_dt"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Dim intGyoCdSave As Integer               '業者コード保管
        Dim dtRow As DataRow
        Dim bolPrintGyo As Boolean

        Try
            ' Integer.MinValue acts as a "no previous supplier" marker, so the first row always
            ' prints its supplier name.
            intGyoCdSave = Integer.MinValue

            For intRow As Integer = 0 To prm_dt.Rows.Count - 1

                '行数レベルでの改ページ
                If pro_intRowCnt > c_list.row_max Then
                    ' Clearing the saved code after a page break makes the first row of the new
                    ' page repeat the supplier name. A supplier whose rows cross the break is
                    ' therefore named on both pages.
                    subNewPage("Sheet1")

                    '保管した業者コードを初期化
                    intGyoCdSave = Integer.MinValue
                End If


                dtRow = prm_dt.Rows(intRow)

                ' The name is printed only when this row's supplier code differs from the previous
                ' row's.
                bolPrintGyo = False

                '業者コードが保管されたコードと異なっていたら業者名を出力する
                If intGyoCdSave <> Integer.Parse(dtRow("発注業者コード")) Then
                    bolPrintGyo = True
                End If

                ' The row is written at the current pro_intRowCnt, and the count is raised only
                ' afterwards.
                Call subOutputData(dtRow, bolPrintGyo)

                '行数を増やし、業者コードを保管
                pro_intRowCnt += 1
                intGyoCdSave = Integer.Parse(dtRow("発注業者コード"))

                ' If the progress count-up does not return True, the remaining rows are not
                ' written.
                If Not Me.fncPrgrsBarCountUp = True Then Exit Sub

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データを出力します。
    ''' </summary>
    ''' <param name="prm_dtRow"></param>
    ''' <remarks></remarks>
    Private Sub subOutputData(ByVal prm_dtRow As DataRow, ByVal prm_PrintGyo As Boolean)
        Dim decHacyuuryou As Decimal
        Dim dtCSVDate As Date
        ' Every cell goes to row pro_intRowCnt. The content amount is written only when 発注量単位 is
        ' above 1 or 個付フラグ is True, and otherwise its cell stays empty. Numeric values are passed
        ' as Double.
        Try

            '業者名
            If prm_PrintGyo = True Then
                subDataItemSet(c_list_col.gyosha, pro_intRowCnt, prm_dtRow("業者略称").ToString, False)
            End If

            '商品名
            subDataItemSet(c_list_col.shn_nm, pro_intRowCnt, prm_dtRow("呼び名").ToString, False)
            '内容量
            If Decimal.Parse(prm_dtRow("発注量単位")) > 1 Or prm_dtRow("個付フラグ") = True Then
                '内容量はdoubleでセットする
                subDataItemSet(c_list_col.naiyou, pro_intRowCnt, CDbl(Decimal.Parse(prm_dtRow("内容量"))))
            End If

            '発注量
            decHacyuuryou = Decimal.Parse(prm_dtRow("発注量合計"))
            subDataItemSet(c_list_col.hachu, pro_intRowCnt, CDbl(decHacyuuryou))
            '発注量単位
            subDataItemSet(c_list_col.tani, pro_intRowCnt, prm_dtRow("発注量単位名").ToString, False)
            '発注量単価
            subDataItemSet(c_list_col.tanka, pro_intRowCnt, Double.Parse(prm_dtRow("発注量単価")))

            '初回使用日（M/d）
            If prm_dtRow("初回使用日").ToString.Length = 8 Then
                ' Only an 8-character value is parsed, as yyyyMMdd, and it is printed as month/day
                ' without zero padding. An empty or differently sized value leaves the cell blank.
                dtCSVDate = Date.ParseExact(prm_dtRow("初回使用日"), "yyyyMMdd", Nothing)
                subDataItemSet(c_list_col.firstday, pro_intRowCnt, dtCSVDate.Month & "/" & dtCSVDate.Day, False)
            End If
            '産地略称
            subDataItemSet(c_list_col.sanchi, pro_intRowCnt, prm_dtRow("産地略称").ToString, False)

            '備考
            Dim strBiko As String
            strBiko = ""
            ' The remark is found by a separate query. It stays "" when nothing matches.
            Call subGetBikou(prm_dtRow, strBiko)
            subDataItemSet(c_list_col.bikou, pro_intRowCnt, strBiko, False)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the main query's filters, then narrows them to this row's 初回使用日 as the menu date and
    ''' its food group, code, branch, individual flag and content, order unit, unit price and
    ''' origin. The remark comes from the first matching row only.
    ''' </summary>
    Private Sub subGetBikou(ByVal prm_dtRow As DataRow, ByRef prm_strBikou As String)

        Dim strSQL As String
        Dim dtbikou As DataTable
        Try
            strSQL = ""
            'SQL設定（共通項目）
            strSQL = pro_clsPrintFunc.fncGetSqlWhere("T_献立予定食品", pri_srtCdtn.intSchoolNo, _
                                                     pri_srtCdtn.intEdaNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)

            '単品 OR 個付（番号あり）で
            strSQL &= " AND (T_献立予定食品.個付フラグ = 0 OR (T_献立予定食品.個付フラグ = 1 AND T_献立予定食品.個付番号 <> 0))" & Environment.NewLine

            '発注量 > 0 のデータのみ
            strSQL &= " AND T_献立予定食品.発注量 > 0" & Environment.NewLine

            strSQL &= " AND T_献立予定食品.献立日 = '{0}' " & Environment.NewLine
            strSQL &= " AND T_献立予定食品.食品群 = {1} " & Environment.NewLine
            strSQL &= " AND T_献立予定食品.食品コード = {2} " & Environment.NewLine
            strSQL &= " AND T_献立予定食品.食品枝番 = '{3}' " & Environment.NewLine
            strSQL &= " AND T_献立予定食品.個付フラグ = {4} " & Environment.NewLine
            strSQL &= " AND T_献立予定食品.個付内容量 = {5} " & Environment.NewLine
            strSQL &= " AND T_献立予定食品.発注量単位 = {6} " & Environment.NewLine
            strSQL &= " AND T_献立予定食品.発注量単価 = {7} " & Environment.NewLine
            strSQL &= " AND T_献立予定食品.産地コード = {8} " & Environment.NewLine

            ' String.Format runs over the whole string, including the common WHERE text, so that
            ' text must not contain { or } or Format throws. String values have their single
            ' quotes doubled, and the codes are parsed as Integer.
            strSQL = String.Format(strSQL _
                                , prm_dtRow("初回使用日").ToString.Replace("'", "''") _
                                , Integer.Parse(prm_dtRow("食品群")) _
                                , Integer.Parse(prm_dtRow("食品コード")) _
                                , prm_dtRow("食品枝番").ToString.Replace("'", "''") _
                                , If(prm_dtRow("個付フラグ") = True, 1, 0) _
                                , prm_dtRow("個付内容量") _
                                , Integer.Parse(prm_dtRow("発注量単位")) _
                                , prm_dtRow("発注量単価") _
                                , Integer.Parse(prm_dtRow("産地コード")))


            '業者コードに範囲指定があれば
            If (pri_srtCdtn.intGyoSettei = 0) Then
                ' Supplier filtering matches fncOvrGetDataTable's mode. In range mode the remark
                ' must belong to this row's own supplier, not just any supplier in the range.
                strSQL &= " AND T_献立予定食品.発注業者コード = " & Integer.Parse(prm_dtRow("発注業者コード")) & Environment.NewLine
            Else
                strSQL &= " AND T_献立予定食品.発注業者コード = 0" & Environment.NewLine
            End If

            dtbikou = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print28, "", strSQL, "", "", "")
            ' Using disposes the remark table once the value has been read.
            Using dtbikou
                If dtbikou.Rows.Count > 0 Then
                    ' With zero rows, prm_strBikou keeps the value the caller passed in.
                    prm_strBikou = dtbikou.Rows(0).Item("備考").ToString
                End If
            End Using
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try


    End Sub

End Class
