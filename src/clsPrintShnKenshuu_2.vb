' Prints the report one page per ordering vendor, with rows requested in pro_strOrder "order:業者".
' Each change of 発注業者コード closes the current page and opens one sized by fncGetRowCnt, and the
' vendor name goes in the page heading. Within a page, 納品日 (column 1) and 献立日 (column 2) are
' printed only where they change. The vendor column is never written per row.
Imports FarPoint.Win.Spread
Imports AdvanceSoftware.VBReport7

Public Class clsPrintShnKenshuu_2
    Inherits clsPrintShnKenshuu

#Region "メンバー定数"
    '----- 帳票・シート・・非依存定数 -----
    'シート名

    '----- 帳票・シート依存定数 -----		
    '共通フォーマット・リスト位置情報
    ' Row
    Private Enum c_list_col '出力順なので注意！
        nouday = 1 '納品日
        konday = 2 '献立日
    End Enum

#End Region 'メンバー定数

#Region "メンバ変数"

    '===================================================================================================
    ' メソッド
    '===================================================================================================
#Region "コンストラクタ"

    ''' <summary>
    ''' pro_intCol_gyo_nm stays 0; it is never read, because subOutputData is always called with
    ''' prm_blnGyosha False here.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_intCol_nouday = c_list_col.nouday
        pro_intCol_konday = c_list_col.konday
        pro_strOrder = "order:業者"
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
            Dim blnPrintNouday As Boolean
            Dim blnPrintKonday As Boolean

            Dim intGyousha As Integer
            Dim intPreGyousha As Integer
            Dim strNouday As String
            Dim strPreNouday As String
            Dim strKonday As String
            Dim strPreKonday As String
            Dim dtRow As DataRow

            Dim intRowMax As Integer

            ' -1 marks that no page has started, so the first row opens a page without closing
            ' one. "0000" and "" make its first row print both dates.
            intPreGyousha = -1
            strPreNouday = "0000"
            strPreKonday = ""

            For I = 0 To prm_dt.Rows.Count - 1
                dtRow = prm_dt.Rows(I)

                intGyousha = dtRow.Item("発注業者コード").ToString()
                strNouday = dtRow.Item("納品日").ToString()
                strKonday = dtRow.Item("献立日").ToString()
                If intGyousha <> intPreGyousha Then
                    ' Closes the previous vendor's page with its counted rows before moving on to
                    ' the next page.
                    If intPreGyousha <> -1 Then
                        subNewPageLine(7, c_list_com.col_max, c_list_com.row_max, intRowMax, 0, False)
                        subNewPage("Sheet1")
                    End If
                    ' Reset so the first row of every vendor page shows 納品日 and 献立日 again.
                    strPreNouday = "0000"
                    strPreKonday = ""

                    ' When pro_printNo is not p_ShnKenshuu1, this counts by vendor code only;
                    ' strNouday matters only in that other branch.
                    intRowMax = fncGetRowCnt(intGyousha, strNouday)
                    subPageFormat(intRowMax)

                    'データセット
                    '業者名
                    Dim intCol As Integer = 4
                    ' The vendor name goes at column 1, row 4, the page heading position.
                    subDataItemSet(c_list_col.nouday, intCol, dtRow.Item("業者名").ToString(), False, CType(&H70000000, xlColor), CType(&H70000000, xlColor))
                End If

                blnPrintNouday = False
                blnPrintKonday = False
                ' For rows (D1, K1), (D1, K1), (D1, K2), (D2, K2) as (納品日, 献立日), the output is:
                ' both, neither, 献立日 only, both.
                If strNouday <> strPreNouday Then
                    blnPrintNouday = True
                    blnPrintKonday = True
                Else
                    If strKonday <> strPreKonday Then
                        blnPrintKonday = True
                    End If
                End If

                Call subOutputData(dtRow, blnPrintNouday, blnPrintKonday, False)

                pro_intRowCnt = pro_intRowCnt + 1

                intPreGyousha = intGyousha
                strPreNouday = strNouday
                strPreKonday = strKonday

                ' A False result ends the method at once, without the closing subNewPageLine
                ' below.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If
            Next
            ' Closes the last page; with no rows this still runs, with intRowMax 0.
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

End Class ' clsPrintShnKenshuu_2
