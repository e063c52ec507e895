' Prints the report one page per 納品日, with rows requested in pro_strOrder "order:納品日". Each change
' of 納品日 closes the current page and opens a new one sized by fncGetRowCnt. Within a page, 献立日
' (column 1) and the vendor short name (column 2) are printed only where they change. 納品日 appears
' once, in the page heading, so detail rows pass False for it.
Imports FarPoint.Win.Spread
Imports AdvanceSoftware.VBReport7

Public Class clsPrintShnKenshuu_1
    Inherits clsPrintShnKenshuu

#Region "メンバー定数"
    '----- 帳票・シート・・非依存定数 -----
    'シート名

    '----- 帳票・シート依存定数 -----		
    '共通フォーマット・リスト位置情報
    ' Row
    Private Enum c_list_col '出力順なので注意！
        konday = 1 '献立日
        gyo_nm = 2 '業者名
    End Enum

#End Region 'メンバー定数

#Region "メンバ変数"

    '===================================================================================================
    ' メソッド
    '===================================================================================================
#Region "コンストラクタ"

    ''' <summary>
    ''' pro_intCol_nouday stays 0 here; it is never read, because subOutputData is always called
    ''' with prm_blnNouday False.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_intCol_konday = c_list_col.konday
        pro_intCol_gyo_nm = c_list_col.gyo_nm
        pro_strOrder = "order:納品日"
    End Sub

#End Region 'コンストラクタ

#End Region 'メンバ変数

#Region "publicメソッド"

#End Region 'publicメソッド

#Region "protectedメソッド"
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Dim exThrow As clsShard.ThrowException
        Dim exSystem As Exception

        Try
            Dim blnPrintKonday As Boolean
            Dim blnPrintGyosha As Boolean


            Dim intGyousha As Integer
            Dim intPreGyousha As Integer
            Dim strNouday As String
            Dim strPreNouday As String
            Dim strKonday As String
            Dim strPreKonday As String
            Dim dtRow As DataRow

            Dim intRowMax As Integer

            ' "0000" marks that no page has started, so the first row opens a page without closing
            ' one. The -1 vendor and empty 献立日 make the first row print both.
            strPreNouday = "0000"
            strPreKonday = ""
            intPreGyousha = -1

            For I = 0 To prm_dt.Rows.Count - 1
                dtRow = prm_dt.Rows(I)

                strNouday = dtRow.Item("納品日").ToString()
                strKonday = dtRow.Item("献立日").ToString()
                ' The ToString result converts to Integer implicitly; a non-numeric code throws.
                intGyousha = dtRow.Item("発注業者コード").ToString()

                If strNouday <> strPreNouday Then
                    If strPreNouday <> "0000" Then
                        ' Closes the previous page with its counted rows before moving on to the
                        ' next page.
                        subNewPageLine(7, c_list_com.col_max, c_list_com.row_max, intRowMax, 0, False)
                        subNewPage("Sheet1")
                    End If
                    ' Reset so the first row of every page shows 献立日 and vendor again.
                    strPreKonday = ""
                    intPreGyousha = -1
                    intRowMax = fncGetRowCnt(intGyousha, strNouday)
                    subPageFormat(intRowMax)

                    'データセット
                    '納品日
                    Dim intCol As Integer = 4
                    ' The date heading goes to column c_list_col_com.nouday (3), row 4; an empty
                    ' 納品日 leaves it blank.
                    If strNouday <> "" Then
                        subDataItemSet(c_list_col_com.nouday, intCol, pro_clsDate.fncGetYmdJp(strNouday, True, True), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                    End If
                End If

                blnPrintKonday = False
                blnPrintGyosha = False
                ' For rows (A, 1), (A, 1), (A, 2), (B, 2) as (献立日, vendor), the output is: both,
                ' neither, vendor only, both.
                If strKonday <> strPreKonday Then
                    blnPrintKonday = True
                    blnPrintGyosha = True
                Else
                    If intGyousha <> intPreGyousha Then
                        blnPrintGyosha = True
                    End If
                End If

                Call subOutputData(dtRow, False, blnPrintKonday, blnPrintGyosha)

                pro_intRowCnt = pro_intRowCnt + 1

                strPreNouday = strNouday
                strPreKonday = strKonday
                intPreGyousha = intGyousha

                ' A False result ends the method at once, without the closing subNewPageLine
                ' below.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next
            ' Closes the last page; with no rows at all this still runs, with intRowMax 0.
            subNewPageLine(7, c_list_com.col_max, c_list_com.row_max, intRowMax, 0, False)

        Catch exThrow
            exThrow.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw
        Catch exSystem
            Throw New clsShard.ThrowException(exSystem.Message, exSystem, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), _
                                              System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region 'protectedメソッド

End Class ' clsPrintShnKenshuu_1
