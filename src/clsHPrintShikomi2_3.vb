Imports System.Windows.Forms

''' <summary>
''' This builds the kitchen preparation sheet. It fills a work table of summed quantities per
''' dish, diet and food, then lays the rows out per date, time and cooking-form display order
''' for a derived class to print.
''' </summary>
Public Class clsHPrintShikomi2_3
    Inherits clsBasePrint

    'フィールド 
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' Index 0 is a placeholder. Entries from 1 up give each date's diet columns.
    ''' </summary>
    Protected pro_srtKonSyokushu() As strShokusuInfo
    Protected pro_TimeNm As New System.Collections.ArrayList
    ''' <summary>
    ''' This maps "date-time-order-dish name" to the dish's row slot within its group.
    ''' </summary>
    Protected pro_RyoriIndex As New System.Collections.Hashtable
    ''' <summary>
    ''' This maps "date-time-order" to the number of row slots the group needs.
    ''' </summary>
    Protected pro_TimeRyoMax As New System.Collections.Hashtable
    Protected pro_dv_ytissu As DataView
    Protected Const pro_cShokushuNo_Jyosyoku As Integer = 1
    Protected Const pro_conTimekbnMax As Integer = 7
    Protected Const pro_cCol_Num As Integer = 6
    Protected Const pro_cColIntervalTotal As Integer = 6
    Protected Const pro_cColIntervalName As Integer = 3
    Protected Const pro_cSiyouryouTani As Integer = 1
    Protected Const pro_cSiyouryouTanig As Integer = 0
    Protected Const pro_cMH_Kasyokuryou As String = "可(g)"
    Protected Const pro_cMH_TShiyouryou As String = "総使用量"
    Protected Const pro_cMH_Shiyouryou As String = "使用量"
    Protected Const pro_cMH_Total As String = "合計"

    Protected Const pro_cKanzanNmKg_01 As String = "Kg"
    Protected Const pro_cKanzanNmKg_02 As String = "KG"
    Protected Const pro_cKanzanNmKg_03 As String = "kg"
    Protected Const pro_cKanzanNmg_01 As String = "g"
    Protected Const pro_cRowTimFontPoint As Double = 11
    Protected Const pro_cRowTotalFontPoint As Double = 10


    Protected pro_clsHPrintFunc As clsHPrintFunc

    Protected pro_intCol_title As Integer               'タイトルcol
    Protected pro_intCol_shisetsu As Integer            '施設col
    Protected pro_intCol_kondate As Integer             '献立col
    Protected pro_intCol_koneda As Integer              '献立枝番col
    Protected pro_intCol_print_date As Integer         '印刷日col
    Protected pro_intCol_ouin As Integer
    Protected pro_intCol_ouin_offx As Integer           '応印オフセットx
    Protected pro_intCol_ouin_offy As Integer           '応印オフセットy

    Protected pro_intCol_max As Integer                 '最大col

    Protected pro_ChouriDispMin As Integer
    Protected pro_ChouriDispMax As Integer

    Protected Structure srtCdtn
        Dim srtShisetsu As clsBasePrint.CdtnSub_No
        Dim srtEda As clsBasePrint.CdtnSub_No
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt
        Dim intTimeKbn() As Integer
        Dim blnAlrMark As Boolean
        Dim strGmnNm As String
        Dim ePrintKind As clsEnum.e_print_kind
        Dim blnSum As Boolean
    End Structure

    Protected Structure strOutPut
        Dim strShisetuNm As String
        Dim strOutPutData() As strOutPut2
    End Structure
    Protected Structure strOutPut2
        Dim strKonDate As String
        Dim strKonDateNormal As String
        ''' <summary>
        ''' strTimeInfo is indexed by time code (1 to 7) and cooking-form display order.
        ''' </summary>
        Dim strTimeInfo(,) As strOutPut3
        Dim intOutRow As Integer
        Dim strSyokusyuNm() As String
    End Structure

    Protected Structure strOutPut3
        Dim strTimeNm As String
        Dim strRyouri() As strOutPut4
        Dim intMaxRowCnt() As Integer
    End Structure

    Protected Structure strOutPut4
        ''' <summary>
        ''' strSyokusyu is sized twice the diet count: per-diet data first, then the mirror
        ''' entries.
        ''' </summary>
        Dim strSyokusyu() As strOutPut5
        Dim intSyokusu() As Integer
    End Structure

    Protected Structure strOutPut5
        Dim strRyouriNm As String
        Dim intSyokusu As Integer
        Dim intSyokusuTtl As Integer
        Dim strShn() As strShnInfo
        Dim blnExist As Boolean
    End Structure

    Protected Structure strShnInfo
        Dim strSyokuhinNm As String
        Dim intShnGun As Integer                        '食品群
        Dim intShnCode As Integer                       '食品コード
        Dim strShnEda As String                         '食品枝番
        Dim dblHitoriBun As Double                      '一人分量
        Dim decSiyoryo As Decimal                       '使用量
        Dim strTani As String                           '単位
        Dim dblHitoriBunTtl As Double                      '一人分量
        Dim decSiyoryoTtl As Decimal                       '使用量
        Dim strTaniTtl As String                           '単位
        Dim blnAlrFlg As Boolean                        'アレルギー
        Dim blnSum As Boolean                    '統合表示

        Dim intTani As Integer                          '使用量単位
        Dim dblKanzan As Double                         '単位換算
        Dim intSumRenban As Integer                      '集計用連番
    End Structure

    Protected Structure strKonDateInfo
        Dim strKonDate As String
        Dim blnPrint As Boolean
    End Structure

    Protected Structure strShokusuInfo
        Dim intColShokushu() As Integer
        Dim strColShokushuNm() As String
        Dim intShokushuCnt As Integer
    End Structure

    Protected Enum c_list2_common
        col_shs_max = 6
        row_start_header = 3
        row_start_m_header = 6
        row_start_item = 8
        ''' <summary>
        ''' Rows per page. row_max_m is the limit subPageFormat uses before inserting rows.
        ''' </summary>
        row_max = 64            '1ページの表示用行数
        row_max_m = 57          '1ページの 1食あたりの表示用行数　献立名も一緒に印刷の場合
        row_max_m_2 = 60          '1ページの 1食あたりの表示用行数　献立名を印刷しない場合
    End Enum

    'コンストラクタ
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
    ''' <summary>
    ''' This only stores the conditions. The time code array is kept by reference, so later
    ''' changes by the caller are seen here.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                           ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                           ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                           ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                           ByVal prm_intTimeKbn() As Integer, _
                           ByVal prm_blnAlrMark As Boolean, _
                           ByVal prm_strGmnNm As String, _
                           ByVal prm_ePrintKind As clsEnum.e_print_kind, _
                           ByVal prm_blnSum As Boolean)

        '施設情報
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        '枝番
        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm
        '期間
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        '献立表形式用（食数表を印刷）
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn
        'アレルギーマーク
        pro_srtCdtn.blnAlrMark = prm_blnAlrMark
        '画面名称
        pro_srtCdtn.strGmnNm = prm_strGmnNm

        pro_srtCdtn.ePrintKind = prm_ePrintKind

        pro_srtCdtn.blnSum = prm_blnSum

    End Sub
#Region "レポート設定"
    '前準備
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            ' The base initialisation runs before the start row is set to row_start_item (8).
            fncOvrInitBefore = MyBase.fncOvrInitBefore()


            '開始行の設定
            subSetRowStart(c_list2_common.row_start_item)
            Return fncOvrInitBefore

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

#End Region

#Region "データセット"
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Dim wstrJyoke_1 As String = ""
        Dim wstrJyoke_2 As String = " {2}.献立日 BETWEEN '{0}' AND '{1}' " & Environment.NewLine
        Dim wstrJyoke_3 As String = "AND {1}.時間区分 IN ({0}) " & Environment.NewLine
        Dim wstrTimeKbn As String = ""
        Dim wstrWkTable As String = clsShard.pub_strWkPlace & "W_仕込表２集計"

        Dim Sql As String = ""

        Try

            ' The blank entry goes in first so the first name read from M_時間区分 lands at index
            ' 1.
            pro_TimeNm.Add("")

            Using dtMstRow As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_timekbn, "", "", "", "", "", clsEnum.e_db_kind.mami)
                For intIdx As Integer = 0 To dtMstRow.Rows.Count - 1
                    pro_TimeNm.Add(dtMstRow.Rows(intIdx).Item("時間区分名"))
                Next
            End Using

            '各表の使用量算出処理
            pro_clsCom.subInsUseRyoCalc(pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, "", CType(-1, clsEnum.e_hacchu_kbn), True, False, True)

            ' subInsUseRyoCalc runs first because the grouping query reads this work table.
            Dim wstrUseRyoCalcTbl As String = clsShard.pub_strWkPlace & "W_使用量計算"
            Dim sqlArrayDel() As String = Nothing
            Dim inti As Integer = -1
            Dim wstrSqlHead As String = ""

            wstrSqlHead = "SELECT 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, SUM(使用量g1 + 使用量g2 + 使用量g3 + 使用量g4 + 使用量g5) [使用量], MIN(料理内表示番号) 料理内表示番号 " & vbCrLf
            wstrSqlHead = wstrSqlHead & "FROM [{0}] " & vbCrLf
            wstrSqlHead = wstrSqlHead & "GROUP BY 施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号 "
            wstrSqlHead = String.Format(wstrSqlHead, wstrUseRyoCalcTbl)

            Dim dtMainData As DataTable = pro_clsDb.fncGetQueryData(wstrSqlHead, "", clsEnum.e_db_kind.mami)
            Try
                ' Both statements match one dish by facility, time, diet, branch, date and
                ' dish number, the same key as the GROUP BY above.
                Dim wstrGetSyuryoDelete As String = "DELETE FROM [{0}] WHERE 施設番号={1} AND 時間区分={2} AND 食種区分={3} AND 献立枝番={4} AND 献立日='{5}' AND 料理番号={6} "
                ' Every other dish keeps its head counts only on its first record. Records
                ' with a higher 料理内表示番号 get 人数1 to 人数5 set to 0, so a later SUM of 人数 counts
                ' the dish once. For example, a dish with records 1, 2 and 3 keeps its counts
                ' on record 1 and has records 2 and 3 zeroed.
                Dim wstrGetSyuryoUpdate As String = "UPDATE [{0}] SET 人数1=0,人数2=0,人数3=0,人数4=0,人数5=0 WHERE 施設番号={1} AND 時間区分={2} AND 食種区分={3} AND 献立枝番={4} AND 献立日='{5}' AND 料理番号={6} AND 料理内表示番号>{7} "
                For intIdx As Integer = 0 To dtMainData.Rows.Count - 1
                    ' The 使用量 alias summed over the five gram columns is read through
                    ' pro_cMH_Shiyouryou. A dish whose total is 0 has all of its rows deleted
                    ' from the work table rather than zeroed.
                    If dtMainData.Rows(intIdx).Item(pro_cMH_Shiyouryou) = 0 Then
                        '原価調理で０指定の料理は、作業日のレシピも全て終了する
                        inti = inti + 1
                        ReDim Preserve sqlArrayDel(inti)
                        sqlArrayDel(inti) = String.Format(wstrGetSyuryoDelete, wstrUseRyoCalcTbl, dtMainData.Rows(intIdx).Item("施設番号") _
                        , dtMainData.Rows(intIdx).Item("時間区分"), dtMainData.Rows(intIdx).Item("食種区分"), dtMainData.Rows(intIdx).Item("献立枝番") _
                        , dtMainData.Rows(intIdx).Item("献立日"), dtMainData.Rows(intIdx).Item("料理番号"))
                    Else
                        '原価調理以外で未終了の料理は、最終レコードを終了とする
                        inti = inti + 1
                        ReDim Preserve sqlArrayDel(inti)
                        sqlArrayDel(inti) = String.Format(wstrGetSyuryoUpdate, wstrUseRyoCalcTbl, dtMainData.Rows(intIdx).Item("施設番号") _
                            , dtMainData.Rows(intIdx).Item("時間区分"), dtMainData.Rows(intIdx).Item("食種区分"), dtMainData.Rows(intIdx).Item("献立枝番") _
                            , dtMainData.Rows(intIdx).Item("献立日"), dtMainData.Rows(intIdx).Item("料理番号"), dtMainData.Rows(intIdx).Item("料理内表示番号"))
                    End If

                Next
            Finally
                If Not dtMainData Is Nothing Then
                    dtMainData.Dispose()
                End If
            End Try

            If Not IsNothing(sqlArrayDel) Then
                ' All deletes and updates go out in one call. When the grouped query returned
                ' no rows the array stays Nothing and nothing is executed.
                pro_clsDb.fncDbExec(sqlArrayDel, "", Nothing, 1, 10, clsEnum.e_db_kind.mami)
            End If

            'WKテーブルの作成
            Dim strWorkTime As String = pro_clsDate.fncGetAddDateYYYYMMDD(pro_srtCdtn.srtDate.strE, 5, DateInterval.Day)
            ' pro_dv_ytissu has to be loaded before subOvrMakeWkTbl, which filters it for the
            ' meal-count totals. Its date span runs five days past the end date.
            pro_dv_ytissu = pro_clsCom.fncGetSsuDvEx(pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtDate.strS, strWorkTime, 0, 0, -1, False, True)
            subOvrMakeWkTbl(wstrWkTable, pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, pro_srtCdtn.srtEda.intNo, pro_srtCdtn.blnSum)

            ' The WHERE text built here names the table WKSS. Every query that reuses
            ' wstrJyoke_1, including the one in subSetRyoDispPositionMain, has to alias the
            ' work table WKSS.
            Dim wstrWkSumShokuTbl As String = "WKSS"
            wstrJyoke_1 &= String.Format(wstrJyoke_2, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, wstrWkSumShokuTbl)

            ' When no time codes are given, or the array is empty, no time filter is added and
            ' all times are included.
            If Not IsNothing(pro_srtCdtn.intTimeKbn) Then
                wstrTimeKbn = String.Join(",", pro_srtCdtn.intTimeKbn)
                If wstrTimeKbn <> "" Then
                    wstrJyoke_1 &= String.Format(wstrJyoke_3, wstrTimeKbn, wstrWkSumShokuTbl)
                End If
            End If

            Sql = ""
            Sql = "SELECT WKSS.献立日 " & Environment.NewLine
            Sql = Sql & ", WKSS.時間区分 " & Environment.NewLine
            Sql = Sql & ", WKSS.食種区分 " & Environment.NewLine
            Sql = Sql & ", WKSS.調理形態表示順 " & Environment.NewLine
            Sql = Sql & ", WKSS.料理番号" & Environment.NewLine
            Sql = Sql & ", WKSS.料理名 " & Environment.NewLine
            Sql = Sql & ", WKSS.食品群 " & Environment.NewLine
            Sql = Sql & ", WKSS.食品コード " & Environment.NewLine
            Sql = Sql & ", WKSS.食品枝番 " & Environment.NewLine
            ' NULL names and units become empty strings, so later ToString calls and
            ' comparisons never see DBNull.
            Sql = Sql & ", CASE WHEN SM.呼び名 IS NULL THEN '' ELSE SM.呼び名 END [呼び名] " & Environment.NewLine
            Sql = Sql & ", WKSS.一人分量g " & Environment.NewLine
            Sql = Sql & ", WKSS.使用量単位 " & Environment.NewLine
            Sql = Sql & ", WKSS.合計使用量 " & Environment.NewLine                      '合計使用量
            Sql = Sql & ", WKSS.合計使用量g " & Environment.NewLine                      '合計使用量
            Sql = Sql & ", WKSS.食数 " & Environment.NewLine                               '食数
            Sql = Sql & ", WKSS.食数時間計 " & Environment.NewLine
            Sql = Sql & ", WKSS.料理表示順 " & Environment.NewLine                      '料理表示順
            Sql = Sql & ", WKSS.食品表示順 " & Environment.NewLine                      '食品表示順
            Sql = Sql & ", WKSS.集計用連番 " & Environment.NewLine      '集計用連番
            Sql = Sql & ", CASE WHEN SKS.食種名 IS NULL THEN '' ELSE SKS.食種名 END [食種名]" & Environment.NewLine
            Sql = Sql & ", CASE WHEN EXISTS( " & Environment.NewLine
            Sql = Sql & "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA " & Environment.NewLine
            Sql = Sql & "     INNER JOIN M_アレルギー項目 MAK ON MA.アレルギー項目コード = MAK.アレルギー項目コード " & Environment.NewLine
            Sql = Sql & "     WHERE WKSS.食品群 = MA.食品群 AND WKSS.食品コード = MA.食品コード AND WKSS.食品枝番 = MA.食品枝番 AND MAK.表示フラグ = 1) " & Environment.NewLine
            Sql = Sql & "     THEN '1' ELSE '0' END [アレルギーフラグ] " & Environment.NewLine
            Sql = Sql & ", CASE WHEN EXISTS( " & Environment.NewLine
            Sql = Sql & "     SELECT MA.アレルギー項目コード FROM M_複合食品 FS " & Environment.NewLine
            Sql = Sql & "     INNER JOIN M_アレルギー食品 MA ON MA.食品群=FS.構成食品群 AND MA.食品コード=FS.構成食品コード AND MA.食品枝番=FS.構成食品枝番 " & Environment.NewLine
            Sql = Sql & "     INNER JOIN M_アレルギー項目 MAK ON MA.アレルギー項目コード = MAK.アレルギー項目コード " & Environment.NewLine
            Sql = Sql & "     WHERE  WKSS.食品群 = FS.食品群 AND WKSS.食品コード = FS.食品コード AND WKSS.食品枝番 = FS.食品枝番 AND MAK.表示フラグ = 1) " & Environment.NewLine
            Sql = Sql & "     THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " & Environment.NewLine
            Sql = Sql & ", CASE WHEN WKSS.使用量単位 = 1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" & Environment.NewLine
            Sql = Sql & "       WHEN WKSS.使用量単位 = 2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" & Environment.NewLine
            Sql = Sql & "       WHEN WKSS.使用量単位 = 3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" & Environment.NewLine
            Sql = Sql & "       WHEN WKSS.使用量単位 = 4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" & Environment.NewLine
            Sql = Sql & "  ELSE '' END [使用量単位名] " & Environment.NewLine
            Sql = Sql & ", CASE WHEN JKN.時間区分名 IS NULL THEN '' ELSE JKN.時間区分名 END [時間区分名]" & Environment.NewLine
            ' A missing conversion factor defaults to 1, so quantities pass through unchanged.
            Sql = Sql & ", CASE WHEN WKSS.使用量単位 = 1 THEN (CASE WHEN SM.換算1 IS NULL THEN 1 ELSE SM.換算1 END)" & Environment.NewLine
            Sql = Sql & "       WHEN WKSS.使用量単位 = 2 THEN (CASE WHEN SM.換算2 IS NULL THEN 1 ELSE SM.換算2 END)" & Environment.NewLine
            Sql = Sql & "       WHEN WKSS.使用量単位 = 3 THEN (CASE WHEN SM.換算3 IS NULL THEN 1 ELSE SM.換算3 END)" & Environment.NewLine
            Sql = Sql & "       WHEN WKSS.使用量単位 = 4 THEN (CASE WHEN SM.換算4 IS NULL THEN 1 ELSE SM.換算4 END)" & Environment.NewLine
            Sql = Sql & "  ELSE 1 END [使用量換算] " & Environment.NewLine           '使用量換算
            ' The flag is 1 when the row's date and diet have no active calendar entry in the
            ' group and its 料理番号 is above 5000. subOvrDataSet uses these pairs to add diet
            ' columns.
            Sql = Sql & ", CASE WHEN KC.献立日 IS NULL AND 料理番号>5000 THEN 1 ELSE 0 END [前調理実施フラグ]  " & Environment.NewLine
            Sql = Sql & " FROM [{0}] WKSS " & Environment.NewLine
            Sql = Sql & " LEFT JOIN M_食品 SM " & Environment.NewLine
            Sql = Sql & "       ON WKSS.食品群 = SM.食品群" & Environment.NewLine
            Sql = Sql & "       AND WKSS.食品コード = SM.食品コード" & Environment.NewLine
            Sql = Sql & "       AND WKSS.食品枝番 = SM.食品枝番" & Environment.NewLine
            Sql = Sql & " LEFT JOIN M_食種 SKS " & Environment.NewLine
            Sql = Sql & "       ON WKSS.食種区分 = SKS.食種区分" & Environment.NewLine
            Sql = Sql & " LEFT JOIN M_時間区分 JKN " & Environment.NewLine
            Sql = Sql & "       ON WKSS.時間区分 = JKN.時間区分" & Environment.NewLine
            Sql = Sql & " LEFT JOIN (SELECT DISTINCT 献立日, 食種区分 FROM T_献立カレンダー  " & Environment.NewLine
            Sql = Sql & String.Format("       WHERE 施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={0}) and 献立日 BETWEEN '{1}' AND '{2}' AND 実施フラグ=1) KC " & Environment.NewLine, pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)
            Sql = Sql & "       ON WKSS.献立日=KC.献立日 and WKSS.食種区分=KC.食種区分" & Environment.NewLine

            Sql = Sql & "WHERE " & wstrJyoke_1 & Environment.NewLine

            ' This order groups rows by date first, which the date collection in subOvrDataSet
            ' depends on.
            Sql = Sql & " ORDER BY WKSS.献立日 " & Environment.NewLine
            Sql = Sql & "        , WKSS.時間区分 " & Environment.NewLine
            Sql = Sql & "        , WKSS.食種区分 " & Environment.NewLine
            Sql = Sql & "        , WKSS.調理形態表示順 " & Environment.NewLine
            Sql = Sql & "        , WKSS.料理表示順 " & Environment.NewLine
            Sql = Sql & "        , WKSS.食品表示順 " & Environment.NewLine

            Sql = String.Format(Sql, wstrWkTable)

            fncOvrGetDataTable = pro_clsDb.fncGetQueryData(Sql, "", clsEnum.e_db_kind.mami)

            ' This must run while the work table still exists, before the Finally block drops
            ' it. It fills pro_RyoriIndex and pro_TimeRyoMax, which subOvrDataSet relies on.
            subSetRyoDispPositionMain(wstrWkTable, wstrJyoke_1)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            ' The work table is dropped on success and on error alike.
            pro_clsCom.subDropWkTable(wstrWkTable, "", clsEnum.e_db_kind.mami)
        End Try
    End Function
    Private Sub subSetRyoDispPositionMain(ByVal prm_strTblName As String, ByVal prm_strWhere As String)

        Dim blnMulti As Boolean
        Dim wintChouriDaiNo As Integer
        Dim wstrKonDate As String
        Dim wstrKonDateBfr As String

        Dim wsql As String
        Dim wsql2 As String
        Dim wintSfnRow As Integer
        Dim wintShokushu As Integer
        Dim wintT_TimeKbn As Integer
        Dim wintT_ChouriDai As Integer
        Dim wintT_RyoriRyoriNo As Integer
        Dim wintListRow As Integer
        Dim wintSyuuryouFlg As Integer
        Dim wintRowCntTmp As Integer
        Try
            wsql = ""
            wsql2 = ""
            wintSfnRow = 0
            wintChouriDaiNo = 0
            wstrKonDate = ""
            wstrKonDateBfr = ""
            wintShokushu = 0               ''2012-10-18
            wintT_TimeKbn = 0               ''2012-10-18
            wintT_ChouriDai = 0               ''2012-10-18
            wintT_RyoriRyoriNo = 0               ''2012-10-18
            wintListRow = 0
            wintSyuuryouFlg = 0
            wintRowCntTmp = 0
            blnMulti = False

            '調理形態表示順の最小値、最大値の取得
            wsql = ""
            ' The upper bound is fixed at 9915 rather than read from M_調理形態. The layout arrays
            ' and loops use this value as their last display order.
            wsql = "SELECT MIN(表示順) AS 最小値, 9915 AS 最大値 FROM M_調理形態"
            Using wdt As DataTable = pro_clsDb.fncGetQueryData(wsql, "", clsEnum.e_db_kind.mami)
                pro_ChouriDispMin = wdt.Rows(0)("最小値")
                pro_ChouriDispMax = wdt.Rows(0)("最大値")
            End Using

            wsql = ""
            '原価調理の行数を算出する
            wsql = "SELECT A.献立日, A.時間区分, A.食種区分, A.表示順, COUNT(A.料理名) AS 登録数" & vbCrLf
            ' The inner query reduces rows to distinct dish names, so 登録数 is the number of
            ' dishes per date, time, diet and display order.
            wsql = wsql & " FROM (" & vbCrLf
            wsql = wsql & " SELECT WKSS.時間区分, WKSS.食種区分, WKSS.献立日, WKSS.調理形態表示順 [表示順], WKSS.料理名" & vbCrLf
            wsql = wsql & " FROM [{0}] WKSS " & vbCrLf        '2012-10-19
            wsql = wsql & " WHERE " & prm_strWhere & vbCrLf
            wsql = wsql & " GROUP BY WKSS.時間区分, WKSS.食種区分, WKSS.献立日, WKSS.調理形態表示順, WKSS.料理名" & vbCrLf
            wsql = wsql & " ) A" & vbCrLf
            wsql = wsql & " GROUP BY A.時間区分, A.食種区分, A.献立日, A.表示順" & vbCrLf
            wsql = wsql & " ORDER BY A.献立日, A.時間区分, A.表示順, A.食種区分" & vbCrLf

            wsql = String.Format(wsql, prm_strTblName)

            Using wdt As DataTable = pro_clsDb.fncGetQueryData(wsql, "", clsEnum.e_db_kind.mami)
                If wdt.Rows.Count > 0 Then

                    For intIdx As Integer = 0 To wdt.Rows.Count - 1
                        '時間区分
                        wintT_TimeKbn = wdt.Rows(intIdx)("時間区分")
                        '食種区分
                        wintShokushu = wdt.Rows(intIdx)("食種区分")
                        '献立日
                        wstrKonDate = wdt.Rows(intIdx)("献立日")
                        '表示順
                        wintT_ChouriDai = wdt.Rows(intIdx)("表示順")
                        '料理数
                        wintT_RyoriRyoriNo = wdt.Rows(intIdx)("登録数")

                        ' This is a control break on date, time and display order; a change of
                        ' diet alone does not break. The finished group is laid out one way if
                        ' no diet in it had more than one dish name, and the other way
                        ' otherwise. The check needs the query ordered by date, time, 表示順,
                        ' then diet.
                        If (intIdx > 0) And _
                            (wintListRow <> wintT_TimeKbn OrElse wstrKonDateBfr <> wstrKonDate OrElse _
                             wintSfnRow <> wintT_ChouriDai) Then

                            If Not blnMulti Then
                                '単一処理
                                subSetRyoDispPositionOne(prm_strTblName, wintListRow, wstrKonDateBfr, wintSfnRow)
                            Else
                                '複数処理
                                subSetRyoDispPositionMulti(prm_strTblName, wintListRow, wstrKonDateBfr, wintSfnRow)
                            End If
                            blnMulti = False
                        End If
                        ' wintListRow holds the previous row's 時間区分, wstrKonDateBfr its 献立日
                        ' and wintSfnRow its 表示順. These are compared against the next row.
                        wintListRow = wintT_TimeKbn
                        wintSyuuryouFlg = wintShokushu
                        wstrKonDateBfr = wstrKonDate
                        wintSfnRow = wintT_ChouriDai
                        wintRowCntTmp = wintT_RyoriRyoriNo

                        If wintRowCntTmp > 1 Then
                            blnMulti = True
                        End If

                    Next intIdx

                    ' The last group never meets a break inside the loop, so it is laid out
                    ' here. It runs only when at least one row was returned.
                    If Not blnMulti Then
                        '単一処理
                        subSetRyoDispPositionOne(prm_strTblName, wintListRow, wstrKonDateBfr, wintSfnRow)
                    Else
                        '複数処理
                        subSetRyoDispPositionMulti(prm_strTblName, wintListRow, wstrKonDateBfr, wintSfnRow)
                    End If
                End If

            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    '単一処理
    Private Sub subSetRyoDispPositionOne(ByVal prm_strTblName As String, ByVal prm_intTimeKbn As Integer, ByVal prm_strKonDate As String, ByVal prm_ChouriDai As Integer)

        Dim wstrSql As String
        Dim wstrWhere As String

        Dim wstrRyouriNm As String
        Dim wstrHashKey As String

        Dim wintRowCnt As Integer
        Try
            wstrSql = ""
            wstrWhere = ""
            wstrRyouriNm = ""
            wstrHashKey = ""
            wintRowCnt = 0

            ' In this layout every dish name of the group gets row slot 1, because each diet
            ' has at most one dish here. Diet A's dish and diet B's dish print on the same row
            ' side by side.
            wintRowCnt = 1
            wstrSql = ""

            wstrSql = "SELECT 料理名, 料理表示順 " & vbCrLf
            wstrSql = wstrSql & "FROM [{0}]  " & vbCrLf
            wstrSql = wstrSql & "WHERE {1}  " & vbCrLf
            wstrSql = wstrSql & "GROUP BY 料理名, 料理表示順 " & vbCrLf
            wstrSql = wstrSql & "ORDER BY 料理表示順 "
            wstrWhere = "時間区分 = {0} AND 献立日 = '{1}' AND 調理形態表示順 = {2}"
            wstrWhere = String.Format(wstrWhere, prm_intTimeKbn, prm_strKonDate, prm_ChouriDai)

            'sql実行
            wstrSql = String.Format(wstrSql, prm_strTblName, wstrWhere)
            Using wdt As DataTable = pro_clsDb.fncGetQueryData(wstrSql, "", clsEnum.e_db_kind.mami)
                For intIdx As Integer = 0 To wdt.Rows.Count - 1
                    wstrRyouriNm = wdt.Rows(intIdx)("料理名")
                    ' The key text "date-time-order-name" has to match the key built in
                    ' subOvrDataSet character for character, or the lookup there misses.
                    wstrHashKey = String.Format("{0}-{1}-{2}-{3}", prm_strKonDate, prm_intTimeKbn, prm_ChouriDai, wstrRyouriNm)
                    If pro_RyoriIndex.ContainsKey(wstrHashKey) = False Then
                        pro_RyoriIndex(wstrHashKey) = wintRowCnt
                    End If

                Next
            End Using

            wstrHashKey = String.Format("{0}-{1}-{2}", prm_strKonDate, prm_intTimeKbn, prm_ChouriDai)
            If pro_TimeRyoMax.ContainsKey(wstrHashKey) = False Then
                pro_TimeRyoMax(wstrHashKey) = wintRowCnt
            Else
                ' Hashtable values are Object, so this comparison is late-bound.
                If pro_TimeRyoMax(wstrHashKey) < wintRowCnt Then
                    pro_TimeRyoMax(wstrHashKey) = wintRowCnt
                End If
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    '複数処理
    Private Sub subSetRyoDispPositionMulti(ByVal prm_strTblName As String, ByVal prm_intTimeKbn As Integer, ByVal prm_strKonDate As String, ByVal prm_ChouriDai As Integer)
        Dim wstrSql As String
        Dim wstrWhere As String

        Dim wstrRyouriNm As String
        Dim wstrHashKey As String

        Dim wintRowCnt As Integer
        Try
            wstrSql = ""
            wstrWhere = ""
            wstrRyouriNm = ""
            wstrHashKey = ""
            wintRowCnt = 0

            wstrSql = ""

            wstrSql = "SELECT 料理名, 料理表示順 " & vbCrLf
            wstrSql = wstrSql & "FROM [{0}]  " & vbCrLf
            wstrSql = wstrSql & "WHERE {1}  " & vbCrLf
            wstrSql = wstrSql & "GROUP BY 料理名, 料理表示順 " & vbCrLf
            wstrSql = wstrSql & "ORDER BY 料理表示順 "
            wstrWhere = "時間区分 = {0} AND 献立日 = '{1}' AND 調理形態表示順 = {2}"
            wstrWhere = String.Format(wstrWhere, prm_intTimeKbn, prm_strKonDate, prm_ChouriDai)

            'sql実行
            wstrSql = String.Format(wstrSql, prm_strTblName, wstrWhere)
            Using wdt As DataTable = pro_clsDb.fncGetQueryData(wstrSql, "", clsEnum.e_db_kind.mami)
                For intIdx As Integer = 0 To wdt.Rows.Count - 1
                    wstrRyouriNm = wdt.Rows(intIdx)("料理名")
                    wstrHashKey = String.Format("{0}-{1}-{2}-{3}", prm_strKonDate, prm_intTimeKbn, prm_ChouriDai, wstrRyouriNm)
                    If pro_RyoriIndex.ContainsKey(wstrHashKey) = False Then
                        ' Distinct dish names are numbered 1, 2, 3 in 料理表示順 order. A name
                        ' already indexed keeps its slot and does not advance the count.
                        wintRowCnt = wintRowCnt + 1
                        pro_RyoriIndex(wstrHashKey) = wintRowCnt
                    End If

                Next
                ' The slot count for the group is kept at its largest value, since the arrays
                ' in subInitPrintAreaOutPut3 are sized from it.
                wstrHashKey = String.Format("{0}-{1}-{2}", prm_strKonDate, prm_intTimeKbn, prm_ChouriDai)
                If pro_TimeRyoMax.ContainsKey(wstrHashKey) = False Then
                    pro_TimeRyoMax(wstrHashKey) = wintRowCnt
                Else
                    If pro_TimeRyoMax(wstrHashKey) < wintRowCnt Then
                        pro_TimeRyoMax(wstrHashKey) = wintRowCnt
                    End If
                End If

            End Using


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
#End Region

#Region "帳票の出力"
    'ヘッダー項目の設定
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim wintRow As Integer = 0
            ' The header takes rows 3 to 5: title, then facility, then branch and print date
            ' on the same row.
            wintRow = c_list2_common.row_start_header
            'タイトル
            subHeadItemSetTitle(pro_intCol_title, wintRow, "")
            '応印
            subHeadItemSetOuin_S(pro_intCol_ouin, 1, pro_intCol_ouin_offx, pro_intCol_ouin_offy)
            '施設
            wintRow = wintRow + 1
            subHeadItemSetItem(pro_intCol_shisetsu, wintRow, pro_srtCdtn.srtShisetsu.strNm, False)
            '献立枝番
            wintRow = wintRow + 1
            subHeadItemSetItem(pro_intCol_koneda, wintRow, pro_srtCdtn.srtEda.strNm, False)
            '印刷日
            subHeadItemSetPrintDate(pro_intCol_print_date, wintRow)
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    '   データソース、表示順設定
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Dim wintGrpCnt As Integer
        Dim wintKonCnt As Integer
        Dim wstrRowKonDate As String
        Dim wstrKonDateNormal As String
        Dim wstrKonDateJp As String
        Dim wstrKonDateInfo() As strKonDateInfo
        Dim strTimeKbn() As String
        Dim strOutput As strOutPut

        Dim wstrWhere As String
        Dim wstrWhere2 As String
        Dim wstrOrder As String
        Dim wstrSort As String
        Dim wstrWhere_WkTbl As String
        Dim wstrHashKey As String
        Dim wstrRyoriName As String

        Dim wintShoku As Integer
        Dim wintChouriDispJun As Integer
        Dim wintChouriIdx As Integer
        Dim wintRyoriNo As Integer
        Dim wintSyokusu As Integer
        Dim wintSyokusuTimeTtl As Integer
        Dim wintTimeKbnMaxRow As Integer
        Dim wintShnCnt As Integer
        Dim wintLastKonRow As Integer
        Dim wintRyoriIdx As Integer
        Dim intRyori As Integer

        Try

            wintGrpCnt = 0             ' 仕込日 / 食事区分のカウント
            wstrKonDateNormal = ""
            wstrRowKonDate = ""
            wintKonCnt = 0
            wstrKonDateJp = ""         ' 仕込日(和暦・漢字)
            strTimeKbn = New String() {}
            wstrWhere = ""             ' Where句       2012-10-16

            '食種の項目見出し
            If UBound(pro_srtCdtn.intTimeKbn, 1) + 1 < 2 Then
                ' １つ選択時は添字1にその時間区分
                ReDim strTimeKbn(1)
                strTimeKbn(1) = pro_srtCdtn.intTimeKbn(0).ToString
            Else
                ' ３つ以上選択時は選択された時間区分を全て読む
                ReDim strTimeKbn(UBound(pro_srtCdtn.intTimeKbn, 1) + 1)
                For intTime As Integer = 1 To UBound(pro_srtCdtn.intTimeKbn, 1) + 1
                    strTimeKbn(intTime) = pro_srtCdtn.intTimeKbn(intTime - 1).ToString
                Next
            End If

            ' Distinct dates are collected in row order, 1-based with index 0 unused. This
            ' relies on the data table being ordered by 献立日.
            Erase wstrKonDateInfo
            For konIdx As Integer = 0 To prm_dt.Rows.Count - 1
                wstrKonDateNormal = prm_dt.Rows(konIdx).Item("献立日")
                If wstrKonDateNormal <> wstrRowKonDate Then
                    wintKonCnt = wintKonCnt + 1
                    ReDim Preserve wstrKonDateInfo(wintKonCnt)
                    wstrKonDateInfo(wintKonCnt).strKonDate = wstrKonDateNormal
                    wstrKonDateInfo(wintKonCnt).blnPrint = False
                End If
                wstrRowKonDate = wstrKonDateNormal
            Next

            strOutput.strShisetuNm = pro_srtCdtn.srtShisetsu.strNm

            ' Index 0 is a placeholder with zero diets. Entries from 1 up run parallel to
            ' wstrKonDateInfo.
            Erase pro_srtKonSyokushu
            ReDim pro_srtKonSyokushu(0)
            pro_srtKonSyokushu(0).strColShokushuNm = Nothing
            pro_srtKonSyokushu(0).intColShokushu = Nothing

            ReDim pro_srtKonSyokushu(0).strColShokushuNm(0)
            ReDim pro_srtKonSyokushu(0).intColShokushu(0)

            pro_srtKonSyokushu(0).intShokushuCnt = 0

            Dim wstrSqlHead As String = ""
            Dim wstrKonNmWhere As String

            ' The diets for each date's columns are those with an active calendar entry for
            ' the order group. The UNION ALL lines add date and diet pairs from rows flagged
            ' 前調理実施フラグ. DISTINCT removes pairs that come from both sources.
            wstrSqlHead = "SELECT DISTINCT A.*, SY.食種名 " & vbCrLf
            wstrSqlHead = wstrSqlHead & "FROM ( " & vbCrLf
            wstrSqlHead = wstrSqlHead & "  SELECT TKC.献立日, SSY.食種区分 " & vbCrLf
            wstrSqlHead = wstrSqlHead & "  FROM M_施設食種 SSY " & vbCrLf
            wstrSqlHead = wstrSqlHead & "  INNER JOIN T_献立カレンダー TKC ON TKC.施設番号 = SSY.施設番号 AND TKC.食種区分 = SSY.食種区分 " & vbCrLf
            wstrSqlHead = wstrSqlHead & String.Format("WHERE SSY.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={0}) AND TKC.献立日 BETWEEN '{1}' AND '{2}' AND TKC.実施フラグ = 1 " & vbCrLf, pro_srtCdtn.srtShisetsu.intNo, wstrKonDateInfo(1).strKonDate, wstrKonDateInfo(UBound(wstrKonDateInfo)).strKonDate)

            Dim viewkonnm As New DataView(prm_dt)
            viewkonnm.RowFilter = String.Format("前調理実施フラグ=1 AND 献立日>='{0}' AND 献立日<='{1}'", wstrKonDateInfo(1).strKonDate, wstrKonDateInfo(UBound(wstrKonDateInfo)).strKonDate)
            Using dtKonNmList As DataTable = viewkonnm.ToTable(True, "献立日", "食種区分")
                For intIdx As Integer = 0 To dtKonNmList.Rows.Count - 1
                    With dtKonNmList.Rows(intIdx)
                        wstrSqlHead = wstrSqlHead & String.Format("  UNION ALL SELECT '{0}' 献立日,{1} 食種区分 ", .Item("献立日"), .Item("食種区分")) & vbCrLf
                    End With
                Next
            End Using
            wstrSqlHead = wstrSqlHead & ") A " & vbCrLf
            wstrSqlHead = wstrSqlHead & "INNER JOIN M_食種 SY ON SY.食種区分 = A.食種区分 " & vbCrLf
            wstrSqlHead = wstrSqlHead & "ORDER BY 献立日, 食種区分 "

            Using dtKonNm As DataTable = pro_clsDb.fncGetQueryData(wstrSqlHead, "", clsEnum.e_db_kind.mami)
                ' With no diet at all, a message is shown and the method ends before
                ' subOvrOutputData2, so nothing is laid out.
                If dtKonNm.Rows.Count > 0 Then
                    For intKon As Integer = 1 To UBound(wstrKonDateInfo)
                        ReDim Preserve pro_srtKonSyokushu(intKon)
                        With pro_srtKonSyokushu(intKon)
                            wstrKonNmWhere = "献立日 = '" & wstrKonDateInfo(intKon).strKonDate & "'"
                            Dim dtrKonNmKai() As DataRow = dtKonNm.Select(wstrKonNmWhere, "食種区分")

                            ' Every collected date is marked printable once any diet exists,
                            ' including dates whose diet count is 0.
                            wstrKonDateInfo(intKon).blnPrint = True
                            .intShokushuCnt = dtrKonNmKai.Length
                            ReDim .intColShokushu(.intShokushuCnt)
                            ReDim .strColShokushuNm(.intShokushuCnt)

                            For intsk As Integer = 1 To .intShokushuCnt
                                .intColShokushu(intsk) = dtrKonNmKai(intsk - 1)("食種区分")
                                .strColShokushuNm(intsk) = dtrKonNmKai(intsk - 1)("食種名")
                            Next
                        End With

                    Next

                Else
                    clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_srtCdtn.strGmnNm, "献立の実施が全てOFFとなっています。", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, "", False)
                    Exit Sub
                End If
            End Using

            ReDim strOutput.strOutPutData(0)

            For konIdx As Integer = 1 To UBound(wstrKonDateInfo)
                '
                If wstrKonDateInfo(konIdx).blnPrint Then

                    wintShoku = pro_srtKonSyokushu(konIdx).intShokushuCnt

                    wstrWhere_WkTbl = "献立日 = '" & wstrKonDateInfo(konIdx).strKonDate & "'"

                    Dim dtrKon() As DataRow = prm_dt.Select(wstrWhere_WkTbl)

                    wstrKonDateJp = pro_clsDate.fncGetYmdJp(wstrKonDateInfo(konIdx).strKonDate, True, True)

                    wintGrpCnt = wintGrpCnt + 1

                    ReDim Preserve strOutput.strOutPutData(wintGrpCnt)
                    strOutput.strOutPutData(wintGrpCnt).strKonDate = wstrKonDateJp
                    strOutput.strOutPutData(wintGrpCnt).strKonDateNormal = wstrKonDateInfo(konIdx).strKonDate

                    ReDim strOutput.strOutPutData(wintGrpCnt).strSyokusyuNm(wintShoku)

                    'タイトル部の食種名を保持する
                    For intIdx As Integer = 1 To wintShoku
                        strOutput.strOutPutData(wintGrpCnt).strSyokusyuNm(intIdx) = pro_srtKonSyokushu(wintGrpCnt).strColShokushuNm(intIdx)
                    Next
                    ' This must follow the assignment of strKonDateNormal, because the init
                    ' builds its hash keys from it.
                    Call subInitPrintAreaOutPut2(wintShoku, strOutput.strOutPutData(wintGrpCnt))

                    For intIdx As Integer = 1 To UBound(strTimeKbn)
                        wstrWhere2 = "献立日 = '" & wstrKonDateInfo(konIdx).strKonDate & "' AND 時間区分 IN(" & strTimeKbn(intIdx) & ")"
                        wstrOrder = "食種区分"

                        Dim dtrJikankbn() As DataRow = prm_dt.Select(wstrWhere2, wstrOrder)

                        ' A time with no rows on this date is skipped and adds nothing to
                        ' intOutRow.
                        If dtrJikankbn.Length = 0 Then
                            Continue For
                        End If

                        For intLoop As Integer = 1 To wintShoku

                            wstrWhere = "献立日 = '" & wstrKonDateInfo(konIdx).strKonDate & "' AND 食種区分 = " & pro_srtKonSyokushu(konIdx).intColShokushu(intLoop) & " AND 時間区分 = " & strTimeKbn(intIdx)
                            Dim dtrRyoriInfo() As DataRow = prm_dt.Select(wstrWhere)

                            If dtrRyoriInfo.Length > 0 Then
                                ' Every row of one date, time and diet carries the same 食数時間計,
                                ' so the first row is enough.
                                wintSyokusuTimeTtl = dtrRyoriInfo(0)("食数時間計")
                            Else
                                wintSyokusuTimeTtl = 0
                            End If

                            wstrWhere = "献立日 = '" & wstrKonDateInfo(konIdx).strKonDate & "' AND 食種区分 = " & pro_srtKonSyokushu(konIdx).intColShokushu(intLoop) & " AND 時間区分 = " & strTimeKbn(intIdx)
                            wstrSort = "料理表示順, 食品表示順"
                            Dim dtrPrevRyori() As DataRow = prm_dt.Select(wstrWhere, wstrSort)

                            intRyori = 0
                            wintChouriIdx = 0
                            wintChouriDispJun = 0
                            wintRyoriNo = 0

                            Do While intRyori <= UBound(dtrPrevRyori)
                                ' Padding does not change the integer value. It is used
                                ' directly as the second index of strTimeInfo.
                                wintChouriDispJun = CInt(dtrPrevRyori(intRyori).Item("調理形態表示順").ToString.PadLeft(4, "0"c))
                                wstrRyoriName = dtrPrevRyori(intRyori).Item("料理名").ToString
                                wintRyoriNo = dtrPrevRyori(intRyori).Item("料理番号")
                                wintSyokusu = dtrPrevRyori(intRyori).Item("食数")
                                wintChouriIdx = wintChouriDispJun

                                wstrHashKey = String.Format("{0}-{1}-{2}-{3}", wstrKonDateInfo(konIdx).strKonDate, strTimeKbn(intIdx), wintChouriIdx, wstrRyoriName)
                                ' The index comes from the hashtable filled while building the
                                ' data table. A missing key converts to 0, which the row-count
                                ' and sum loops starting at 1 never read.
                                wintRyoriIdx = CInt(pro_RyoriIndex(wstrHashKey))

                                strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strTimeNm = dtrPrevRyori(intRyori).Item("時間区分名")
                                strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).intSyokusu(intLoop) = wintSyokusuTimeTtl

                                With strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop)

                                    .strRyouriNm = wstrRyoriName
                                    .intSyokusu = wintSyokusu
                                    ''2012-10-16
                                    If pro_srtCdtn.blnSum = False And pro_srtKonSyokushu(konIdx).intColShokushu(intLoop) = 1 Then
                                        ' Total fields are filled only in non-summed mode and
                                        ' only for diet code 1, the value of
                                        ' pro_cShokushuNo_Jyosyoku.
                                        .intSyokusuTtl = wintSyokusu
                                    End If
                                    .blnExist = True

                                    With strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop + wintShoku)
                                        .strRyouriNm = wstrRyoriName
                                    End With

                                    wintShnCnt = 0

                                    '同じ料理のレコードを分量ごとに表示していく。
                                    Do While intRyori <= UBound(dtrPrevRyori)

                                        ' This inner loop shares intRyori with the outer loop.
                                        ' It consumes every consecutive row of one dish and
                                        ' stops at the first row with a different display
                                        ' order or dish name. The outer loop then resumes on
                                        ' that row.
                                        If CInt(dtrPrevRyori(intRyori).Item("調理形態表示順").ToString.PadLeft(4, "0"c)) <> wintChouriDispJun OrElse _
                                            dtrPrevRyori(intRyori).Item("料理名") <> wstrRyoriName Then
                                            Exit Do
                                        End If
                                        '料理番号設定
                                        wintRyoriNo = dtrPrevRyori(intRyori).Item("料理番号")

                                        ' Rows with a 食品コード of 0 or less add no food line but
                                        ' are still consumed.
                                        If dtrPrevRyori(intRyori).Item("食品コード") > 0 Then
                                            ' Appending after the current upper bound means a
                                            ' dish whose rows reappear further on continues the
                                            ' same food list instead of starting over.
                                            If UBound(.strShn, 1) > 0 Then
                                                wintShnCnt = UBound(.strShn, 1)
                                            End If
                                            wintShnCnt = wintShnCnt + 1

                                            '食品の配列を再定義する
                                            ReDim Preserve .strShn(wintShnCnt)
                                            ' The mirror entry at intLoop + wintShoku is resized
                                            ' in step so the same food index is valid in both
                                            ' halves.
                                            ReDim Preserve strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop + wintShoku).strShn(wintShnCnt)

                                            If fncGetSyokuhinData(.strShn(wintShnCnt), dtrPrevRyori(intRyori), wintShnCnt) = False Then
                                                '続行
                                            End If

                                            ' Only the identifying fields, per-person amount,
                                            ' unit and 集計用連番 are copied to the mirror entry.
                                            ' Usage, name and allergy flag are not.
                                            strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop + wintShoku).strShn(wintShnCnt).intShnGun = .strShn(wintShnCnt).intShnGun
                                            strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop + wintShoku).strShn(wintShnCnt).intShnCode = .strShn(wintShnCnt).intShnCode
                                            strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop + wintShoku).strShn(wintShnCnt).strShnEda = .strShn(wintShnCnt).strShnEda
                                            strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop + wintShoku).strShn(wintShnCnt).dblHitoriBun = .strShn(wintShnCnt).dblHitoriBun
                                            strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop + wintShoku).strShn(wintShnCnt).strTani = .strShn(wintShnCnt).strTani
                                            strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx).strRyouri(wintRyoriIdx).strSyokusyu(intLoop + wintShoku).strShn(wintShnCnt).intSumRenban = .strShn(wintShnCnt).intSumRenban

                                            ''2012-10-16
                                            If pro_srtCdtn.blnSum = False And pro_srtKonSyokushu(konIdx).intColShokushu(intLoop) = 1 Then
                                                .strShn(wintShnCnt).dblHitoriBunTtl = .strShn(wintShnCnt).dblHitoriBun
                                                .strShn(wintShnCnt).decSiyoryoTtl = .strShn(wintShnCnt).decSiyoryo
                                                .strShn(wintShnCnt).strTaniTtl = .strShn(wintShnCnt).strTani
                                            End If
                                        End If

                                        intRyori = intRyori + 1
                                        ' A cancel from the progress bar leaves the whole
                                        ' method, so nothing is passed to subOvrOutputData2.
                                        If fncPrgrsBarCountUp() = False Then
                                            '中止
                                            Exit Sub
                                        End If
                                    Loop
                                End With

                                ' A dish with foods takes one row more than its food count: 3
                                ' foods reserve 4 rows.
                                If wintShnCnt > 0 Then
                                    wintShnCnt = wintShnCnt + 1
                                End If

                                With strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), wintChouriIdx)
                                    ' Diets print side by side in the same row slot, so the
                                    ' slot keeps the height of its longest diet.
                                    If .intMaxRowCnt(wintRyoriIdx) < wintShnCnt Then
                                        .intMaxRowCnt(wintRyoriIdx) = wintShnCnt
                                    End If
                                End With

                            Loop        '料理数分繰り返し

                        Next

                        ''帳票へ書き込み必要行数を算出  2012-10-16
                        wintLastKonRow = 0

                        ' A display order with no hashtable entry gives a maximum of Nothing,
                        ' which converts to 0, so its inner loop does not run.
                        For intChouri As Integer = 1 To pro_ChouriDispMax

                            wstrHashKey = String.Format("{0}-{1}-{2}", wstrKonDateInfo(konIdx).strKonDate, strTimeKbn(intIdx), intChouri)
                            wintTimeKbnMaxRow = pro_TimeRyoMax(wstrHashKey)

                            For intRow As Integer = 1 To wintTimeKbnMaxRow
                                wintLastKonRow = wintLastKonRow + strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), intChouri).intMaxRowCnt(intRow)
                            Next

                        Next

                        ' intOutRow accumulates over all times of the date, plus one extra row
                        ' for each time that has content. Dishes needing 4 and 3 rows give 8.
                        strOutput.strOutPutData(wintGrpCnt).intOutRow += wintLastKonRow

                        If wintLastKonRow > 0 Then
                            strOutput.strOutPutData(wintGrpCnt).intOutRow += 1
                        End If

                        ' Comparison and summing run in summed mode, or when the first diet
                        ' column of the date is code 1.
                        If pro_srtCdtn.blnSum = True OrElse pro_srtKonSyokushu(konIdx).intColShokushu(1) = 1 Then

                            'ループ①　料理名数
                            For intChouri As Integer = 1 To pro_ChouriDispMax

                                wstrHashKey = String.Format("{0}-{1}-{2}", wstrKonDateInfo(konIdx).strKonDate, strTimeKbn(intIdx), intChouri)
                                wintTimeKbnMaxRow = pro_TimeRyoMax(wstrHashKey)

                                'ループ②　最大行数迄
                                For intRow As Integer = 1 To wintTimeKbnMaxRow
                                    subOvrDataCompSum(strOutput.strOutPutData(wintGrpCnt).strSyokusyuNm, wintShoku, strOutput.strOutPutData(wintGrpCnt).strTimeInfo(CInt(strTimeKbn(intIdx)), intChouri).strRyouri(intRow))
                                Next
                            Next

                        End If
                    Next

                End If

            Next
            '
            subOvrOutputData2(strOutput)
            ''
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    ''' <summary>
    ''' This does nothing here. It receives the finished layout, so output happens only where a
    ''' derived class overrides it.
    ''' </summary>
    Protected Overridable Sub subOvrOutputData2(ByVal prm_strOutput As strOutPut)
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub
    ''' <summary>
    ''' This does nothing here. It is called once per dish row slot with the diet names and diet
    ''' count.
    ''' </summary>
    Protected Overridable Sub subOvrDataCompSum(ByVal prm_SyokusyuNm() As String, ByVal prm_intSyokusyuCnt As Integer, ByRef prm_Output4 As strOutPut4)
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    '
    Private Sub subInitPrintAreaOutPut2(ByVal prm_intSyokusyuCntMax As Integer, ByRef prm_strPrint As strOutPut2)
        Dim strHashKey As String
        Try
            strHashKey = ""

            prm_strPrint.intOutRow = 0      ' As Integer

            ' Display orders below pro_ChouriDispMin are allocated but not initialised.
            ReDim prm_strPrint.strTimeInfo(pro_conTimekbnMax, pro_ChouriDispMax)
            '朝食・昼食・夕食・その他食
            For intIdx As Integer = 1 To pro_conTimekbnMax
                '表示順指定
                For intRowCnt As Integer = pro_ChouriDispMin To pro_ChouriDispMax

                    strHashKey = String.Format("{0}-{1}-{2}", prm_strPrint.strKonDateNormal, intIdx, intRowCnt)
                    Call subInitPrintAreaOutPut3(strHashKey, prm_intSyokusyuCntMax, prm_strPrint.strTimeInfo(intIdx, intRowCnt))

                Next
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    '
    Private Sub subInitPrintAreaOutPut3(ByVal prm_strHashKey As String, ByVal prm_intSyokusyuCntMax As Integer, ByRef prm_strPrint As strOutPut3)

        Try

            prm_strPrint.strTimeNm = ""

            ' Slot counts come from pro_TimeRyoMax, so that table must be filled before the
            ' layout is initialised.
            ReDim prm_strPrint.strRyouri(pro_TimeRyoMax.Item(prm_strHashKey))
            ReDim prm_strPrint.intMaxRowCnt(pro_TimeRyoMax.Item(prm_strHashKey))

            For inti As Integer = 1 To pro_TimeRyoMax.Item(prm_strHashKey)

                prm_strPrint.intMaxRowCnt(inti) = 0
                Call subInitPrintAreaOutPut4(prm_intSyokusyuCntMax, prm_strPrint.strRyouri(inti))

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    '
    Private Sub subInitPrintAreaOutPut4(ByVal prm_intSyokusyuCntMax As Integer, ByRef prm_strPrint As strOutPut4)
        Try

            ' The first half, 1 to n, holds each diet's data. The second half, n+1 to 2n,
            ' holds the mirror entries written in subOvrDataSet.
            ReDim prm_strPrint.strSyokusyu(prm_intSyokusyuCntMax * 2)     ' As String 
            ReDim prm_strPrint.intSyokusu(prm_intSyokusyuCntMax)

            For inti As Integer = 1 To prm_intSyokusyuCntMax

                prm_strPrint.intSyokusu(inti) = 0

            Next

            For inti As Integer = 1 To prm_intSyokusyuCntMax * 2

                Call subInitPrintAreaOutPut5(prm_strPrint.strSyokusyu(inti))

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    '
    Private Sub subInitPrintAreaOutPut5(ByRef prm_strPrint As strOutPut5)
        Try

            prm_strPrint.strRyouriNm = ""       ' As String 
            prm_strPrint.intSyokusu = 0     ' As Integer
            prm_strPrint.intSyokusuTtl = 0     ' As Integer
            prm_strPrint.strShn = Nothing
            ' strShn always keeps a slot 0, so food lists are 1-based and Length counts one
            ' more than the foods.
            ReDim prm_strPrint.strShn(0)
            prm_strPrint.blnExist = False

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Function fncGetSyokuhinData(ByRef prm_ShnInfo As strShnInfo, _
                                        ByRef prm_MyKonmeiRs As DataRow, _
                                        ByRef prm_intShnCnt As Integer _
                                       ) As Boolean

        Dim wdblHitoriBun As Double
        Dim wdblSiyouryou As Double
        Dim wdecSiyouryou As Decimal
        Dim wdblKanzan As Double
        Dim wintSumRenban As Integer

        Dim wstrTaniNm As String
        Dim wintTani As Integer
        fncGetSyokuhinData = False
        Try
            wdblHitoriBun = 0
            wdblSiyouryou = 0
            wdecSiyouryou = 0
            wdblKanzan = 0
            wintSumRenban = 0

            wstrTaniNm = ""
            wintTani = 0

            ' The method returns True or rethrows, and the caller continues either way.
            prm_ShnInfo.decSiyoryo = 0

            wdblHitoriBun = prm_MyKonmeiRs.Item("一人分量g")
            prm_ShnInfo.dblHitoriBun = wdblHitoriBun
            ' Values are parsed from the row's text form.
            wdblSiyouryou = Double.Parse(prm_MyKonmeiRs.Item("合計使用量g"))
            wintTani = prm_MyKonmeiRs.Item("使用量単位")
            wstrTaniNm = prm_MyKonmeiRs.Item("使用量単位名").ToString
            wdblKanzan = Double.Parse(prm_MyKonmeiRs.Item("使用量換算"))
            wintSumRenban = prm_MyKonmeiRs.Item("集計用連番")


            ' Unit code 1 is replaced by grams. The gram total is used, the unit name becomes
            ' "g", the code becomes 0 and the factor becomes 1. Other units keep their own
            ' total, name and factor.
            If wintTani <> pro_cSiyouryouTani Then
                wdecSiyouryou = Decimal.Parse(prm_MyKonmeiRs.Item("合計使用量"))
            Else
                wdecSiyouryou = Decimal.Parse(wdblSiyouryou)
                wstrTaniNm = pro_cKanzanNmg_01
                wintTani = pro_cSiyouryouTanig
                wdblKanzan = 1
            End If
            prm_ShnInfo.decSiyoryo = wdecSiyouryou
            prm_ShnInfo.strTani = wstrTaniNm
            With prm_MyKonmeiRs

                prm_ShnInfo.strSyokuhinNm = IIf(IsDBNull(.Item("呼び名")) = True, "", .Item("呼び名"))

                prm_ShnInfo.intShnGun = .Item("食品群")
                prm_ShnInfo.intShnCode = .Item("食品コード")
                prm_ShnInfo.strShnEda = .Item("食品枝番")
                prm_ShnInfo.blnAlrFlg = False
                ' A food is marked when it is an allergen itself or is composed of one,
                ' counting only allergen items with 表示フラグ 1.
                If Integer.Parse(.Item("アレルギーフラグ")) = 1 Or _
                    Integer.Parse(.Item("複合食品アレルギーフラグ")) = 1 Then
                    prm_ShnInfo.blnAlrFlg = True
                End If
                prm_ShnInfo.intTani = wintTani
                prm_ShnInfo.dblKanzan = wdblKanzan
                prm_ShnInfo.intSumRenban = wintSumRenban

            End With
            fncGetSyokuhinData = True
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return fncGetSyokuhinData
    End Function

    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Dim wintcnt As Long
        Try
            ' One row is inserted for each line beyond row_max_m (57): 60 lines insert 3 rows.
            If prm_RowCnt > c_list2_common.row_max_m Then
                For wintcnt = c_list2_common.row_max_m + 1 To prm_RowCnt
                    subRowInsertCopied(fncGetRowStart() + 1, fncGetRowStart() + 2)
                Next
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Protected Enum e_RyouriCompCmn
        NoMatch = 0
        AllMatch = 1                '変更がない場合

        NoMatchRyoNm = 2        '料理名

        NoMatchShnCnt = 3       '食品数
        NoMatchShnNm = 4        '食品
        NoMatchBunryo = 5       '一人分量
        NoMatchTani = 6         '単位
    End Enum
    Protected Function fncCompRyoriCommon(ByVal prm_strCompMoto As strOutPut5, ByVal prm_strCompSaki As strOutPut5) As Integer

        Dim wintRtn As Integer = 0
        Try

            Dim wintRCnt As Integer
            If prm_strCompMoto.strRyouriNm <> prm_strCompSaki.strRyouriNm Then
                Return e_RyouriCompCmn.NoMatchRyoNm
            End If

            ' Both lists carry slot 0, so equal Length means an equal number of foods.
            If prm_strCompMoto.strShn.Length <> prm_strCompSaki.strShn.Length Then
                Return e_RyouriCompCmn.NoMatchShnCnt
            End If

            '料理別食品数ループ用カウント
            For wintRCnt = 1 To UBound(prm_strCompMoto.strShn)

                ' Checks run in a fixed order and the first mismatch is returned: food
                ' identity, then per-person amount, then unit. Usage totals are not compared.
                With prm_strCompMoto.strShn(wintRCnt)

                    '食品
                    If .intShnGun <> prm_strCompSaki.strShn(wintRCnt).intShnGun OrElse _
                        .intShnCode <> prm_strCompSaki.strShn(wintRCnt).intShnCode OrElse _
                        .strShnEda <> prm_strCompSaki.strShn(wintRCnt).strShnEda Then
                        Return e_RyouriCompCmn.NoMatchShnNm
                    End If

                    '一人分量
                    If .dblHitoriBun <> prm_strCompSaki.strShn(wintRCnt).dblHitoriBun Then
                        Return e_RyouriCompCmn.NoMatchBunryo
                    End If

                    '単位
                    If .strTani <> prm_strCompSaki.strShn(wintRCnt).strTani Then
                        Return e_RyouriCompCmn.NoMatchTani
                    End If

                End With
            Next
            Return e_RyouriCompCmn.AllMatch

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

#End Region

#Region "WKテーブル作成"
    Protected Overridable Sub subOvrMakeWkTbl(ByVal prm_WkSumTblName As String, _
                               ByVal prm_hachu_grp_no As Integer, _
                               ByVal prm_term_from As String, _
                               ByVal prm_term_to As String, _
                               ByVal prm_kon_eda As Integer, _
                               ByVal prm_blnSum As Boolean)


        Dim wsqlArray() As String = Nothing
        Dim inti As Integer = -1
        Dim wstrKeySQl As String = ""
        Dim wstrGroup As String = ""
        Dim wstrSort As String = ""
        Dim wstrTablenm As String = ""
        Dim wstrSqlWhere As String = ""
        Dim wstrWhere As String = ""
        Dim wdt As DataTable = Nothing
        Dim wintSel_no As Integer = 0
        Dim wintJicount As Integer = 0
        Dim wstrJidate As String = ""
        Dim inttime As Integer = 0
        Dim wintShoku As Integer = 0
        Dim wintMainRyoriNo As Integer = 0
        Dim wintRowCnt As Integer = 0

        Try

            ' A negative branch selects every branch above it: -1 gives "> -1".
            If prm_kon_eda >= 0 Then
                wstrKeySQl = "= {0} "
            Else
                wstrKeySQl = "> {0} "
            End If
            wstrKeySQl = String.Format(wstrKeySQl, prm_kon_eda)

            ' Any table left from an earlier run is dropped so the CREATE does not fail.
            pro_clsCom.subDropWkTable(prm_WkSumTblName, "", clsEnum.e_db_kind.mami)
            Erase wsqlArray
            inti = -1

            '作成SQL
            inti = inti + 1
            ReDim Preserve wsqlArray(inti)
            wsqlArray(inti) = "CREATE TABLE [{0}]( "
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[献立日] [nvarchar](8) NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[時間区分] [smallint] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[食種区分] [smallint] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[調理形態表示順] [smallint] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[料理番号] [smallint] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[料理名] [nvarchar](50) NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[食品群] [smallint] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[食品コード] [smallint] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[食品枝番] [nvarchar](1) NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[一人分量g] [money] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[使用量単位] [smallint] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[合計使用量] [money] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[合計使用量g] [money] NOT NULL,"
            ' Twenty characters holds the longer form of 料理表示順 exactly: 1 + 8 + 1 + 2 + 1 + 3
            ' + 4, with an 8-character date.
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[料理表示順] [nvarchar](20) NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[食品表示順] [bigint] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[食数] [int] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[食数時間計] [int] NOT NULL,"
            wsqlArray(inti) = wsqlArray(inti) & vbTab & "[集計用連番] [int] NOT NULL"              'ver2 (画面項目復活)
            wsqlArray(inti) = wsqlArray(inti) & ") "
            wsqlArray(inti) = String.Format(wsqlArray(inti), prm_WkSumTblName)

            '主キー
            inti = inti + 1
            ReDim Preserve wsqlArray(inti)
            wsqlArray(inti) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
            ' The primary key includes 一人分量g and 使用量単位. The same food at two per-person
            ' amounts stays on two rows.
            wsqlArray(inti) = wsqlArray(inti) & "PRIMARY KEY(献立日, 時間区分 , 食種区分, 調理形態表示順, 料理番号, 料理名, 食品群, 食品コード, 食品枝番, 一人分量g, 使用量単位)"
            wsqlArray(inti) = String.Format(wsqlArray(inti), prm_WkSumTblName)

            pro_clsDb.fncDbExec(wsqlArray, "", Nothing, 1, 10, clsEnum.e_db_kind.mami)
            Erase wsqlArray
            inti = -1

            inti = inti + 1
            ReDim Preserve wsqlArray(inti)
            wsqlArray(inti) = "INSERT INTO [{0}] " & Environment.NewLine
            '料理表示順は施設により仕込り記事の日付を含む場合がある。
            Dim wstrRyoriHyouJun As String = ""
            ' 料理表示順 is built as text. It starts with '1'. For a same-day row it continues with
            ' facility (2 digits), diet (3) and branch (1). Otherwise it continues with 献立日,
            ' time (1), facility (2), branch (1) and diet (3). Dish number (4) ends both
            ' forms. Example for a same-day row with facility 3, diet 12, branch 1 and dish
            ' 45: "1" + "03" + "012" + "1" + "0045" = "10301210045". The zero padding only
            ' keeps its width while each value fits its digit count.
            wstrRyoriHyouJun = " , MIN('1' + CASE WHEN UC.使用日=UC.献立日 " & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & "           THEN SUBSTRING('00' + CAST(UC.施設番号 AS NVARCHAR(2)),LEN(UC.施設番号)+1,2) " & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & "               + SUBSTRING('000' + CAST(UC.食種区分 AS NVARCHAR(3)),LEN(UC.食種区分)+1,3) " & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & "               + CAST(UC.献立枝番 AS NVARCHAR(1))" & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & "           ELSE UC.献立日 + CAST(UC.時間区分 As NVARCHAR(1)) " & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & "               + SUBSTRING('00' + CAST(UC.施設番号 AS NVARCHAR(2)),LEN(UC.施設番号)+1,2) " & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & "               + CAST(UC.献立枝番 AS NVARCHAR(1)) " & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & "               + SUBSTRING('000' + CAST(UC.食種区分 AS NVARCHAR(3)),LEN(UC.食種区分)+1,3) " & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & "           END + SUBSTRING('0000' + CAST(UC.料理番号 AS NVARCHAR(4)),LEN(UC.料理番号)+1,4) " & Environment.NewLine
            wstrRyoriHyouJun = wstrRyoriHyouJun & " ) [料理表示順]" & Environment.NewLine

            If prm_blnSum = True Then
                wsqlArray(inti) = wsqlArray(inti) & "SELECT UC.使用日 [献立日], UC.使用時間区分 [時間区分], UC.食種区分" & Environment.NewLine
                ' 調理形態表示順 is 0 for rows used on their 献立日 and 4000 for rows used on another
                ' day. To that it adds the M_調理形態 表示順, or 2000 + 調理形態大分類 when no form matched.
                ' Examples: same day with 表示順 15 gives 15; another day with no match and 大分類 3
                ' gives 6003. The value later indexes strTimeInfo, so it has to stay within
                ' pro_ChouriDispMax.
                wsqlArray(inti) = wsqlArray(inti) & ", CASE WHEN UC.使用日=UC.献立日 THEN 0 ELSE 4000 END + CASE WHEN CK.調理形態名 IS NULL THEN (2000 + UC.調理形態大分類) ELSE CK.表示順 END [調理形態表示順]" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", MIN(UC.料理番号) [料理番号]" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", UC.料理名, UC.食品群, UC.食品コード, UC.食品枝番 " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", UC.一人分量g, UC.使用量単位" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", SUM(UC.合計使用量) [合計使用量]" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", SUM(UC.合計使用量g) [合計使用量g]" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & wstrRyoriHyouJun  '2013/11/27追加
                '
                wsqlArray(inti) = wsqlArray(inti) & ",MIN(CAST('1'" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + SUBSTRING('00' + CAST(UC.施設番号 AS NVARCHAR(2)),LEN(UC.施設番号)+1,2) " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + SUBSTRING('000' + CAST(UC.食種区分 AS NVARCHAR(3)),LEN(UC.食種区分)+1,3) " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + CAST(UC.献立枝番 AS NVARCHAR(1))" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + SUBSTRING('0000' + CAST(UC.料理番号 AS NVARCHAR(4)),LEN(UC.料理番号)+1,4) " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + SUBSTRING('000' + CAST(UC.料理内表示番号 AS NVARCHAR(3)),LEN(UC.料理内表示番号)+1,3)" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & "  AS BIGINT)) [食品表示順] " & Environment.NewLine
                ' Because later records of a dish had their 人数 zeroed earlier, this sum counts
                ' each dish record set once.
                wsqlArray(inti) = wsqlArray(inti) & ", SUM(UC.人数1+UC.人数2+UC.人数3+UC.人数4+UC.人数5) [食数] " & Environment.NewLine
                ' This column starts at 0 and is raised later by the per-facility meal counts.
                wsqlArray(inti) = wsqlArray(inti) & ", 0 [食数時間計] " & Environment.NewLine
                ' In summed mode every row gets 集計用連番 1. In detail mode the value comes from
                ' the source rows and is part of the grouping.
                wsqlArray(inti) = wsqlArray(inti) & ", 1 [集計用連番] " & Environment.NewLine

                ' Summed mode reads W_使用量計算; detail mode reads W_使用量計算２.
                wsqlArray(inti) = wsqlArray(inti) & "FROM [{1}W_使用量計算] UC " & Environment.NewLine
            Else
                wsqlArray(inti) = wsqlArray(inti) & "SELECT UC.使用日 [献立日], UC.使用時間区分 [時間区分], UC.食種区分" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", CASE WHEN UC.使用日=UC.献立日 THEN 0 ELSE 4000 END + CASE WHEN CK.調理形態名 IS NULL THEN (2000 + UC.調理形態大分類) ELSE CK.表示順 END [調理形態表示順]" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", MIN(UC.料理番号) [料理番号]" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", UC.料理名, UC.食品群, UC.食品コード, UC.食品枝番 " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", UC.一人分量g, UC.使用量単位" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", SUM(UC.合計使用量) [合計使用量]" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", SUM(UC.合計使用量g) [合計使用量g]" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & wstrRyoriHyouJun  '2013/11/27追加
                '
                wsqlArray(inti) = wsqlArray(inti) & ",MIN(CAST('1'" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + SUBSTRING('00' + CAST(UC.施設番号 AS NVARCHAR(2)),LEN(UC.施設番号)+1,2) " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + SUBSTRING('000' + CAST(UC.食種区分 AS NVARCHAR(3)),LEN(UC.食種区分)+1,3) " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + CAST(UC.献立枝番 AS NVARCHAR(1))" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + SUBSTRING('0000' + CAST(UC.料理番号 AS NVARCHAR(4)),LEN(UC.料理番号)+1,4) " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & " + SUBSTRING('000' + CAST(UC.料理内表示番号 AS NVARCHAR(3)),LEN(UC.料理内表示番号)+1,3)" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & "  AS BIGINT)) [食品表示順] " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ",SUM(UC.人数1+UC.人数2+UC.人数3+UC.人数4+UC.人数5) [食数] " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", 0 [食数時間計] " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", UC.集計用連番 " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & "FROM [{1}W_使用量計算２] UC " & Environment.NewLine
            End If
            wsqlArray(inti) = wsqlArray(inti) & "INNER JOIN T_献立カレンダー KC" & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & " ON UC.施設番号 = KC.施設番号" & Environment.NewLine
            ' Only calendar rows with 時間区分 0 and 実施フラグ 1 admit usage rows. Rows without such
            ' an entry are left out.
            wsqlArray(inti) = wsqlArray(inti) & " AND KC.時間区分=0" & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & " AND UC.食種区分 = KC.食種区分" & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & " AND UC.献立枝番 = KC.献立枝番" & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & " AND UC.献立日 = KC.献立日" & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & " AND KC.実施フラグ = 1" & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & "LEFT JOIN M_調理形態 CK" & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & " ON UC.調理形態大分類 = CK.調理形態大分類" & Environment.NewLine
            ' Only the major-class row with 小分類 0 and a non-blank name supplies 表示順. Anything
            ' else falls back to 2000 + 大分類.
            wsqlArray(inti) = wsqlArray(inti) & " AND CK.調理形態小分類 = 0" & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & " AND CK.調理形態名 <> '' " & Environment.NewLine
            ' Rows are chosen by 使用日, so preparation on a day inside the range is included
            ' even when its 献立日 lies outside it.
            wsqlArray(inti) = wsqlArray(inti) & "WHERE UC.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号 = {2}) " & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & "AND UC.使用日 BETWEEN '{3}' AND '{4}' " & Environment.NewLine
            wsqlArray(inti) = wsqlArray(inti) & "AND UC.献立枝番 {5} " & Environment.NewLine

            If prm_blnSum = True Then
                wsqlArray(inti) = wsqlArray(inti) & "GROUP BY UC.使用日, UC.使用時間区分, UC.食種区分" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", CASE WHEN UC.使用日=UC.献立日 THEN 0 ELSE 4000 END + CASE WHEN CK.調理形態名 IS NULL THEN (2000 + UC.調理形態大分類) ELSE CK.表示順 END " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", UC.料理名, UC.食品群, UC.食品コード, UC.食品枝番, UC.一人分量g, UC.使用量単位 " & Environment.NewLine
            Else
                wsqlArray(inti) = wsqlArray(inti) & "GROUP BY UC.使用日, UC.使用時間区分, UC.食種区分" & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", CASE WHEN UC.使用日=UC.献立日 THEN 0 ELSE 4000 END + CASE WHEN CK.調理形態名 IS NULL THEN (2000 + UC.調理形態大分類) ELSE CK.表示順 END " & Environment.NewLine
                wsqlArray(inti) = wsqlArray(inti) & ", UC.料理名, UC.食品群, UC.食品コード, UC.食品枝番, UC.一人分量g, UC.使用量単位, UC.集計用連番 " & Environment.NewLine
            End If
            ' Arguments: {0} table, {1} work place prefix, {2} order group, {3} and {4} date
            ' range, {5} branch condition.
            wsqlArray(inti) = String.Format(wsqlArray(inti), prm_WkSumTblName, clsShard.pub_strWkPlace, _
                                            prm_hachu_grp_no, prm_term_from, prm_term_to, wstrKeySQl)

            '
            If Not IsNothing(wsqlArray) Then
                pro_clsDb.fncDbExec(wsqlArray, "", Nothing, 1, 10, clsEnum.e_db_kind.mami)
            End If

            Erase wsqlArray
            inti = -1
            ''献立を算出 2012-09-23 献立数を献立日、時間区分、食種区分で１つにまとめる
            wstrTablenm = "SELECT 献立日, 時間区分, 食種区分, 調理形態表示順, 料理名, sum(食数) [食数計] " & Environment.NewLine
            wstrTablenm = wstrTablenm & "FROM [{0}] " & Environment.NewLine
            ' The grouping leaves out the food columns, so one total covers all food rows of a
            ' dish.
            wstrTablenm = wstrTablenm & "GROUP BY 献立日, 時間区分, 食種区分, 調理形態表示順, 料理名 " & Environment.NewLine
            wstrTablenm = String.Format(wstrTablenm, prm_WkSumTblName)


            Using wcndDt As DataTable = pro_clsDb.fncGetQueryData(wstrTablenm, "", clsEnum.e_db_kind.mami)
                For intIdx As Integer = 0 To wcndDt.Rows.Count - 1

                    With wcndDt.Rows(intIdx)

                        inti = inti + 1
                        ReDim Preserve wsqlArray(inti)

                        wsqlArray(inti) = "UPDATE [{0}] " & Environment.NewLine

                        ' This overwrites 食数 on every food row of a dish with the dish total
                        ' for that date, time, diet, display order and dish name. All food
                        ' lines then carry the same count: rows with 30, 0 and 0 all become
                        ' 30.
                        wsqlArray(inti) = wsqlArray(inti) & "SET 食数 = {1} " & Environment.NewLine
                        wsqlArray(inti) = wsqlArray(inti) & "WHERE 献立日 = '{2}' " & Environment.NewLine
                        wsqlArray(inti) = wsqlArray(inti) & "AND 時間区分 = {3} " & Environment.NewLine
                        wsqlArray(inti) = wsqlArray(inti) & "AND 食種区分 = {4} " & Environment.NewLine
                        ' The display order is compared as a quoted literal, leaving the
                        ' conversion to the server.
                        wsqlArray(inti) = wsqlArray(inti) & "AND 調理形態表示順 = '{5}' " & Environment.NewLine
                        wsqlArray(inti) = wsqlArray(inti) & "AND 料理名 = '{6}' " & Environment.NewLine

                        ' Single quotes in the dish name are doubled so the name can sit
                        ' inside the quoted literal.
                        wsqlArray(inti) = String.Format(wsqlArray(inti), prm_WkSumTblName, .Item("食数計"), _
                                                        .Item("献立日"), .Item("時間区分"), .Item("食種区分"), _
                                                        .Item("調理形態表示順"), .Item("料理名").ToString.Replace("'", "''"))

                    End With
                Next
            End Using

            If Not IsNothing(wsqlArray) Then
                pro_clsDb.fncDbExec(wsqlArray, "", Nothing, 1, 10, clsEnum.e_db_kind.mami)
            End If
            Erase wsqlArray
            inti = -1

            ''食数時間帯を記録する　　2012-09-03
            wstrWhere = "M_施設.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={0}) "
            wstrWhere = wstrWhere & "AND 献立枝番 {1} "
            wstrSqlWhere = String.Format(wstrWhere, prm_hachu_grp_no, wstrKeySQl)

            wstrSort = ""

            wstrGroup = prm_term_from & vbTab & prm_term_to & vbTab & wstrSort

            ' This lists the facility, date, time, diet and branch combinations whose meal
            ' counts are added in the next step. Summed mode restricts them to active calendar
            ' entries, as in the insert above.
            wstrTablenm = "SELECT UC.施設番号, UC.献立日, UC.時間区分, UC.食種区分 , UC.献立枝番 " & Environment.NewLine
            If prm_blnSum = True Then
                wstrTablenm = wstrTablenm & "FROM [{0}W_使用量計算] UC " & Environment.NewLine
                wstrTablenm = wstrTablenm & "INNER JOIN T_献立カレンダー KC" & Environment.NewLine
                wstrTablenm = wstrTablenm & " ON UC.施設番号 = KC.施設番号" & Environment.NewLine
                wstrTablenm = wstrTablenm & " AND KC.時間区分=0" & Environment.NewLine
                wstrTablenm = wstrTablenm & " AND UC.食種区分 = KC.食種区分" & Environment.NewLine
                wstrTablenm = wstrTablenm & " AND UC.献立枝番 = KC.献立枝番" & Environment.NewLine
                wstrTablenm = wstrTablenm & " AND UC.献立日 = KC.献立日" & Environment.NewLine
                wstrTablenm = wstrTablenm & " AND KC.実施フラグ = 1" & Environment.NewLine
            Else
                wstrTablenm = wstrTablenm & "FROM [{0}W_使用量計算２] UC " & Environment.NewLine      '2012-10-16
            End If
            wstrTablenm = wstrTablenm & "WHERE UC.施設番号 IN (SELECT 施設番号 FROM M_施設 WHERE 発注グループ番号={1}) " & Environment.NewLine
            wstrTablenm = wstrTablenm & "AND UC.使用日 BETWEEN '{2}' AND '{3}' " & Environment.NewLine
            wstrTablenm = wstrTablenm & "AND UC.献立枝番 {4} " & Environment.NewLine
            wstrTablenm = wstrTablenm & "GROUP BY UC.施設番号, UC.献立日, UC.時間区分, UC.食種区分, UC.献立枝番"     '2012-11-01
            wstrTablenm = String.Format(wstrTablenm, clsShard.pub_strWkPlace, prm_hachu_grp_no, prm_term_from, _
                                        prm_term_to, wstrKeySQl)

            Using pcndDt As DataTable = pro_clsDb.fncGetQueryData(wstrTablenm, "", clsEnum.e_db_kind.mami)
                For intIdx As Integer = 0 To pcndDt.Rows.Count - 1

                    With pcndDt.Rows(intIdx)

                        wintSel_no = .Item("施設番号")
                        wstrJidate = .Item("献立日")
                        inttime = .Item("時間区分")
                        wintShoku = .Item("食種区分")
                        wintJicount = .Item("献立枝番")

                        wstrWhere = "施設番号 = " & wintSel_no
                        wstrWhere = wstrWhere & " AND 献立日 = '" & wstrJidate & "'"
                        wstrWhere = wstrWhere & " AND 時間区分 = " & inttime
                        wstrWhere = wstrWhere & " AND 食種区分 = " & wintShoku
                        wstrWhere = wstrWhere & " AND 献立枝番 = " & wintJicount

                        ' Setting RowFilter changes the shared pro_dv_ytissu view, which keeps
                        ' the last filter after this loop.
                        pro_dv_ytissu.RowFilter = wstrWhere

                        ' A count is added only when exactly one row of the meal-count view
                        ' matches. Zero matches or several matches add nothing.
                        If pro_dv_ytissu.Count = 1 Then
                            wintMainRyoriNo = pro_dv_ytissu(0).Item("合計食数")      '2012-09-05
                        Else
                            wintMainRyoriNo = 0
                        End If

                        If wintMainRyoriNo > 0 Then
                            inti = inti + 1
                            ReDim Preserve wsqlArray(inti)

                            wsqlArray(inti) = "UPDATE [{0}] " & Environment.NewLine

                            ' 食数時間計 accumulates. Each facility and branch adds its 合計食数 to
                            ' every row of the same date, time and diet. Two facilities with
                            ' 40 and 25 give 65.
                            wsqlArray(inti) = wsqlArray(inti) & "SET 食数時間計 = 食数時間計 + {1} " & Environment.NewLine
                            wsqlArray(inti) = wsqlArray(inti) & "WHERE 献立日 = '{2}' " & Environment.NewLine
                            wsqlArray(inti) = wsqlArray(inti) & "AND 時間区分 = {3} " & Environment.NewLine
                            wsqlArray(inti) = wsqlArray(inti) & "AND 食種区分 = {4} " & Environment.NewLine

                            wsqlArray(inti) = String.Format(wsqlArray(inti), prm_WkSumTblName, wintMainRyoriNo, _
                                                            wstrJidate, inttime, wintShoku)
                        End If

                    End With
                Next

                If Not IsNothing(wsqlArray) Then
                    pro_clsDb.fncDbExec(wsqlArray, "", Nothing, 1, 10, clsEnum.e_db_kind.mami)
                End If

            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch fe As Exception
            Throw New clsShard.ThrowException(fe.Message, fe, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
#End Region
End Class
