' Prints food-master list reports on a VBReport7 sheet in one of six layouts chosen by
' pro_printNo: general food data, ordering data, classification data, allergens per food, nutrient
' values, and compound foods with their components. The caller stores a food-code range with
' subSetCondition. fncOvrInitBefore must run first, because it copies the chosen layout into
' pri_srtList and, for the allergen list, loads allergen names and their column order.
' fncOvrGetDataTable turns the range into a WHERE clause through subSetSqlWhere and queries the
' database. subOvrHeadItemSet fills the header rows, and subOvrDataSet writes records at
' row_start_item plus the inherited counter pro_intRowCnt, starting a new page when the counter
' reaches row_max.
Imports AdvanceSoftware.VBReport7

''' <summary>
''' Builds on clsBasePrint and uses its members for report selection (pro_printNo), the shared row
''' counter (pro_intRowCnt), cell writing (subDataItemSet, subCellFormat), page breaks (subNewPage)
''' and progress (fncPrgrsBarCountUp).
''' </summary>
Public Class clsPrintShnMasList
    Inherits clsBasePrint

    'アレルギーの横位置
    Private PRI_AL_MK_NONE As String = ""
    ''' <summary>
    ''' Mark written in an allergen column when the record's アレルギー区分 is 1.
    ''' </summary>
    Private PRI_AL_MK_ALR As String = "○"
    ''' <summary>
    ''' Mark written for any other アレルギー区分 value, on records whose allergen code is neither NULL nor
    ''' 0.
    ''' </summary>
    Private PRI_AL_MK_CONT As String = "△"


    '出力テーブルタイプ
    Private Enum c_list_kind
        ''' <summary>
        ''' szi selects the WHERE form on the M_食品 group, code and branch number. Any other value
        ''' builds the M_食品成分 form, which has no branch number.
        ''' </summary>
        shn = 1
        szi = 2
    End Enum
    '常食食品マスタリスト1
    Private Enum c_list_Shn1
        ''' <summary>
        ''' Layout of the first food list: 16 columns, detail rows from sheet row 7, and a new page
        ''' when the counter reaches 48. subSetDataList copies these values into pri_srtList.
        ''' </summary>
        row_start_header = 1         'ヘッダー開始行
        row_start_item = 7           '明細開始行
        row_max = 48                '最大行
        row_del = 48
        col_start = 1               '開始列
        col_max = 16                 '最大列
        col_insatubi = 16            '印刷日位置
    End Enum
    '常食食品マスタリスト2
    Private Enum c_list_Shn2
        ''' <summary>
        ''' The 23 columns match the 23 cells the p_ShnList2 branch writes per record, the last
        ''' holding the delivery-day text. The print date also goes in column 23.
        ''' </summary>
        row_start_header = 1         'ヘッダー開始行
        row_start_item = 7           '明細開始行
        row_max = 48                '最大行
        row_del = 48
        col_start = 1               '開始列
        col_max = 23                 '最大列
        col_insatubi = 23            '印刷日位置
    End Enum
    '常食食品マスタリスト3
    Private Enum c_list_Shn3
        ''' <summary>
        ''' row_start_Nm and col_start_Nm equal the row 4 and starting column 5 that
        ''' subOvrHeadItemSet uses for this layout's five category headings.
        ''' </summary>
        row_start_header = 1         'ヘッダー開始行
        row_start_item = 7           '明細開始行
        row_max = 48                '最大行
        row_del = 48
        col_start = 1               '開始列
        col_max = 9                 '最大列
        col_insatubi = 9            '印刷日位置
        row_start_Nm = 4
        col_start_Nm = 5
    End Enum
    'アレルギー食品マスタリスト
    Private Enum c_list_Shn4
        ''' <summary>
        ''' Allergen list pages hold 42 detail rows. row_start_alr and col_start_alr match the row 4
        ''' and column 3 where subOvrHeadItemSet writes allergen names, and the detail marks use the
        ''' same column origin.
        ''' </summary>
        row_start_header = 1         'ヘッダー開始行
        row_start_item = 7           '明細開始行
        row_max = 42                '最大行
        row_del = 42
        col_start = 1               '開始列
        col_max = 52           '最大列
        col_insatubi = 52            '印刷日位置
        row_start_alr = 4
        col_start_alr = 3
    End Enum
    '栄養価マスタリスト
    Private Enum c_list_Shn5
        ''' <summary>
        ''' eiyo_start and eiyo_interval are read directly rather than through pri_srtList. They
        ''' place nutrient headings, units and values from column 3, one column per nutrient.
        ''' </summary>
        row_start_header = 1         'ヘッダー開始行
        row_start_item = 7           '明細開始行
        row_max = 48                '最大行
        row_del = 48
        col_start = 1               '開始列
        col_max = 17                '最大列
        col_insatubi = 17           '印刷日位置
        eiyo_start = 3                   '栄養価１の表示列番号
        eiyo_interval = 1            '栄養価の表示間隔
    End Enum
    '複合食品
    Private Enum c_list_Shn6
        ''' <summary>
        ''' Compound-food detail starts one row earlier than the other layouts (row 6) and allows 60
        ''' rows before subNewPage. Here row_del is not equal to row_max.
        ''' </summary>
        row_start_header = 1         'ヘッダー開始行
        row_start_item = 6           '明細開始行
        row_max = 60                '最大行
        row_del = 48
        col_start = 1               '開始列
        col_max = 9                '最大列
        col_insatubi = 9           '印刷日位置
    End Enum

    '------------------------
    'end Enum定数
    '------------------------

    '------------------------
    'begin 定数
    '------------------------
    '名称定数
    '常食食品マスタ1
    Private Const pri_ON_Mongon As String = "レ"
    ''' <summary>
    ''' Texts for 発注まるめ codes 0 to 3, printed in column 18 of the p_ShnList2 list. Other codes print
    ''' an empty cell.
    ''' </summary>
    Private Const pri_Kiriage_Mongon As String = "切り上げ"
    Private Const pri_ShoriNasi_Mongon As String = "処理無し"
    Private Const pri_Kirisute_Mongon As String = "切り捨て"
    Private Const pri_Sishagonyu_Mongon As String = "四捨五入"
    '常食食品マスタ2
    Private Const pri_Ipan_Mongon As String = "一般"
    ''' <summary>
    ''' Texts for 発注区分 codes 0 to 2, printed in column 20 of the p_ShnList2 list.
    ''' </summary>
    Private Const pri_Ikatu_Mongon As String = "一括"
    Private Const pri_HachuNasi_Mongon As String = "なし"
    ''' <summary>
    ''' Texts for 発注まるめ桁 codes 0 to 2, printed in column 19.
    ''' </summary>
    Private Const pri_1i_Mongon As String = "第１位"
    Private Const pri_2i_Mongon As String = "第２位"
    Private Const pri_3i_Mongon As String = "第３位"
    ''' <summary>
    ''' Texts for 課税区分 codes 0 to 2, printed in column 21.
    ''' </summary>
    Private Const pri_SotoZei_Mongon As String = "外税"
    Private Const pri_UtiZei_Mongon As String = "内税"
    Private Const pri_HiKazei_Mongon As String = "非課税"
    ''' <summary>
    ''' Delivery-day texts chosen by 納品日指定 plus one: value 0 prints 当日, 1 prints １日前, and so on up
    ''' to 4, which prints ４日前.
    ''' </summary>
    Private Const pri_Toujitu_Mongon As String = "当日"
    Private Const pri_Mae1_Mongon As String = "１日前"
    Private Const pri_Mae2_Mongon As String = "２日前"
    Private Const pri_Mae3_Mongon As String = "３日前"
    Private Const pri_Mae4_Mongon As String = "４日前"
    '複合食品
    Private Const pri_Pan_Mongon As String = "パン"
    Private Const pri_Men_Mongon As String = "麺"
    Private Const pri_Sonota_Mongon As String = "その他"
    'アレルギー項目コードマスターの最大数
    Private Const pri_conAlrCdMax As Integer = 50
    'アレルギー項目コードマスターのコード
    Private pri_strAlrNmList(pri_conAlrCdMax) As String
    'アレルギー項目コードマスターのコード(存在するもの)
    Private pri_intAlrCdList As New ArrayList
    'アレルギー分類の最大数
    Private Const pri_conBunCdMax As Integer = 5
    'アレルギー分類のコード
    Private pri_strBunNmList(pri_conAlrCdMax) As String
    '---------------------
    'end 定数
    '---------------------

    '------------------------
    'begin 変数
    '------------------------
    Private pri_datakind As clsEnum.e_data_kind '出力テーブルタイプ
    ''' <summary>
    ''' Food-code range: strShokuS is the inclusive lower bound and strShokuE the inclusive upper
    ''' bound, each held as group, code and branch string. subSetCondition fills it and
    ''' subSetSqlWhere reads it.
    ''' </summary>
    Private Structure srtCdtn
        Public intYousiki As Integer                 '様式
        Public strShokuS As srtShnKey               '食品コード
        Public strShokuE As srtShnKey               '食品コード
    End Structure
    ''' <summary>
    ''' Holds only what subSetCondition last stored. Call that method before the data fetch so the
    ''' WHERE clause gets the requested range.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' Working copy of one layout enum, chosen per print number in subSetDataList. It lets the
    ''' header and data code read row and column limits without branching on the report again.
    ''' </summary>
    Private Structure srtList
        Public row_start_header As Integer      'ヘッダー開始行
        ''' <summary>
        ''' Sheet row of the first detail line. A record's sheet row is this value plus
        ''' pro_intRowCnt.
        ''' </summary>
        Public row_start_item As Integer        '明細前の空行
        ''' <summary>
        ''' Detail rows per page. Each data branch calls subNewPage when pro_intRowCnt equals this
        ''' value.
        ''' </summary>
        Public row_max As Integer               '最大行数
        Public row_del As Integer               '最大行数
        ''' <summary>
        ''' Last column of the layout. The compound list draws its group separator lines from column
        ''' 1 to this column.
        ''' </summary>
        Public col_max As Integer               '準備開始行
        ''' <summary>
        ''' Column where subOvrHeadItemSet prints the print date, on the row after the title.
        ''' </summary>
        Public col_insatubi As Integer          '印刷日の列
    End Structure
    Private pri_srtList As srtList                      '各Listの変数（全部入り）
    '---------------------
    'end 変数
    '---------------------

    '***************************************************************************
    ' モジュール名 : クラスコンストラクタ
    ' 機能　: 
    ' 返り値: なし
    ' 機能説明: 
    ' 備考: 
    '***************************************************************************
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' Hands the form to the base print class. The layout and range are set later, by
        ' fncOvrInitBefore and subSetCondition.
        MyBase.New(prm_form)
    End Sub

    '***************************************************************************
    ' モジュール名 : subSetCondition
    ' 機能　: クラス内保持変数に各検索項目を設定
    ' 返り値: なし
    ' 機能説明: 
    ' 備考: 
    '***************************************************************************
    Public Sub subSetCondition(ByVal prm_intYousiki As Integer, _
                                ByVal prm_intGunS As Integer, _
                                ByVal prm_intGunE As Integer, _
                                ByVal prm_intCodeS As Integer, _
                                ByVal prm_intCodeE As Integer, _
                                ByVal prm_strEdaS As String, _
                                ByVal prm_strEdaE As String)
        '- 帳票区分をクラス内保持変数にセット
        pri_srtCdtn.intYousiki = prm_intYousiki
        '- 機能区分開始をクラス内保持変数にセット
        pri_srtCdtn.strShokuS.intGun = prm_intGunS
        '- 機能区分開始をクラス内保持変数にセット
        pri_srtCdtn.strShokuS.intCode = prm_intCodeS
        '- 機能区分開始をクラス内保持変数にセット
        pri_srtCdtn.strShokuS.strEda = prm_strEdaS

        '- 機能区分終了をクラス内保持変数にセット
        pri_srtCdtn.strShokuE.intGun = prm_intGunE
        '- 機能区分終了をクラス内保持変数にセット
        pri_srtCdtn.strShokuE.intCode = prm_intCodeE
        '- 機能区分終了をクラス内保持変数にセット
        pri_srtCdtn.strShokuE.strEda = prm_strEdaE

    End Sub

    '***************************************************************************
    ' モジュール名 : pubOvrInitBefore
    ' 機能　: オーバーライドされた初期処理前
    ' 返り値: true
    ' 機能説明: 
    ' 備考: 
    '***************************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' The layout must be chosen first. subSetDataList fills pri_srtList for pro_printNo, and
        ' the header and data methods read it.
        Try
            subSetDataList()
            With Me
                '常食一覧
                If .pro_printNo = clsEnum.e_gmn_prt_no.p_ShnList4 Then
                    'アレルギー項目コードマスターの抽出

                    Dim dtMsAlLsit As DataTable
                    Dim strWhere As String
                    Dim intFrom As Integer

                    ' Only allergen codes 1 to 50 are loaded. This matches pri_strAlrNmList, which
                    ' is declared with upper bound 50, so each code can index it directly.
                    strWhere = "アレルギー項目コード BETWEEN 1 AND " & pri_conAlrCdMax
                    ' Reads the allergen item master from the sqlce database kind. The empty
                    ' strings leave the select list and the other query parts unset.
                    dtMsAlLsit = .pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_arlkmk, _
                    "", _
                    strWhere, _
                    "", "", "", _
                    clsEnum.e_db_kind.sqlce)

                    ' The table is disposed once names and codes have been copied into the class
                    ' fields.
                    Using dtMsAlLsit

                        ' Each row stores its name under its own code and appends the code to
                        ' pri_intAlrCdList, so the list keeps the table's row order. That order
                        ' fixes each code's column in both the header and the detail rows: codes
                        ' read as 1, 2, 5 put code 5 at position 2, which is column 5.
                        For intFrom = 0 To dtMsAlLsit.Rows.Count - 1 Step 1
                            Dim intAlrCd As Integer
                            intAlrCd = Integer.Parse(dtMsAlLsit.Rows(intFrom).Item("アレルギー項目コード"))
                            pri_strAlrNmList(intAlrCd) = dtMsAlLsit.Rows(intFrom).Item("アレルギー項目名").ToString
                            pri_intAlrCdList.Add(intAlrCd)
                        Next

                    End Using
                End If

            End With

            '- NORMAL終了
            Return True

        Catch ex As clsShard.ThrowException
            ' Application exceptions get this class and method appended to their route and are
            ' rethrown unchanged. Any other exception is wrapped in a new ThrowException carrying
            ' the same route, so callers see one exception type from every method here.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            Reflection.MethodBase.GetCurrentMethod.Name, _
                            )
            '- 例外を再スロー
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                            Reflection.MethodBase.GetCurrentMethod.Name, _
                                            )
        Finally
            '- Error終了
            '- EndRoutine終了
        End Try

    End Function

    '***************************************************************************
    ' モジュール名 : fncOvrGetDataTable()
    ' 機能　:　オーバーライド用　データセット主処理
    ' 返り値:   
    ' 機能説明: 
    ' 備考: 
    '***************************************************************************
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        Try
            'WHERE文
            Dim strWhereSql As String = ""

            ' The food-table (szi) form of the range is built for every report. The compound list
            ' then retargets it to its own table.
            strWhereSql = subSetSqlWhere(c_list_kind.szi)
            With Me
                If .pro_printNo = clsEnum.e_gmn_prt_no.p_ShnList4 Then
                    ' The allergen list reads data kind m_shnMst6 filtered by the range.
                    ' subOvrDataSet merges consecutive rows with the same food key into one sheet
                    ' row, one mark per row.
                    Return .pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst6, _
                                                        "", _
                                                        strWhereSql, _
                                                        "", "", "", _
                                                        clsEnum.e_db_kind.sqlce)

                ElseIf .pro_printNo = clsEnum.e_gmn_prt_no.p_ShnList5 Then
                    Dim strSelectList As String = ""
                    ' Only nutrient numbers above 0 from the nutrient master decide which 栄養価
                    ' columns are added to the select list.
                    Dim dt As DataTable = .pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, _
                                                                    "", _
                                                                    "栄養価番号>0", _
                                                                    "", "", "", _
                                                                    clsEnum.e_db_kind.sqlce)
                    Using dt
                        ' Each nutrient adds a column that turns NULL into 0, keeping its own
                        ' name. Numbers 1 and 3 give ", CASE WHEN 栄養価1 IS NULL THEN 0 ELSE 栄養価1
                        ' END [栄養価1] , CASE WHEN 栄養価3 …". Without the zeros, a NULL cell would
                        ' reach Double.Parse in the nutrient branch of subOvrDataSet.
                        For int As Integer = 0 To dt.Rows.Count - 1 Step 1
                            strSelectList = strSelectList & String.Format(", CASE WHEN 栄養価{0} " & _
                                             "IS NULL THEN 0 ELSE 栄養価{0} END [栄養価{0}] ", _
                                                dt.Rows(int).Item("栄養価番号"))
                        Next

                    End Using
                    ' Same data kind as the default branch, but with the generated nutrient
                    ' columns passed as the select list.
                    Return .pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst1, _
                                        strSelectList, _
                                        strWhereSql, _
                                        "", "", "", _
                                        clsEnum.e_db_kind.sqlce)
                ElseIf .pro_printNo = clsEnum.e_gmn_prt_no.p_ShnList6 Then
                    ' The compound list filters on the same group, code and branch columns of
                    ' M_複合食品. The table name inside the range expression is swapped before
                    ' querying data kind p_Print23.
                    strWhereSql = strWhereSql.Replace("M_食品", "M_複合食品")
                    Return .pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print23, _
                                                        "", _
                                                        strWhereSql, _
                                                        "", "", "", _
                                                        clsEnum.e_db_kind.sqlce)

                Else
                    ' p_ShnList1 to p_ShnList3, and any other print number, read m_shnMst1 with
                    ' the range filter.
                    Return .pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst1, _
                                                        "", _
                                                        strWhereSql, _
                                                        "", "", "", _
                                                        clsEnum.e_db_kind.sqlce)
                End If
            End With

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            Reflection.MethodBase.GetCurrentMethod.Name, _
                            )
            '- 例外を再スロー
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                            Reflection.MethodBase.GetCurrentMethod.Name, _
                                            )
        Finally

        End Try

    End Function

    '***************************************************************************
    ' モジュール名 : pubOvrDataSet()
    ' 機能　: オーバーライド用 データをセットする
    ' 返り値   なし:
    ' 機能説明: 印刷するデータをセットする
    ' 備考: 
    '***************************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Dim strPrintWork As String          '印字前処理用
        Dim intColNo As Integer             '列No.
        Dim intRowCur As Integer            '行カーソル
        Dim intDtRow As Integer             'データ行
        Dim intCd As Integer            'コード番号

        Dim strItem As String
        Dim intWk As Integer

        '- 情報セット前に改ページが必要か判断する。
        Try

            ' Each branch writes records row by row at row_start_item plus pro_intRowCnt and
            ' increments the counter once per printed row. When fncPrgrsBarCountUp returns False,
            ' the method returns at once without raising an exception.
            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_ShnList1
                    For intDtRow = 0 To prm_dt.Rows.Count - 1 Step 1

                        ' The equality check starts a new Sheet1 page before the record that finds
                        ' the counter at row_max, so that record is written after the break.
                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage("Sheet1")

                        End If
                        intColNo = 1
                        ' With row_start_item 7, the record written at counter 0 goes to sheet row
                        ' 7 and the one at counter 9 to row 16.
                        intRowCur = pri_srtList.row_start_item + pro_intRowCnt

                        ' A branch number of "_" prints no suffix. Any other value is appended
                        ' after a hyphen.
                        strItem = IIf(prm_dt.Rows(intDtRow)("食品枝番").ToString = "_", "", "-" & prm_dt.Rows(intDtRow)("食品枝番").ToString)

                        ' Group and code are zero-padded to two and three digits. Group 3, code
                        ' 12, branch "A" prints as 03-012-A, and branch "_" prints as 03-012.
                        strPrintWork = String.Format(String.Format("{0 :D2}", prm_dt.Rows(intDtRow)("食品群")) & "-" & _
                                        String.Format("{0 :D3}", prm_dt.Rows(intDtRow)("食品コード")) & strItem)

                        ' Columns 1 to 7 receive text cells in this order: code, 管理コード, the three
                        ' food-name variants, ひらがな and 規格.
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("管理コード").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("週報用食品名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("呼び名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("献立表用食品名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("ひらがな").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("規格").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        ' An origin code of 0 leaves column 8 blank. Positive codes print as
                        ' numbers, and column 9 always gets the origin abbreviation.
                        intCd = Integer.Parse(prm_dt.Rows(intDtRow)("産地コード"))
                        If intCd > 0 Then
                            subDataItemSet(intColNo, intRowCur, intCd, xlColor.Automatic)
                        End If
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("産地略称").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        ' 複合フラグ is compared with 1, while the four later flags are compared with
                        ' True. Each prints レ when set and an empty cell otherwise.
                        strPrintWork = IIf(prm_dt.Rows(intDtRow)("複合フラグ") = 1, "レ", "")
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        ' Column 11 is given format argument 1 before its value is written, and
                        ' column 12 gets 0. In the nutrient branch the same argument position
                        ' takes the nutrient's deci_keta.
                        subCellFormat(intColNo, intRowCur, intColNo, intRowCur, 1)
                        subDataItemSet(intColNo, intRowCur, Convert.ToDouble(Decimal.Parse(prm_dt.Rows(intDtRow)("戻し率"))), xlColor.Automatic)
                        intColNo += 1

                        subCellFormat(intColNo, intRowCur, intColNo, intRowCur, 0)
                        subDataItemSet(intColNo, intRowCur, Integer.Parse(prm_dt.Rows(intDtRow)("廃棄率")), xlColor.Automatic)
                        intColNo += 1
                        strPrintWork = IIf(prm_dt.Rows(intDtRow)("穀類フラグ") = True, "レ", "")
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        strPrintWork = IIf(prm_dt.Rows(intDtRow)("保存食日誌フラグ") = True, "レ", "")
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        strPrintWork = IIf(prm_dt.Rows(intDtRow)("小麦粉フラグ") = True, "レ", "")
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        strPrintWork = IIf(prm_dt.Rows(intDtRow)("お気に入りフラグ") = True, "レ", "")
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        ' The counter advances only after all 16 columns of the record are
                        ' written.
                        pro_intRowCnt = pro_intRowCnt + 1

                        If Not (fncPrgrsBarCountUp()) Then
                            Exit Sub
                        End If

                    Next
                Case clsEnum.e_gmn_prt_no.p_ShnList2
                    ' Copies the form's key into pro_srtPrmkey and loads system information for
                    ' it. Column 22 reads pro_srtPrmkey.sys_inf.tax_rate, so this has to run
                    ' before the loop.
                    pro_srtPrmkey = pro_srtPrmkey_Form
                    pro_clsCom.subSetSystemInf(pro_srtPrmkey)

                    For intDtRow = 0 To prm_dt.Rows.Count - 1 Step 1

                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage("Sheet1")
                        End If
                        intColNo = 1
                        intRowCur = pri_srtList.row_start_item + pro_intRowCnt

                        strItem = IIf(prm_dt.Rows(intDtRow)("食品枝番").ToString = "_", "", "-" & prm_dt.Rows(intDtRow)("食品枝番").ToString)

                        strPrintWork = String.Format(String.Format("{0 :D2}", prm_dt.Rows(intDtRow)("食品群")) & "-" & _
                                        String.Format("{0 :D3}", prm_dt.Rows(intDtRow)("食品コード")) & strItem)

                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("呼び名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        ' Four blocks of unit name, conversion and unit price fill columns 3 to
                        ' 14. 単位2 lands in column 6, and 単価4 in column 14.
                        For int As Integer = 1 To 4 Step 1
                            intColNo += 1
                            subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("単位" & int).ToString, False, xlColor.Automatic, xlColor.Automatic)
                            intColNo += 1
                            subDataItemSet(intColNo, intRowCur, Double.Parse(prm_dt.Rows(intDtRow)("換算" & int)), xlColor.Automatic)

                            intColNo += 1
                            subDataItemSet(intColNo, intRowCur, Double.Parse(prm_dt.Rows(intDtRow)("単価" & int)), xlColor.Automatic)
                        Next

                        intColNo += 1
                        ' A vendor code of 0 leaves column 15 blank. Column 16 always receives the
                        ' vendor abbreviation.
                        intWk = Integer.Parse(prm_dt.Rows(intDtRow)("発注業者コード"))
                        If intWk > 0 Then
                            subDataItemSet(intColNo, intRowCur, Integer.Parse(prm_dt.Rows(intDtRow)("発注業者コード")), xlColor.Automatic)
                        End If
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("業者略称").ToString, False, xlColor.Automatic, xlColor.Automatic)

                        intColNo += 1
                        ' 発注単位 selects which of 単位1 to 単位4 names the order unit in column 17; 3
                        ' prints the 単位3 text. Values outside 1 to 4 leave the cell blank.
                        intWk = prm_dt.Rows(intDtRow)("発注単位")
                        If intWk >= 1 And intWk <= 4 Then
                            subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("単位" & intWk).ToString, False, xlColor.Automatic, xlColor.Automatic)
                        End If

                        intColNo += 1
                        ' Columns 18 to 21 turn codes into texts through Select Case. An unknown
                        ' code sets strPrintWork to empty, so no earlier text carries over.
                        Select Case Integer.Parse(prm_dt.Rows(intDtRow)("発注まるめ"))
                            Case 0
                                strPrintWork = pri_Kiriage_Mongon
                            Case 1
                                strPrintWork = pri_ShoriNasi_Mongon
                            Case 2
                                strPrintWork = pri_Kirisute_Mongon
                            Case 3
                                strPrintWork = pri_Sishagonyu_Mongon
                            Case Else
                                strPrintWork = ""
                        End Select
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        Select Case Integer.Parse(prm_dt.Rows(intDtRow)("発注まるめ桁"))
                            Case 0
                                strPrintWork = pri_1i_Mongon
                            Case 1
                                strPrintWork = pri_2i_Mongon
                            Case 2
                                strPrintWork = pri_3i_Mongon
                            Case Else
                                strPrintWork = ""
                        End Select
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)

                        intColNo += 1
                        Select Case Integer.Parse(prm_dt.Rows(intDtRow)("発注区分"))
                            Case 0
                                strPrintWork = pri_Ipan_Mongon
                            Case 1
                                strPrintWork = pri_Ikatu_Mongon
                            Case 2
                                strPrintWork = pri_HachuNasi_Mongon
                            Case Else
                                strPrintWork = ""
                        End Select
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        Select Case Integer.Parse(prm_dt.Rows(intDtRow)("課税区分"))
                            Case 0
                                strPrintWork = pri_SotoZei_Mongon
                            Case 1
                                strPrintWork = pri_UtiZei_Mongon
                            Case 2
                                strPrintWork = pri_HiKazei_Mongon
                            Case Else
                                strPrintWork = ""
                        End Select
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)

                        intColNo += 1
                        ' Column 22 looks up the rate by 消費税率区分 and right-aligns it in three
                        ' characters before the percent sign. A rate of 8 prints "  8% " and 10
                        ' prints " 10% ".
                        subDataItemSet(intColNo, intRowCur, pro_srtPrmkey.sys_inf.tax_rate(CInt(prm_dt.Rows(intDtRow)("消費税率区分"))).ToString.PadLeft(3) & "% ", False, xlColor.Automatic, xlColor.Automatic)

                        intColNo += 1
                        ' Subtracting -1 adds one, so 納品日指定 -1 reaches case 0 (その他), 0 reaches 当日
                        ' and 4 reaches ４日前 in column 23. Other values print blank.
                        Select Case Integer.Parse(prm_dt.Rows(intDtRow)("納品日指定")) - -1
                            Case 1
                                strPrintWork = pri_Toujitu_Mongon
                            Case 2
                                strPrintWork = pri_Mae1_Mongon
                            Case 3
                                strPrintWork = pri_Mae2_Mongon
                            Case 4
                                strPrintWork = pri_Mae3_Mongon
                            Case 5
                                strPrintWork = pri_Mae4_Mongon
                            Case 0
                                strPrintWork = pri_Sonota_Mongon
                            Case Else
                                strPrintWork = ""
                        End Select
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        pro_intRowCnt = pro_intRowCnt + 1
                        If Not (fncPrgrsBarCountUp()) Then
                            Exit Sub
                        End If

                    Next
                Case clsEnum.e_gmn_prt_no.p_ShnList3
                    ' Names of the six basic food groups. The record's 6つの基礎食品 value indexes this
                    ' array directly for column 3.
                    Dim strKiso() As String = pro_clsCom.fncGetSixKisoShn()
                    intCd = 0
                    For intDtRow = 0 To prm_dt.Rows.Count - 1 Step 1
                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage("Sheet1")
                        End If
                        intColNo = 1
                        intRowCur = pri_srtList.row_start_item + pro_intRowCnt
                        strItem = IIf(prm_dt.Rows(intDtRow)("食品枝番").ToString = "_", "", "-" & prm_dt.Rows(intDtRow)("食品枝番").ToString)
                        strPrintWork = String.Format(String.Format("{0 :D2}", prm_dt.Rows(intDtRow)("食品群")) & "-" & _
                                        String.Format("{0 :D3}", prm_dt.Rows(intDtRow)("食品コード")) & strItem)
                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("呼び名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, strKiso(Integer.Parse(prm_dt.Rows(intDtRow)("6つの基礎食品"))), False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        ' The weekly-report, composition and payment categories each take a code
                        ' column that stays blank for 0 and a name column that is always written,
                        ' filling columns 4 to 9.
                        intCd = Integer.Parse(prm_dt.Rows(intDtRow)("週報分類コード"))
                        If intCd > 0 Then
                            subDataItemSet(intColNo, intRowCur, Integer.Parse(prm_dt.Rows(intDtRow)("週報分類コード")), xlColor.Automatic)
                        End If
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("週報分類名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        intCd = Integer.Parse(prm_dt.Rows(intDtRow)("食品構成コード"))
                        If intCd > 0 Then
                            subDataItemSet(intColNo, intRowCur, Integer.Parse(prm_dt.Rows(intDtRow)("食品構成コード")), xlColor.Automatic)
                        End If
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("食品構成名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        intCd = Integer.Parse(prm_dt.Rows(intDtRow)("支払分類コード"))
                        If intCd > 0 Then
                            subDataItemSet(intColNo, intRowCur, Integer.Parse(prm_dt.Rows(intDtRow)("支払分類コード")), xlColor.Automatic)
                        End If
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("支払分類名").ToString, False, xlColor.Automatic, xlColor.Automatic)

                        pro_intRowCnt = pro_intRowCnt + 1
                        If Not (fncPrgrsBarCountUp()) Then
                            Exit Sub
                        End If

                    Next

                Case clsEnum.e_gmn_prt_no.p_ShnList4
                    'アレルギー食品一覧　該当する場合はマークを入れる
                    Dim strZenhanKs As String = ""
                    Dim strTentaiKs As String = ""
                    intColNo = 1
                    intRowCur = pri_srtList.row_start_item + pro_intRowCnt
                    For intDtRow = 0 To prm_dt.Rows.Count - 1 Step 1
                        Dim intAlrBun As Integer
                        Dim strAlrBunMk As String
                        '食品ごとに1行出力する（群・コード・枝番で判定）
                        strZenhanKs = prm_dt.Rows(intDtRow)("食品群") & "-" & prm_dt.Rows(intDtRow)("食品コード") & "-" & prm_dt.Rows(intDtRow)("食品枝番")
                        ' A page break happens only when the page is full and a new food starts.
                        ' Further allergen records for the food already on the last row still mark
                        ' that row.
                        If pro_intRowCnt = 0 Or pro_intRowCnt = pri_srtList.row_max Then
                            If pro_intRowCnt = pri_srtList.row_max And Not (strZenhanKs = strTentaiKs) Then
                                subNewPage("Sheet1")
                            End If
                        End If
                        ' A new key writes code and name in columns 1 and 2 and advances the
                        ' counter. intRowCur keeps pointing at that row for the marks that follow.
                        If Not (strZenhanKs = strTentaiKs) Then
                            intColNo = 1
                            intRowCur = pri_srtList.row_start_item + pro_intRowCnt

                            strItem = IIf(prm_dt.Rows(intDtRow)("食品枝番").ToString = "_", "", "-" & prm_dt.Rows(intDtRow)("食品枝番").ToString)

                            strPrintWork = String.Format(String.Format("{0 :D2}", prm_dt.Rows(intDtRow)("食品群")) & "-" & _
                                            String.Format("{0 :D3}", prm_dt.Rows(intDtRow)("食品コード")) & strItem)

                            subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                            intColNo += 1
                            subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("呼び名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                            strTentaiKs = strZenhanKs

                            ' In this branch, progress is counted per printed food rather than per
                            ' record.
                            pro_intRowCnt = pro_intRowCnt + 1
                            If Not (fncPrgrsBarCountUp()) Then
                                Exit Sub
                            End If
                        End If

                        'アレルギー分類
                        intAlrBun = 0
                        ' A record whose allergen code is NULL or 0 produces only the food row and
                        ' no mark.
                        If IsDBNull(prm_dt.Rows(intDtRow)("アレルギー項目コード")) OrElse prm_dt.Rows(intDtRow)("アレルギー項目コード") = 0 Then
                        Else
                            ' The mark column is 3 plus the code's position in pri_intAlrCdList,
                            ' the same position the header uses. With list 1, 2, 5, code 5 gives
                            ' position 2 and column 5.
                            For intAlrIdx As Integer = 0 To pri_intAlrCdList.Count - 1 Step 1
                                Dim intAlrCd As Integer
                                intAlrCd = prm_dt.Rows(intDtRow)("アレルギー項目コード")
                                If intAlrCd = Integer.Parse(pri_intAlrCdList(intAlrIdx)) Then
                                    intAlrBun = intAlrIdx
                                    Exit For
                                End If
                            Next
                            ' アレルギー区分 1 prints ○; any other value prints △.
                            strAlrBunMk = IIf(prm_dt.Rows(intDtRow)("アレルギー区分") = 1, PRI_AL_MK_ALR, PRI_AL_MK_CONT)
                            subDataItemSet(3 + intAlrBun, intRowCur, strAlrBunMk, False, xlColor.Automatic, xlColor.Automatic)
                        End If
                    Next

                Case clsEnum.e_gmn_prt_no.p_ShnList5
                    'レコード数ループ
                    For intDtRow = 0 To prm_dt.Rows.Count - 1 Step 1
                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage("Sheet1")
                        End If
                        intColNo = 1
                        intRowCur = pri_srtList.row_start_item + pro_intRowCnt
                        strItem = IIf(prm_dt.Rows(intDtRow)("食品枝番").ToString = "_", "", "-" & prm_dt.Rows(intDtRow)("食品枝番").ToString)
                        strPrintWork = String.Format(String.Format("{0 :D2}", prm_dt.Rows(intDtRow)("食品群")) & "-" & _
                                        String.Format("{0 :D3}", prm_dt.Rows(intDtRow)("食品コード")) & strItem)

                        subDataItemSet(intColNo, intRowCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1
                        subDataItemSet(intColNo, intRowCur, prm_dt.Rows(intDtRow)("呼び名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        intColNo += 1

                        ' 小数点桁数セットされているもを
                        ' その桁数設定に
                        Dim intDeciKeta As Integer
                        ' Nutrient cells run from eiyo_start across pro_intEiyoMax entries of
                        ' pro_srtEiyoInfo, so entry 2 goes to column 5. Each cell is formatted
                        ' with that nutrient's deci_keta before its value is written.
                        For int As Integer = 0 To pro_intEiyoMax - 1 Step 1

                            intDeciKeta = pro_srtEiyoInfo(int).deci_keta

                            subCellFormat(c_list_Shn5.eiyo_start + int, intRowCur, c_list_Shn5.eiyo_start + int, intRowCur, intDeciKeta)

                            Dim intEiyoCd As Integer = pro_srtEiyoInfo(int).no
                            ' 	栄養価１ｇあたりの Kjに該当する場合

                            If intEiyoCd = 0 Then
                                ' Nutrient number 0 has no column of its own. fncGetKj derives its
                                ' value from the 栄養価1 cell of the record.
                                Dim data As Double = pro_clsCom.fncGetKj(CInt(prm_dt.Rows(intDtRow)("栄養価" & "1")))
                                subDataItemSet(c_list_Shn5.eiyo_start + int, intRowCur, data, xlColor.Automatic)
                            Else
                                ' Other numbers read the matching 栄養価 column, which the query in
                                ' fncOvrGetDataTable returns as 0 when NULL.
                                subDataItemSet(c_list_Shn5.eiyo_start + int, intRowCur, Double.Parse(prm_dt.Rows(intDtRow)("栄養価" & intEiyoCd)), xlColor.Automatic)
                            End If

                        Next

                        pro_intRowCnt = pro_intRowCnt + 1
                        If Not (fncPrgrsBarCountUp()) Then
                            Exit Sub
                        End If

                    Next

                Case clsEnum.e_gmn_prt_no.p_ShnList6
                    ' intColCur is used as the sheet row, computed as row_start_item plus
                    ' pro_intRowCnt.
                    Dim intColCur As Integer = 0
                    For intDtRow = 0 To prm_dt.Rows.Count - 1 Step 1

                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage("Sheet1")
                        End If

                        intColCur = pri_srtList.row_start_item + pro_intRowCnt
                        ' 種別 1 records describe a compound food and 種別 2 records one of its
                        ' components; each record takes one sheet row. A thin black line is drawn
                        ' above each compound food except when the counter equals
                        ' fncGetRowStart().
                        If Integer.Parse(prm_dt.Rows(intDtRow)("種別")) = 1 Then
                            If pro_intRowCnt <> fncGetRowStart() Then
                                subSetLineTop(1, pri_srtList.col_max, intColCur, AdvanceSoftware.VBReport7.BorderStyle.Thin, xlColor.Black, True)
                            End If
                        End If

                        If Integer.Parse(prm_dt.Rows(intDtRow)("種別")) = 1 Then
                            strItem = IIf(prm_dt.Rows(intDtRow)("食品枝番").ToString = "_", "", "-" & prm_dt.Rows(intDtRow)("食品枝番").ToString)
                            strPrintWork = String.Format(String.Format("{0 :D2}", prm_dt.Rows(intDtRow)("食品群")) & "-" & _
                                                String.Format("{0 :D3}", prm_dt.Rows(intDtRow)("食品コード")) & strItem)
                            ' Compound rows fill columns 1, 2, 6 and 9. Component rows fill
                            ' columns 3, 4, 5, 7 and 8, so each kind occupies its own set of
                            ' columns.
                            subDataItemSet(1, intColCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                            subDataItemSet(2, intColCur, prm_dt.Rows(intDtRow)("食品名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        End If

                        If Integer.Parse(prm_dt.Rows(intDtRow)("種別")) = 2 Then
                            strItem = IIf(prm_dt.Rows(intDtRow)("構成食品枝番").ToString = "_", "", "-" & prm_dt.Rows(intDtRow)("構成食品枝番").ToString)
                            strPrintWork = String.Format("{0 :D2}", prm_dt.Rows(intDtRow)("構成食品群")) & "-" & _
                                                String.Format("{0 :D3}", prm_dt.Rows(intDtRow)("構成食品コード")) & strItem
                            subDataItemSet(3, intColCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)

                            ' アレルギーフラグ 1 prints clsShard.pub_strAryMark in column 4; other values
                            ' leave it empty.
                            subDataItemSet(4, intColCur, If(prm_dt.Rows(intDtRow)("アレルギーフラグ") = 1, clsShard.pub_strAryMark, ""), False, xlColor.Automatic, xlColor.Automatic)
                            subDataItemSet(5, intColCur, prm_dt.Rows(intDtRow)("構成食品名").ToString, False, xlColor.Automatic, xlColor.Automatic)
                        End If

                        If Integer.Parse(prm_dt.Rows(intDtRow)("種別")) = 1 Then
                            subDataItemSet(6, intColCur, Convert.ToDouble(Decimal.Parse(prm_dt.Rows(intDtRow)("製品重量"))), xlColor.Automatic)
                        End If
                        If Integer.Parse(prm_dt.Rows(intDtRow)("種別")) = 2 Then
                            subDataItemSet(7, intColCur, Convert.ToDouble(Decimal.Parse(prm_dt.Rows(intDtRow)("構成分量"))), xlColor.Automatic)
                            subDataItemSet(8, intColCur, Convert.ToDouble(Decimal.Parse(prm_dt.Rows(intDtRow)("構成比率"))), xlColor.Automatic)
                        End If

                        If Integer.Parse(prm_dt.Rows(intDtRow)("種別")) = 1 Then
                            strPrintWork = ""
                            ' 複合食品区分 0 prints その他, 1 prints パン and 2 prints 麺. Other values leave
                            ' column 9 empty, because strPrintWork was cleared just before.
                            Select Case Integer.Parse(prm_dt.Rows(intDtRow)("複合食品区分"))
                                Case 1
                                    strPrintWork = pri_Pan_Mongon
                                Case 2
                                    strPrintWork = pri_Men_Mongon
                                Case 0
                                    strPrintWork = pri_Sonota_Mongon
                            End Select
                            subDataItemSet(9, intColCur, strPrintWork, False, xlColor.Automatic, xlColor.Automatic)
                        End If

                        pro_intRowCnt = pro_intRowCnt + 1
                        If Not (fncPrgrsBarCountUp()) Then
                            Exit Sub
                        End If

                    Next

                    ' After the last record, a line is drawn on top of the next free row to close
                    ' the final group, unless the page is already full.
                    If pro_intRowCnt < pri_srtList.row_max Then
                        intColCur = pri_srtList.row_start_item + pro_intRowCnt
                        subSetLineTop(1, pri_srtList.col_max, intColCur, AdvanceSoftware.VBReport7.BorderStyle.Thin, xlColor.Black, True)
                    End If

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            Reflection.MethodBase.GetCurrentMethod.Name, _
                            )
            '- 例外を再スロー
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                            Reflection.MethodBase.GetCurrentMethod.Name, _
                                            )
        Finally

        End Try

    End Sub

    '***************************************************************************
    ' モジュール名 : subSetDataList
    ' 機能　: 
    ' 返り値: なし
    ' 機能説明: 
    ' 備考: 
    '***************************************************************************
    Private Sub subSetDataList()
        Try

            ' Copies the layout enum for pro_printNo into pri_srtList. A print number outside the
            ' six lists leaves pri_srtList as it was.
            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_ShnList1
                    Me.pri_srtList.row_start_header = c_list_Shn1.row_start_header
                    Me.pri_srtList.row_start_item = c_list_Shn1.row_start_item
                    Me.pri_srtList.row_max = c_list_Shn1.row_max
                    Me.pri_srtList.row_del = c_list_Shn1.row_del
                    Me.pri_srtList.col_max = c_list_Shn1.col_max
                    Me.pri_srtList.col_insatubi = c_list_Shn1.col_insatubi
                Case clsEnum.e_gmn_prt_no.p_ShnList2
                    Me.pri_srtList.row_start_header = c_list_Shn2.row_start_header
                    Me.pri_srtList.row_start_item = c_list_Shn2.row_start_item
                    Me.pri_srtList.row_max = c_list_Shn2.row_max
                    Me.pri_srtList.row_del = c_list_Shn2.row_del
                    Me.pri_srtList.col_max = c_list_Shn2.col_max
                    Me.pri_srtList.col_insatubi = c_list_Shn2.col_insatubi
                Case clsEnum.e_gmn_prt_no.p_ShnList3
                    Me.pri_srtList.row_start_header = c_list_Shn3.row_start_header
                    Me.pri_srtList.row_start_item = c_list_Shn3.row_start_item
                    Me.pri_srtList.row_max = c_list_Shn3.row_max
                    Me.pri_srtList.row_del = c_list_Shn3.row_del
                    Me.pri_srtList.col_max = c_list_Shn3.col_max
                    Me.pri_srtList.col_insatubi = c_list_Shn3.col_insatubi

                ' The allergen layout differs from the others in its 42-row page and its 52
                ' columns, which leave room for the allergen mark columns from column 3.
                Case clsEnum.e_gmn_prt_no.p_ShnList4
                    Me.pri_srtList.row_start_header = c_list_Shn4.row_start_header
                    Me.pri_srtList.row_start_item = c_list_Shn4.row_start_item
                    Me.pri_srtList.row_max = c_list_Shn4.row_max
                    Me.pri_srtList.row_del = c_list_Shn4.row_del
                    Me.pri_srtList.col_max = c_list_Shn4.col_max
                    Me.pri_srtList.col_insatubi = c_list_Shn4.col_insatubi

                Case clsEnum.e_gmn_prt_no.p_ShnList5
                    Me.pri_srtList.row_start_header = c_list_Shn5.row_start_header
                    Me.pri_srtList.row_start_item = c_list_Shn5.row_start_item
                    Me.pri_srtList.row_max = c_list_Shn5.row_max
                    Me.pri_srtList.row_del = c_list_Shn5.row_del
                    Me.pri_srtList.col_max = c_list_Shn5.col_max
                    Me.pri_srtList.col_insatubi = c_list_Shn5.col_insatubi

                Case clsEnum.e_gmn_prt_no.p_ShnList6
                    Me.pri_srtList.row_start_header = c_list_Shn6.row_start_header
                    Me.pri_srtList.row_start_item = c_list_Shn6.row_start_item
                    Me.pri_srtList.row_max = c_list_Shn6.row_max
                    Me.pri_srtList.row_del = c_list_Shn6.row_del
                    Me.pri_srtList.col_max = c_list_Shn6.col_max
                    Me.pri_srtList.col_insatubi = c_list_Shn6.col_insatubi
            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            Reflection.MethodBase.GetCurrentMethod.Name, _
                            )
            '- 例外を再スロー
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                            Reflection.MethodBase.GetCurrentMethod.Name, _
                                            )
        Finally

        End Try
    End Sub

    '***************************************************************************
    ' モジュール名 : subOvrHeadItemSet
    ' 機能　: ヘッダーセット
    ' 返り値: なし
    ' 機能説明: 
    ' 備考: 
    '***************************************************************************
    Protected Overrides Sub subOvrHeadItemSet()

        Dim intColNo As Integer    'Excel印字列No.
        Dim intRowCur As Integer    '行カーソル
        Dim intLoop As Integer          'ループカウンタ
        Dim intAlrCd As Integer
        Try
            ' The title goes in column 1 of row_start_header, and the print date in col_insatubi
            ' on the following row.
            intRowCur = pri_srtList.row_start_header
            With Me
                'タイトル
                subHeadItemSetTitle(1, intRowCur, "")

                intRowCur = pri_srtList.row_start_header + 1

                subHeadItemSetPrintDate(pri_srtList.col_insatubi, intRowCur)
                '
                If pro_printNo = clsEnum.e_gmn_prt_no.p_ShnList3 Then
                    'アレルギー分類
                    intColNo = 5
                    ' Five headings from pri_strBunNmList entries 1 to 5 go to row 4, columns 5 to
                    ' 9, matching c_list_Shn3.row_start_Nm and col_start_Nm.
                    For intLoop = 1 To 5 Step 1
                        subHeadItemSetItem(intColNo, 4, pri_strBunNmList(intLoop), False)
                        intColNo += 1
                    Next
                ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_ShnList4 Then
                    ' Allergen names follow pri_intAlrCdList order from column 3. Header column
                    ' and detail mark column therefore agree for every loaded code.
                    intColNo = 3
                    For cnt As Integer = 1 To pri_intAlrCdList.Count Step 1
                        intAlrCd = Integer.Parse(pri_intAlrCdList(cnt - 1))
                        subHeadItemSetItem(intColNo, 4, pri_strAlrNmList(intAlrCd), False)

                        intColNo += 1
                    Next
                ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_ShnList5 Then

                    ' Nutrient names go two rows below the print-date row (row 4) and units two
                    ' rows further down (row 6). Both start at eiyo_start with one column per
                    ' nutrient.
                    intRowCur = intRowCur + 2
                    subHeadItemSetEiyoNm(intRowCur, c_list_Shn5.eiyo_start, c_list_Shn5.eiyo_interval)
                    intRowCur = intRowCur + 2
                    subHeadItemSetEiyoTani(intRowCur, c_list_Shn5.eiyo_start, c_list_Shn5.eiyo_interval)

                End If
            End With
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            Reflection.MethodBase.GetCurrentMethod.Name, _
                            )
            '- 例外を再スロー
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                            Reflection.MethodBase.GetCurrentMethod.Name, _
                                            )
        Finally

        End Try

    End Sub


    '***************************************************************************
    ' モジュール名: fncSetSqlWhere
    ' 機能　: SQL文のWHERE句を設定
    ' 返り値:   SQL文のWHERE句
    ' 機能説明: 
    ' 備考: 
    '***************************************************************************
    Private Function subSetSqlWhere(ByVal prmKind As Integer) As String

        Dim strSql As String = ""
        Dim strWhereSql As String
        Dim strFrom As String
        Dim strTo As String
        Dim strFromGun As String
        Dim strFromCod As String

        Try
            strSql = ""
            Select Case prmKind
                Case c_list_kind.szi
                    ' Both bounds are built as zero-padded text: group and code each get 000
                    ' prefixed and only the last three characters kept. Group 3 and code 12 become
                    ' 003012, and the branch string is then appended.
                    strFromGun = "000" & pri_srtCdtn.strShokuS.intGun.ToString
                    strFromCod = "000" & pri_srtCdtn.strShokuS.intCode.ToString
                    strFrom = strFromGun.Substring(strFromGun.Length - 3) & strFromCod.Substring(strFromCod.Length - 3) _
                                & pri_srtCdtn.strShokuS.strEda

                    strFromGun = "000" & pri_srtCdtn.strShokuE.intGun.ToString
                    strFromCod = "000" & pri_srtCdtn.strShokuE.intCode.ToString
                    strTo = strFromGun.Substring(strFromGun.Length - 3) & strFromCod.Substring(strFromCod.Length - 3) _
                                & pri_srtCdtn.strShokuE.strEda

                    ' The SQL side pads the same way: '000' plus the value, read for three
                    ' characters from position LEN+1. Group 3 gives '0003' read from position 2,
                    ' which is '003', so text comparison follows numeric order for values of up to
                    ' three digits.
                    strWhereSql = "(SUBSTRING('000' + CAST(M_食品.食品群 AS nvarchar(3)),LEN(M_食品.食品群) + 1, 3) + "
                    strWhereSql = strWhereSql & "SUBSTRING('000' + CAST(M_食品.食品コード AS nvarchar(3)),LEN(M_食品.食品コード) + 1, 3) + "
                    '食品枝番追加
                    strWhereSql = strWhereSql & "M_食品.食品枝番) >= '" & strFrom.Replace("'", "''") & "'"
                    strWhereSql = strWhereSql & "and "
                    strWhereSql = strWhereSql & "(SUBSTRING('000' + CAST(M_食品.食品群 AS nvarchar(3)),LEN(M_食品.食品群) + 1, 3)+ "
                    strWhereSql = strWhereSql & "SUBSTRING('000' + CAST(M_食品.食品コード AS nvarchar(3)),LEN(M_食品.食品コード) + 1, 3) +"
                    strWhereSql = strWhereSql & "M_食品.食品枝番) <= '" & strTo.Replace("'", "''") & "'"

                Case Else
                    ' This form compares only group and code of M_食品成分, padded the same way,
                    ' without a branch number.
                    strFromGun = "000" & pri_srtCdtn.strShokuS.intGun.ToString
                    strFromCod = "000" & pri_srtCdtn.strShokuS.intCode.ToString
                    strFrom = strFromGun.Substring(strFromGun.Length - 3) & strFromCod.Substring(strFromCod.Length - 3)

                    strFromGun = "000" & pri_srtCdtn.strShokuE.intGun.ToString
                    strFromCod = "000" & pri_srtCdtn.strShokuE.intCode.ToString
                    strTo = strFromGun.Substring(strFromGun.Length - 3) & strFromCod.Substring(strFromCod.Length - 3)

                    strWhereSql = "(SUBSTRING('000' + CAST(M_食品成分.食品成分群 AS nvarchar(3)),LEN(M_食品成分.食品成分群) + 1, 3) + "
                    strWhereSql = strWhereSql & "SUBSTRING('000' + CAST(M_食品成分.食品成分コード AS nvarchar(3)),LEN(M_食品成分.食品成分コード) + 1, 3)) "
                    strWhereSql = strWhereSql & ">= '" & strFrom & "'"
                    strWhereSql = strWhereSql & "and "
                    strWhereSql = strWhereSql & "(SUBSTRING('000' + CAST(M_食品成分.食品成分群 AS nvarchar(3)),LEN(M_食品成分.食品成分群) + 1, 3) + "
                    strWhereSql = strWhereSql & "SUBSTRING('000' + CAST(M_食品成分.食品成分コード AS nvarchar(3)),LEN(M_食品成分.食品成分コード) + 1, 3)) "
                    strWhereSql = strWhereSql & "<= '" & strTo & "'"
            End Select
            strSql = strWhereSql

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                            Reflection.MethodBase.GetCurrentMethod.Name, _
                            )
            '- 例外を再スロー
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                            Reflection.MethodBase.GetCurrentMethod.Name, _
                                            )
        Finally
            '- Error終了
            '- EndRoutine終了
        End Try
        ' Returns the condition without the WHERE keyword. fncOvrGetDataTable passes it as the
        ' third argument of fncGetTblData.
        Return strSql
    End Function


End Class
