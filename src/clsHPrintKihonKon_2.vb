' Turns the ingredient rows of one basic menu into print records. The header shows the selected
' basic number and menu number, and the query selects the T_献立基本食品 rows for that pair.
' subOvrDataSet walks the rows once, comparing each row's meal type, time slot and dish codes with
' the previous row's to detect breaks. It gathers one record per meal type into pro_PrintInfo,
' which is output and cleared each time it reaches seven entries.
Option Explicit On
Option Strict On

Public Class clsHPrintKihonKon_2
    Inherits clsHPrintKihonKon

    Sub New(prm_form As frmBasePrintOrg)
        Call MyBase.New(prm_form)
    End Sub
    ''' <summary>
    ''' Header columns for the two condition values, both placed on header row 3.
    ''' </summary>
    Protected Enum c_header_col_1
        kihon = 4
        Kondate = 10
    End Enum

    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Call MyBase.subOvrHeadItemSet()
            Dim ROW As Integer = 0
            ROW = 3
            ' Base header items are written first; the basic number then goes to column 4 and the
            ' start menu number to column 10.
            Call subHeadItemSetItem(c_header_col_1.kihon, ROW, pro_srtCdtn.intKihonNo.intNo)
            Call subHeadItemSetItem(c_header_col_1.Kondate, ROW, pro_srtCdtn.intKondate.intS)

        Catch ex As clsShard.ThrowException
            ' A ThrowException from deeper code gets this class and method appended to its route
            ' and is rethrown; any other exception is wrapped in a new ThrowException with the
            ' same location.
            Call ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                    System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim T_献立基本食品 As String = "T_献立基本食品"
            Dim WHERE As String = ""
            Dim WHERE_CHILD As String = ""

            ' Both values are inserted unquoted, e.g. basic number 12 and menu 3 give
            ' T_献立基本食品.献立原案番号 = 12 AND T_献立基本食品.献立番号 = 3.
            WHERE_CHILD = "{1}.献立原案番号 = {0} " & Environment.NewLine
            WHERE = WHERE & String.Format(WHERE_CHILD, _
                    pro_srtCdtn.intKihonNo.intNo, T_献立基本食品)

            WHERE_CHILD = "AND {1}.献立番号 = {0}" & Environment.NewLine
            WHERE = WHERE & String.Format(WHERE_CHILD, _
                    pro_srtCdtn.intKondate.intS, T_献立基本食品)

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print105_khn, "", WHERE)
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

    Protected Overrides Sub subOvrDataSet(prm_dt As DataTable)
        Try
            ' -1 means no previous row, so the first row counts as a break at every level and
            ' nothing is flushed for it.
            Dim int食種区分_zen As Integer = -1
            Dim int時間区分_zen As Integer = -1
            Dim int料理番号_zen As Integer = -1
            Dim int食種区分 As Integer
            Dim int献立番号 As Integer
            Dim int時間区分 As Integer
            Dim int料理番号 As Integer
            Dim int献立枝番 As Integer

            Dim str食種分類 As String

            Dim rowPrintInfo As New clsHPrintKihonKon.srtPrintInfo
            Dim aryPrintInfoRow As New ArrayList
            Dim long行番号 As Long = 0

            Dim rowPrintInfoItem As srtPrintInfoRow


            For i = 0 To prm_dt.Rows.Count - 1
                Dim rowData As DataRow = prm_dt.Rows(i)

                ' A non-numeric code makes Integer.Parse throw, which the catch below wraps.
                int食種区分 = Integer.Parse(CStr(rowData.Item("食種区分")))
                int献立番号 = Integer.Parse(CStr(rowData.Item("献立番号")))
                int時間区分 = Integer.Parse(CStr(rowData.Item("時間区分")))
                int料理番号 = Integer.Parse(CStr(rowData.Item("料理番号")))
                int献立枝番 = Integer.Parse(CStr(rowData.Item("献立枝番")))

                If int食種区分 <> int食種区分_zen Or
                    int時間区分 <> int時間区分_zen Then

                    If int時間区分_zen <> -1 Then
                        ' The finished slot is flushed before a new meal-type record replaces
                        ' rowPrintInfo, so its rows go to the meal type they belong to.
                        Call subSetTimekbnInfo(int時間区分_zen, aryPrintInfoRow, rowPrintInfo.PrintInfo, long行番号)

                    End If

                End If
                If int食種区分 <> int食種区分_zen Then
                    '食種が変わったら、新規に

                    If int食種区分_zen <> -1 Then
                        '現在の食種情報を追加
                        pro_PrintInfo.Add(rowPrintInfo)

                        ' The seventh record on the page triggers output and a new Sheet1 page,
                        ' then the list and the output counters (re-created as elements 0 to 7)
                        ' start over.
                        If pro_PrintInfo.Count >= 7 Then
                            Call subOutputData("")
                            Call subNewPage("Sheet1")

                            pro_PrintInfo.Clear()
                            ReDim pro_intOutputCnt(0 To 7)
                        End If
                    End If

                    '食種名取得
                    str食種分類 = rowData.Item("食種名").ToString

                    rowPrintInfo = Me.fncCreatePrintInfo(CStr(int食種区分), str食種分類)

                    Call Me.subSumEiyo(int食種区分, int献立番号, rowPrintInfo.dblEiyo)

                End If

                If int食種区分 <> int食種区分_zen Or
                    int時間区分 <> int時間区分_zen Then
                    'コースは食種分類・時間分類の場合のみ表示
                    rowPrintInfoItem = Me.fncCreatePrintInfoRow("", clsHPrintKihonKon.c_data_kbn.tmk, rowData)
                    aryPrintInfoRow.Add(rowPrintInfoItem)

                    long行番号 += 1
                End If

                If int食種区分 <> int食種区分_zen Or
                    int時間区分 <> int時間区分_zen Or
                    int料理番号 <> int料理番号_zen Then
                    rowPrintInfoItem = Me.fncCreatePrintInfoRow(rowData.Item("料理名").ToString, clsHPrintKihonKon.c_data_kbn.ryo, rowData)
                    aryPrintInfoRow.Add(rowPrintInfoItem)

                    long行番号 += 2
                End If

                rowPrintInfoItem = Me.fncCreatePrintInfoRow(rowData.Item("呼び名").ToString, clsHPrintKihonKon.c_data_kbn.shn, rowData)
                aryPrintInfoRow.Add(rowPrintInfoItem)
                long行番号 += 1

                int食種区分_zen = int食種区分
                int時間区分_zen = int時間区分
                int料理番号_zen = int料理番号

                ' On False the method returns at once, skipping the pending slot, the current
                ' record and the output.
                If Me.fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            ' The last slot and record need this flush because no break follows the final row;
            ' with no rows the loop never runs and these calls get slot code -1 and the record
            ' created at the top.
            Call subSetTimekbnInfo(int時間区分_zen, aryPrintInfoRow, rowPrintInfo.PrintInfo, long行番号)
            pro_PrintInfo.Add(rowPrintInfo)

            '印刷処理
            Call subOutputData("")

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
