''' <summary>
''' Lays out the rows returned by clsPrintHacchu's queries in one page group per vendor, with 35
''' detail rows per page template and 12 columns. The constructor fills the base column positions
''' and row limit. subOvrDataSet walks the data table and starts a new page whenever the vendor code
''' changes. For each vendor it sizes the page with fncGetRowCnt and subPageFormat and writes the
''' vendor block before the rows. subOutputData writes one detail row at pro_intRowCnt and prints
''' the delivery date only on the first row of a date run or of a page block.
''' </summary>
Public Class clsPrintHacchu_1
    Inherits clsPrintHacchu

    ''' <summary>
    ''' meisai_max becomes pro_intRowMax.
    ''' </summary>
    Private Enum c_list As Integer
        meisai_max = 35
        col_max = 12
    End Enum
    ''' <summary>
    ''' Sheet columns. Several items share a column, such as title and konYM on 5, or eiyosi,
    ''' printymd and bikou on 12, because they sit on different rows.
    ''' </summary>
    Private Enum c_list_col As Integer
        title = 5

        gyosha = 1
        tel_fax = 3

        konYM = 5
        school = 6

        eiyosi = 12
        printymd = 12
        ouin = 9

        nouday = 1
        konday = 11
        shn_nm = 2
        kikaku = 5
        naiyou = 7
        hachu = 8
        tani = 10
        sanchi = 6
        bikou = 12
    End Enum
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_intCol_title = c_list_col.title
        pro_intCol_gyosha = c_list_col.gyosha
        pro_intCol_tel_fax = c_list_col.tel_fax
        pro_intCol_date_YM = c_list_col.konYM
        pro_intCol_school = c_list_col.school
        pro_intCol_eiyoshi = c_list_col.eiyosi
        pro_intCol_print_date = c_list_col.printymd
        pro_intCol_ouin = c_list_col.ouin

        ' Allows 35 detail rows per page before subPageFormat inserts more.
        pro_intRowMax = c_list.meisai_max

        ' Kept empty, so the main query's grouping argument is the flag and a tab, the same text
        ' that fncGetRowCnt sends.
        pro_strGroupBy = ""
    End Sub

    Protected Overrides Sub subOvrHeadItemSet()
        Try
            ' Writes the base header first, then the seal area through subHeadItemSetOuin_S at
            ' column 9, row 1.
            MyBase.subOvrHeadItemSet()
            Call subHeadItemSetOuin_S( _
            pro_intCol_ouin, 1, 0, 0)
        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Protected Overrides Sub subOvrDataSet( _
    ByVal prm_dt As System.Data.DataTable)
        Try
            '前回の業者コードを記憶
            Dim intGyousha_BF As Integer = -1

            '前回の納品日を記憶
            Dim strNouhinDay_BF As String = "0000"

            ' Position of the row within the current vendor, starting at 1; fncChkFirstRow uses it
            ' to detect page blocks.
            Dim intSubNo As Integer = 1

            ' The current vendor's row count from fncGetRowCnt, passed to subNewPageLine when that
            ' vendor's page is closed.
            Dim intPageGyouCnt As Integer

            ' Rows of one vendor form a group only while they are consecutive, because each row is
            ' compared with the one before it.
            For intCnt As Integer = 0 To prm_dt.Rows.Count - 1

                'データを取得
                Dim dtRow As DataRow = prm_dt.Rows(intCnt)

                '現在の業者名
                Dim intGyousha As Integer = Integer.Parse( _
                dtRow.Item("発注業者コード"))

                Dim strNouhinDay As String = dtRow.Item("納品日").ToString

                ' The first row always enters here, because intGyousha_BF starts at -1.
                If intGyousha <> intGyousha_BF Then
                    '改ページ処理を行う
                    If intGyousha_BF <> -1 Then
                        ' Closes the previous vendor's page with its row count before starting a
                        ' new sheet page; intSubNo then restarts for the new vendor.
                        Call subNewPageLine(8, 12, pro_intRowMax, intPageGyouCnt, 0, False)
                        Call subNewPage("Sheet1")
                        intSubNo = 1
                    End If
                    ' Resetting the previous date makes the first row of every vendor print its
                    ' delivery date.
                    strNouhinDay_BF = "0000"
                    ' The page must be grown to the vendor's row count before any of its rows are
                    ' written.
                    intPageGyouCnt = fncGetRowCnt(intGyousha)
                    Call subPageFormat(intPageGyouCnt)

                    '業者名称・TEL/FAXの表示
                    Dim intItemCol As Integer = 4

                    ' Vendor name goes to column 1 row 4, telephone to column 3 row 5 and fax to
                    ' column 3 row 6; intItemCol carries the row number, 4 to 6.
                    Call subDataItemSet( _
                    1, _
                    intItemCol, _
                    dtRow.Item("業者名").ToString, _
                    False)

                    intItemCol += 1

                    Call subDataItemSet( _
                    3, _
                    intItemCol, _
                    dtRow.Item("電話番号").ToString, _
                    False)

                    intItemCol += 1

                    Call subDataItemSet( _
                    3, _
                    intItemCol, _
                    dtRow.Item("FAX番号").ToString, _
                    False)
                End If

                '改行判定
                Dim blnChgRow As Boolean = False

                '納品日または行数によって改行するかを判定する
                If strNouhinDay <> strNouhinDay_BF _
                Or fncChkFirstRow(intSubNo, pro_intRowMax) Then
                    ' Example with 35 rows per page: rows 1, 36 and 71 of a vendor show the date
                    ' even when it repeats, and other rows show it only when it differs from the
                    ' previous row.
                    blnChgRow = True
                End If

                ' Writes at the current pro_intRowCnt, which is advanced right after.
                Call subOutputData( _
                dtRow, _
                blnChgRow)

                'データ行を＋１する
                pro_intRowCnt += 1

                'グループ内のNo＋１する
                intSubNo += 1

                intGyousha_BF = intGyousha
                strNouhinDay_BF = strNouhinDay

                ' A False return stops output at once, so the final subNewPageLine is skipped.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            ' Closes the last vendor's page; with an empty table it still runs, with
            ' intPageGyouCnt 0.
            Call subNewPageLine(8, 12, pro_intRowMax, intPageGyouCnt, 0, False)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one detail row at pro_intRowCnt; prm_blnNouhin decides whether the delivery date
    ''' column is filled.
    ''' </summary>
    Private Sub subOutputData( _
    ByVal prm_dtRow As DataRow, _
    ByVal prm_blnNouhin As Boolean)
        Try
            Dim datNouhin As DateTime
            Dim datKon As DateTime
            Dim strWeek As String = ""
            Dim strNouhin As String = ""
            Dim strBikou As String = ""

            Dim decHacchuryou As Decimal


            '備考
            If pro_srtCdtn.blnShukei = True Then
                ' Grouped rows fetch 備考 through subGetBikou; otherwise the row's own value is
                ' used.
                subGetBikou(prm_dtRow, strBikou)
            Else
                strBikou = prm_dtRow.Item("備考").ToString
            End If

            '納品日
            If prm_blnNouhin = True Then

                ' An empty 納品日 prints the blank placeholder, and a non-empty value must be
                ' yyyyMMdd or ParseExact throws.
                If prm_dtRow.Item("納品日") <> "" Then
                    datNouhin = DateTime.ParseExact( _
                    CType(prm_dtRow.Item("納品日"), String), _
                    "yyyyMMdd", Nothing)

                    strWeek = pro_clsDate.fncGetYoubiName( _
                    datNouhin, _
                    clsEnum.e_week_fmt.kakko)

                    ' Printed as month/day without leading zeros, followed by the weekday text
                    ' from fncGetYoubiName.
                    Call subDataItemSet( _
                    c_list_col.nouday, _
                    pro_intRowCnt, _
                    datNouhin.Month & "/" & datNouhin.Day & strWeek, _
                    False)
                Else
                    Call subDataItemSet( _
                    c_list_col.nouday, _
                    pro_intRowCnt, _
                    "  /  (  )", _
                    False)
                End If
            End If

            '献立日
            datKon = DateTime.ParseExact( _
            CType(prm_dtRow.Item("献立日"), String), _
            "yyyyMMdd", Nothing)

            ' 献立日 is parsed every time, so it must always be yyyyMMdd; it prints as month/day
            ' without a weekday.
            Call subDataItemSet( _
            c_list_col.konday, _
            pro_intRowCnt, _
            datKon.Month & "/" & datKon.Day, _
            False)

            '商品名
            Call subDataItemSet( _
            c_list_col.shn_nm, _
            pro_intRowCnt, _
            prm_dtRow.Item("呼び名").ToString, _
            False)

            '規格
            Call subDataItemSet( _
            c_list_col.kikaku, _
            pro_intRowCnt, _
            prm_dtRow.Item("規格").ToString, _
            False)

            ' 産地 
            Call subDataItemSet( _
            c_list_col.sanchi, _
            pro_intRowCnt, _
            prm_dtRow.Item("産地略称").ToString, _
            False)

            '内容量
            If Decimal.Parse(prm_dtRow.Item("発注量単位")) > 1 _
            Or prm_dtRow.Item("個付フラグ") = True Then
                ' 内容量 is printed only when 発注量単位 exceeds 1 or 個付フラグ is True; otherwise the column
                ' keeps the template's content.
                Call subDataItemSet( _
                c_list_col.naiyou, _
                pro_intRowCnt, _
                Decimal.Parse(prm_dtRow.Item("内容量")))
            End If

            '発注量
            decHacchuryou = 0
            ' With blnMarume set, fncHachuMarume adjusts 発注量合計 using the row's まるめ settings;
            ' otherwise the total is printed as parsed.
            If pro_srtCdtn.blnMarume = True Then
                decHacchuryou = pro_clsPrintFunc.fncHachuMarume( _
                prm_dtRow.Item("発注量合計"), _
                prm_dtRow.Item("発注まるめ"), _
                prm_dtRow.Item("発注まるめ桁"))
            Else
                decHacchuryou = _
                Decimal.Parse(prm_dtRow.Item("発注量合計"))
            End If


            Call subDataItemSet( _
            c_list_col.hachu, _
            pro_intRowCnt, _
            decHacchuryou)

            '発注量単位
            Call subDataItemSet( _
            c_list_col.tani, _
            pro_intRowCnt, _
            prm_dtRow.Item("発注量単位名").ToString, _
            False)

            '備考
            Call subDataItemSet( _
            c_list_col.bikou, _
            pro_intRowCnt, _
            strBikou, _
            False)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro( _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException( _
            ex.Message, _
            ex, _
            Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
            Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


End Class
