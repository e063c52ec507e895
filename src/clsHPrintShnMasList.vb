' Prints food master lists in seven layouts chosen by pro_printNo, through overrides of
' clsBasePrint hooks. subSetCondition stores the food key range. fncOvrInitBefore loads category
' names, fills the page grid pri_srtList via subSetDataList and, for the allergy list, fills the
' allergy code and name tables; later steps read all of these. fncOvrGetDataTable fetches rows
' limited by the range from subSetSqlWhere, and subOvrHeadItemSet prints the title, date and
' layout headings. subOvrDataSet passes the rows to one detail writer per layout, which places
' cells at row_start_item plus the shared counter pro_intRowCnt and breaks pages at row_max.
Option Explicit On

Public Class clsHPrintShnMasList
    Inherits clsBasePrint
#Region "列挙体"
    ''' <summary> 作表開始の行列定数 </summary>
    Private Enum c_list_Shn1
        ''' <summary>
        ''' Layout 1 grid: the title is on sheet row 1 and details start at row 7, with 48 detail
        ''' rows per page (sheet rows 7 to 54). There are 15 columns, from food code to the
        ''' favourite flag, and the print date goes in column 15, the last one.
        ''' </summary>
        row_start_header = 1
        row_start_item = 7
        row_max = 48
        row_del = 48
        col_start = 1
        col_max = 15
        col_insatubi = 15
    End Enum

    ''' <summary>
    ''' Layout 2 grid: 26 columns are the code and name plus four sets of unit, conversion and price
    ''' and four sets of lot unit, lot conversion and lot price (2 + 12 + 12 = 26).
    ''' </summary>
    Private Enum c_list_Shn2
        row_start_header = 1
        row_start_item = 7
        row_max = 48
        row_del = 48
        col_start = 1
        col_max = 26
        col_insatubi = 26
    End Enum

    ''' <summary>
    ''' Layout 3 grid: group headings go on row 4 from column 3. Up to 6 groups fit on a page at two
    ''' columns each, so the last group ends at column 3 + 2×6 − 1 = 14, which equals col_max.
    ''' </summary>
    Private Enum c_list_Shn3
        row_start_header = 1
        row_start_item = 7
        row_max = 48
        row_del = 48
        col_start = 1
        col_max = 14
        col_insatubi = 14
        row_start_Nm = 4
        col_start_Nm = 5
        row_start_column = 4
        col_start_column = 3
        column_max = 6
    End Enum

    ''' <summary>
    ''' Layout 4 grid: the same scheme as layout 3 with 8 order groups per page, so the group
    ''' columns run from 3 to 3 + 2×8 − 1 = 18, which equals col_max.
    ''' </summary>
    Private Enum c_list_Shn4
        row_start_header = 1
        row_start_item = 7
        row_max = 48
        row_del = 48
        col_start = 1
        col_max = 18
        col_insatubi = 18
        row_start_column = 4
        col_start_column = 3
        column_max = 8
    End Enum

    ''' <summary>
    ''' Layout 5 grid: 42 detail rows per page (rows 7 to 48). Allergy names go on row 4 starting at
    ''' column 3, so the up to 50 allergy columns fill columns 3 to 52, which matches col_max.
    ''' </summary>
    Private Enum c_list_Shn5
        row_start_header = 1
        row_start_item = 7
        row_max = 42
        row_del = 42
        col_start = 1
        col_max = 52
        col_insatubi = 52
        row_start_alr = 4
        col_start_alr = 3
    End Enum

    ''' <summary>
    ''' Layout 6 grid: nutrient values start at column 3 and advance one column per nutrient; their
    ''' names and units are printed on header rows 4 and 6, above the first detail row 7.
    ''' </summary>
    Private Enum c_list_Shn6
        row_start_header = 1
        row_start_item = 7
        row_max = 48
        row_del = 48
        col_start = 1
        col_max = 17
        col_insatubi = 17
        eiyo_start = 3
        eiyo_interval = 1
    End Enum

    ''' <summary>
    ''' Layout 7 grid: details begin at row 6 and run up to 60 rows per page (sheet rows 6 to 65)
    ''' across 8 columns.
    ''' </summary>
    Private Enum c_list_Shn7
        row_start_header = 1
        row_start_item = 6
        row_max = 60
        row_del = 48
        col_start = 1
        col_max = 8
        col_insatubi = 8
    End Enum

    ''' <summary>種別列挙体</summary>
    Private Enum c_list_kind
        ''' <summary>
        ''' Kind passed to subSetSqlWhere: szi selects the range on M_食品 keys including the branch,
        ''' and any other value selects the range on M_食品成分 keys without a branch.
        ''' </summary>
        shn = 1    '食品行
        szi = 2    '食品構成行
    End Enum

#End Region

#Region "定数宣言（帳表印字文字列）"

    ''' <summary>
    ''' Check mark printed in a flag column when the flag is on (複合フラグ equal to 1, or 穀類フラグ and
    ''' お気に入りフラグ equal to True).
    ''' </summary>
    Private Const pri_ON_Mongon As String = "レ"       ' ＯＮ時の文字列
    Private Const pri_Kiriage_Mongon As String = "切り上げ"
    Private Const pri_ShoriNasi_Mongon As String = "処理無し"
    Private Const pri_Kirisute_Mongon As String = "切り捨て"
    Private Const pri_Sishagonyu_Mongon As String = "四捨五入"
    Private Const pri_Ipan_Mongon As String = "一般"
    Private Const pri_Ikatu_Mongon As String = "一括"
    Private Const pri_HachuNasi_Mongon As String = "なし"
    Private Const pri_1i_Mongon As String = "第１位"
    Private Const pri_2i_Mongon As String = "第２位"
    Private Const pri_3i_Mongon As String = "第３位"
    Private Const pri_SotoZei_Mongon As String = "外税"
    Private Const pri_UtiZei_Mongon As String = "内税"
    Private Const pri_HiKazei_Mongon As String = "非課税"

    Private Const pri_Toujitu_Mongon As String = "当日"
    Private Const pri_Mae1_Mongon As String = "１日前"
    Private Const pri_Mae2_Mongon As String = "２日前"
    Private Const pri_Mae3_Mongon As String = "３日前"
    Private Const pri_Mae4_Mongon As String = "４日前"
    Private Const pri_Pan_Mongon As String = "パン"
    Private Const pri_Men_Mongon As String = "麺"
    Private Const pri_Sonota_Mongon As String = "その他"
    ''' <summary>
    ''' Subheadings written two rows below each group heading in layouts 3 and 4: this text goes
    ''' over the left (code) column of the pair and the name text over the right one.
    ''' </summary>
    Private Const pri_cord_Mongon As String = "ｺｰﾄﾞ"
    ''' <summary>
    ''' Layout 4 also uses this text as the column name it reads from the group rows, so changing it
    ''' changes both the printed subheading and that column lookup.
    ''' </summary>
    Private Const pri_name_Mongon As String = "名称"
#End Region

#Region "定数宣言"

    'アレルギー表示の印
    Private PRI_AL_MK_NONE As String = ""       '○△印 （0）
    ''' <summary>
    ''' Printed in layout 5 when the row's アレルギー区分 is 1.
    ''' </summary>
    Private PRI_AL_MK_ALR As String = "○"      '○印 （1）
    ''' <summary>
    ''' Printed in layout 5 for any アレルギー区分 other than 1.
    ''' </summary>
    Private PRI_AL_MK_CONT As String = "△"     '△印 （2）
    ''' <summary>
    ''' Upper bound for allergy codes; fncOvrInitBefore reads only codes from 1 up to this value,
    ''' which keeps them inside pri_strAlrNmList.
    ''' </summary>
    Private Const pri_conAlrCdMax As Integer = 50             'アレルギー項目最大数
    ''' <summary>
    ''' Indexed directly by allergy code. The upper bound 50 gives 51 slots, so code 50 is a valid
    ''' index and slot 0 stays unused.
    ''' </summary>
    Private pri_strAlrNmList(pri_conAlrCdMax) As String       'アレルギー項目名称の格納
    ''' <summary>
    ''' Allergy codes in the order they were read. Position j in this list is both the header column
    ''' and the detail column (3 + j) for that code, so the header and the marks line up.
    ''' </summary>
    Private pri_intAlrCdList As New ArrayList                 'アレルギー項目コードの格納


    '分類数の最大数
    Private Const pri_conBunCdMax As Integer = 5

    '分類名称の格納
    Private pri_strBunNmList(pri_conAlrCdMax) As String

#End Region

#Region "構造体宣言"

    'データ項目の定義　
    Private pri_datakind As clsEnum.e_data_kind                '取得データ項目
    ''' <summary>
    ''' Filled by subGetItemData. Layout 1 uses pri_strItems_tounyou as a name list indexed by the
    ''' row's 糖尿区分 value, and pri_strItems_jinzou the same way with 腎臓区分.
    ''' </summary>
    Private pri_strItemData_tounyou As String() = Nothing      '糖尿食事区分
    Private pri_strItems_tounyou As String() = Nothing
    Private pri_strItemData_jinzou As String() = Nothing      '腎臓食事区分
    Private pri_strItems_jinzou As String() = Nothing

    ''' <summary>
    ''' Key range written by subSetCondition and read by subSetSqlWhere; it holds default values
    ''' until subSetCondition runs.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn                             '印刷用条件項目
    ''' <summary>
    ''' Row and column grid copied from one c_list_Shn enum by subSetDataList. The header and detail
    ''' methods read it, so it has to be filled before they run.
    ''' </summary>
    Private pri_srtList As srtList                             '印刷用初期情報

#End Region

#Region " 条件設定メソッド"

    ''' <summary>
    ''' Passes the calling form to clsBasePrint. No state of this class is set here, so the key
    ''' range comes only from a later subSetCondition call.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    '帳票出力に必要な条件設定（食品リスト）
    Public Sub subSetCondition(ByVal prm_intYousiki As Integer, _
                               ByVal prm_intGunS As Integer, ByVal prm_intGunE As Integer, _
                               ByVal prm_intCodeS As Integer, ByVal prm_intCodeE As Integer, _
                               ByVal prm_strEdaS As String, ByVal prm_strEdaE As String)
        ' Stores the start and end food keys (group, code, branch), which subSetSqlWhere later
        ' turns into an inclusive text range; the call has to come before the data is fetched.
        pri_srtCdtn.intYousiki = prm_intYousiki
        pri_srtCdtn.strShokuS.intGun = prm_intGunS
        pri_srtCdtn.strShokuS.intCode = prm_intCodeS
        pri_srtCdtn.strShokuS.strEda = prm_strEdaS
        pri_srtCdtn.strShokuE.intGun = prm_intGunE
        pri_srtCdtn.strShokuE.intCode = prm_intCodeE
        pri_srtCdtn.strShokuE.strEda = prm_strEdaE
    End Sub

#End Region

#Region " オーバーロードメソッド "

    '**************************************************************************************
    '処理概要：初期処理（クラス独自）　オーバーライド
    '引数    ：なし
    '戻り値  ：True  : 処理継続
    '          False : 処理中断
    '備考    ：
    '　　　　メニュー項目に係らず共通の処理
    '**************************************************************************************
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' Loads the diabetes and kidney category names and fixes the page grid for the current
        ' layout. For the allergy list only, it also fills the allergy name array and the ordered
        ' code list that the header and layout 5 depend on.
        Dim strWhere As String      '抽出条件（where以降）
        Dim dtData As DataTable     '取得データテーブル
        Dim intKey As Integer
        Dim i As Integer

        Try

            'データ項目の取得
            pro_clsCom.subGetItemData(clsEnum.e_item_data_kbn.tounyou, pri_strItemData_tounyou, pri_strItems_tounyou)
            ' Both lookups are loaded whatever layout is chosen; layout 1 indexes their name
            ' arrays with the stored category values.
            pro_clsCom.subGetItemData(clsEnum.e_item_data_kbn.jinzou, pri_strItemData_jinzou, pri_strItems_jinzou)

            'リスト設定値の設定
            subSetDataList()

            'アレルギー項目名の取得
            With Me
                ' pri_srtList has just been filled by subSetDataList; of the seven layouts, only
                ' the allergy list needs extra master data here.
                Select Case .pro_printNo
                    Case clsEnum.e_gmn_prt_no.p_hShnList5

                        ' The WHERE clause limits codes to the range 1 to 50, so each code read is
                        ' a valid index into pri_strAlrNmList.
                        strWhere = "アレルギー項目コード BETWEEN 1 AND " + CStr(pri_conAlrCdMax)
                        dtData = .pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_arlkmk, "", strWhere)
                        'アレルギー項目名称の設定
                        '　全てのアレルギー項目名称を取得する
                        Using dtData

                            ' Each allergy row stores its name at the slot for its code and
                            ' appends the code to the ordered list. For example, a row with code 7
                            ' sets slot 7 and makes 7 the next allergy column.
                            For i = 0 To dtData.Rows.Count - 1
                                intKey = Integer.Parse(CStr(dtData.Rows(i).Item("アレルギー項目コード")))
                                pri_strAlrNmList(intKey) = dtData.Rows(i).Item("アレルギー項目名").ToString
                                pri_intAlrCdList.Add(intKey)
                            Next

                        End Using

                End Select
            End With

            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException raised deeper in the call gets this type and method added to its
            ' recorded route and is rethrown.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException that keeps the original as its
            ' inner exception and records where it was caught.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    '**************************************************************************************
    '処理概要：帳票印刷データ取得処理（クラス独自）　オーバーライド
    '引数    ：なし
    '戻り値  ：取得データ
    '備考    ：
    '**************************************************************************************
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' Returns the main rows for the current layout. The food key range from subSetSqlWhere is
        ' applied directly, except in layouts 3 and 4: they fetch their group lists here
        ' unfiltered and apply the range later in per-page detail queries.
        Dim dtData As DataTable        '取得データテーブル
        Dim strWhere As String         '検索条件
        Dim strEipSql As String       '栄養価番号カラム
        Dim datSEipTbl As DataTable   '栄養価マスタテーブル
        Dim i As Integer

        Try
            '検索条件の設定
            strWhere = subSetSqlWhere(c_list_kind.szi)

            'データの取得
            Select Case pro_printNo
                ' Food composition groups, unfiltered; subDetailsPrint_Yoshiki3 lays them out six
                ' to a page.
                Case clsEnum.e_gmn_prt_no.p_hShnList3      '食品構成別
                    dtData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnksi_grp)

                ' Order groups with their names, unfiltered; layout 4 reads their KEY1 and 名称
                ' columns.
                Case clsEnum.e_gmn_prt_no.p_hShnList4      '発注別
                    dtData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.n_hatyu_grp_name)

                ' Allergy rows filtered by the key range, one row per food and allergy, with rows
                ' for a food carrying a null or zero code when it has no allergy.
                Case clsEnum.e_gmn_prt_no.p_hShnList5      'アレルギー
                    dtData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst6 _
                                                                , "" _
                                                                , strWhere _
                                                                )
                ' Builds one extra column per nutrient number above 0 that turns NULL into 0
                ' before the value reaches Double.Parse in layout 6. For number 3 the fragment is
                ' , CASE WHEN 栄養価3 IS NULL THEN 0 ELSE 栄養価3 END [栄養価3].
                Case clsEnum.e_gmn_prt_no.p_hShnList6      '栄養価
                    '栄養価番号カラム
                    strEipSql = ""
                    '栄養価マスタを取得
                    datSEipTbl = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka _
                                                              , "" _
                                                              , "栄養価番号>0" _
                                                            )
                    Using datSEipTbl
                        For i = 0 To datSEipTbl.Rows.Count - 1
                            strEipSql = strEipSql & String.Format(", CASE WHEN 栄養価{0} IS NULL THEN 0 ELSE 栄養価{0} END [栄養価{0}] ", datSEipTbl.Rows(i).Item("栄養価番号"))
                        Next
                    End Using
                    ' The built column list goes in as the second argument, next to the key range.
                    dtData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst1 _
                                                                , strEipSql _
                                                                , strWhere _
                                                                )
                ' The range condition was written against M_食品; replacing that prefix applies the
                ' same condition to M_複合食品, so for example M_食品.食品群 becomes M_複合食品.食品群.
                Case clsEnum.e_gmn_prt_no.p_hShnList7      '複合食品
                    strWhere = strWhere.Replace("M_食品", "M_複合食品")
                    dtData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print23 _
                                                                , "" _
                                                                , strWhere _
                                                                )
                ' Layouts 1 and 2, and any other print number, read the plain food master limited
                ' by the range.
                Case Else
                    dtData = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst1 _
                                                                , "" _
                                                                , strWhere _
                                                                )
            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return dtData

    End Function

    '**************************************************************************************
    '処理概要：データセット処理（クラス独自）　オーバーライド
    '引数    ：[in]帳票データビュー
    '戻り値  ：なし
    '備考    ：
    '　　　　帳票データビューを元に帳票印刷を行う
    '**************************************************************************************
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            ' Passes the rows to the detail writer for the current layout; a print number outside
            ' the seven list layouts writes nothing.
            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_hShnList1
                    subDetailsPrint_Yoshiki1(prm_dt)
                Case clsEnum.e_gmn_prt_no.p_hShnList2
                    subDetailsPrint_Yoshiki2(prm_dt)
                Case clsEnum.e_gmn_prt_no.p_hShnList3
                    subDetailsPrint_Yoshiki3(prm_dt)
                Case clsEnum.e_gmn_prt_no.p_hShnList4
                    subDetailsPrint_Yoshiki4(prm_dt)
                Case clsEnum.e_gmn_prt_no.p_hShnList5
                    subDetailsPrint_Yoshiki5(prm_dt)
                Case clsEnum.e_gmn_prt_no.p_hShnList6
                    subDetailsPrint_Yoshiki6(prm_dt)
                Case clsEnum.e_gmn_prt_no.p_hShnList7
                    subDetailsPrint_Yoshiki7(prm_dt)
            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '**************************************************************************************
    '処理概要：詳細情報前処理（クラス独自）
    '引数    ：なし
    '戻り値  ：なし
    '備考    ：
    '　　　　明細項目を出力する行の設定を行う。
    '**************************************************************************************
    Private Sub subSetDataList()

        Try

            '帳票別初期設定
            With Me
                ' Copies the current layout's enum values into pri_srtList. For an unknown print
                ' number the structure keeps its default zeros. The cases differ only in which
                ' enum they read, so a new layout needs both a new enum and a new case here.
                Select Case pro_printNo
                    Case clsEnum.e_gmn_prt_no.p_hShnList1
                        pri_srtList.row_start_header = CInt(c_list_Shn1.row_start_header)     '表題行
                        pri_srtList.row_start_item = CInt(c_list_Shn1.row_start_item)         '明細行
                        pri_srtList.row_max = CInt(c_list_Shn1.row_max)                     '出力行数
                        pri_srtList.row_del = CInt(c_list_Shn1.row_del)                     '削除行
                        pri_srtList.col_max = CInt(c_list_Shn1.col_max)                     '出力列数
                        pri_srtList.col_insatubi = CInt(c_list_Shn1.col_insatubi)          '作成年月日列
                    Case clsEnum.e_gmn_prt_no.p_hShnList2
                        pri_srtList.row_start_header = CInt(c_list_Shn2.row_start_header)     '表題行
                        pri_srtList.row_start_item = CInt(c_list_Shn2.row_start_item)         '明細行
                        pri_srtList.row_max = CInt(c_list_Shn2.row_max)                     '出力行数
                        pri_srtList.row_del = CInt(c_list_Shn2.row_del)                     '削除行
                        pri_srtList.col_max = CInt(c_list_Shn2.col_max)                     '出力列数
                        pri_srtList.col_insatubi = CInt(c_list_Shn2.col_insatubi)          '作成年月日列
                    Case clsEnum.e_gmn_prt_no.p_hShnList3
                        pri_srtList.row_start_header = CInt(c_list_Shn3.row_start_header)     '表題行
                        pri_srtList.row_start_item = CInt(c_list_Shn3.row_start_item)         '明細行
                        pri_srtList.row_max = CInt(c_list_Shn3.row_max)                     '出力行数
                        pri_srtList.row_del = CInt(c_list_Shn3.row_del)                     '削除行
                        pri_srtList.col_max = CInt(c_list_Shn3.col_max)                     '出力列数
                        pri_srtList.col_insatubi = CInt(c_list_Shn3.col_insatubi)          '作成年月日列
                    Case clsEnum.e_gmn_prt_no.p_hShnList4
                        pri_srtList.row_start_header = CInt(c_list_Shn4.row_start_header)     '表題行
                        pri_srtList.row_start_item = CInt(c_list_Shn4.row_start_item)         '明細行
                        pri_srtList.row_max = CInt(c_list_Shn4.row_max)                     '出力行数
                        pri_srtList.row_del = CInt(c_list_Shn4.row_del)                     '削除行
                        pri_srtList.col_max = CInt(c_list_Shn4.col_max)                     '出力列数
                        pri_srtList.col_insatubi = CInt(c_list_Shn4.col_insatubi)          '作成年月日列
                    Case clsEnum.e_gmn_prt_no.p_hShnList5
                        pri_srtList.row_start_header = CInt(c_list_Shn5.row_start_header)     '表題行
                        pri_srtList.row_start_item = CInt(c_list_Shn5.row_start_item)         '明細行
                        pri_srtList.row_max = CInt(c_list_Shn5.row_max)                     '出力行数
                        pri_srtList.row_del = CInt(c_list_Shn5.row_del)                     '削除行
                        pri_srtList.col_max = CInt(c_list_Shn5.col_max)                     '出力列数
                        pri_srtList.col_insatubi = CInt(c_list_Shn5.col_insatubi)          '作成年月日列
                    Case clsEnum.e_gmn_prt_no.p_hShnList6
                        pri_srtList.row_start_header = CInt(c_list_Shn6.row_start_header)     '表題行
                        pri_srtList.row_start_item = CInt(c_list_Shn6.row_start_item)         '明細行
                        pri_srtList.row_max = CInt(c_list_Shn6.row_max)                     '出力行数
                        pri_srtList.row_del = CInt(c_list_Shn6.row_del)                     '削除行
                        pri_srtList.col_max = CInt(c_list_Shn6.col_max)                     '出力列数
                        pri_srtList.col_insatubi = CInt(c_list_Shn6.col_insatubi)          '作成年月日列

                    Case clsEnum.e_gmn_prt_no.p_hShnList7
                        pri_srtList.row_start_header = CInt(c_list_Shn7.row_start_header)     '表題行
                        pri_srtList.row_start_item = CInt(c_list_Shn7.row_start_item)         '明細行
                        pri_srtList.row_max = CInt(c_list_Shn7.row_max)                     '出力行数
                        pri_srtList.row_del = CInt(c_list_Shn7.row_del)                     '削除行
                        pri_srtList.col_max = CInt(c_list_Shn7.col_max)                     '出力列数
                        pri_srtList.col_insatubi = CInt(c_list_Shn7.col_insatubi)          '作成年月日列

                End Select

            End With

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '**************************************************************************************
    '処理概要：表題項目印字処理　オーバーライド
    '引数    ：なし
    '戻り値  ：なし
    '備考    ：
    '　　　　帳票の表題項目を出力する。
    '**************************************************************************************
    Protected Overrides Sub subOvrHeadItemSet()
        ' Prints the title on the header row and the print date one row below in column
        ' col_insatubi. It then prints the layout-specific headings: allergy names for layout 5,
        ' and nutrient names and units for layout 6.
        Dim idx As Integer
        Dim intRow As Integer       'データを出力する行

        Dim AlrVal As Integer, AlrCnt As Integer      'アレルギーコードとカウンタ

        Try
            intRow = pri_srtList.row_start_header
            '表題の出力
            subHeadItemSetTitle(1, intRow, "")              '食品リストタイトル印字

            ' With header row 1 in every enum, the date goes on row 2.
            intRow = pri_srtList.row_start_header + 1
            '******************************************************
            '作成日の印字列
            '******************************************************
            idx = pri_srtList.col_insatubi
            ' The print date goes in the last grid column, for example column 15 in layout 1 and
            ' column 26 in layout 2.
            subHeadItemSetPrintDate(idx, intRow)            '作成年月日印字

            '作表項目別明細タイトル
            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_hShnList5
                    ' Allergy names go on row 4 from column 3, one column per loaded code in list
                    ' order. With codes 1, 2 and 5 loaded, the names fill columns 3, 4 and 5.
                    idx = CInt(c_list_Shn5.col_start_alr)
                    For AlrCnt = 1 To (pri_intAlrCdList.Count)
                        ' The ArrayList holds boxed integers, so each value is converted back to
                        ' Integer before it indexes the name array.
                        AlrVal = Integer.Parse(CStr(pri_intAlrCdList.Item(AlrCnt - 1)))
                        subHeadItemSetItem(idx, CInt(c_list_Shn5.row_start_alr), pri_strAlrNmList(AlrVal), False)
                        idx = idx + 1
                    Next

                Case clsEnum.e_gmn_prt_no.p_hShnList6
                    ' Row 2 + 2 = 4 holds the nutrient names, starting at column 3.
                    intRow = intRow + 2
                    subHeadItemSetEiyoNm(intRow, CInt(c_list_Shn6.eiyo_start), 1)
                    ' Row 6 holds the units, just above the first detail row 7.
                    intRow = intRow + 2
                    subHeadItemSetEiyoTani(intRow, CInt(c_list_Shn6.eiyo_start), 1)

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

#Region " 帳票印刷データ取得処理　SQL条件設定処理 "
    '**************************************************************************************
    '処理概要：帳票印刷データ取得処理　SQL条件設定処理
    '引数    ：[in]検索データの種別
    '戻り値  ：検索条件のSQL文
    '備考    ：
    '　　　　検索条件のSQL文を作成し取得する
    '**************************************************************************************
    Private Function subSetSqlWhere(ByVal prmKind As Integer) As String
        ' Builds a WHERE fragment that compares a concatenated text key with the start and end
        ' keys from pri_srtCdtn. A text comparison gives numeric order here because the group and
        ' the code are padded to three digits on both the VB side and the SQL side.
        Dim strWhereStr As String             '取得SQL文
        Dim strSql1 As String             '取得SQL

        Dim strM1 As String
        Dim strM2 As String
        Dim strS1 As String
        Dim strS2 As String

        Try
            strWhereStr = ""
            Select Case prmKind
                Case c_list_kind.szi
                    '食品の場合
                    strM1 = "000" + pri_srtCdtn.strShokuS.intGun.ToString
                    strM2 = "000" + pri_srtCdtn.strShokuS.intCode.ToString
                    ' Single quotes in the branch are doubled so the value stays inside the SQL
                    ' string literal.
                    strS1 = strM1.Substring(strM1.Length - 3) + strM2.Substring(strM2.Length - 3) + Replace(pri_srtCdtn.strShokuS.strEda, "'", "''")
                    ' The end key is built the same way from the end condition.
                    strM1 = "000" + pri_srtCdtn.strShokuE.intGun.ToString
                    strM2 = "000" + pri_srtCdtn.strShokuE.intCode.ToString
                    strS2 = strM1.Substring(strM1.Length - 3) + strM2.Substring(strM2.Length - 3) + Replace(pri_srtCdtn.strShokuE.strEda, "'", "''")

                    ' The SQL side pads the same way. For group 5, '000' + '5' is '0005' and LEN
                    ' is 1, so SUBSTRING from position 2 for 3 characters gives 005; the branch is
                    ' appended unpadded, as on the VB side.
                    strSql1 = "(SUBSTRING('000' + CAST(M_食品.食品群 AS nvarchar(3)),LEN(M_食品.食品群) + 1, 3) + "
                    strSql1 &= "SUBSTRING('000' + CAST(M_食品.食品コード AS nvarchar(3)),LEN(M_食品.食品コード) + 1, 3) + "
                    strSql1 &= "M_食品.食品枝番) >= '" + strS1 + "'"
                    strSql1 &= "and "
                    strSql1 &= "(SUBSTRING('000' + CAST(M_食品.食品群 AS nvarchar(3)),LEN(M_食品.食品群) + 1, 3)+ "
                    strSql1 &= "SUBSTRING('000' + CAST(M_食品.食品コード AS nvarchar(3)),LEN(M_食品.食品コード) + 1, 3) +"
                    ' Both bounds are inclusive. For example, 005012_ to 005020_ keeps foods whose
                    ' group-and-code key lies between 5-12 and 5-20, with the branch deciding
                    ' order inside one code.
                    strSql1 &= "M_食品.食品枝番) <= '" + strS2 + "'"

                Case Else
                    '食品成分の場合
                    strM1 = "000" + pri_srtCdtn.strShokuS.intGun.ToString
                    strM2 = "000" + pri_srtCdtn.strShokuS.intCode.ToString
                    strS1 = strM1.Substring(strM1.Length - 3) + strM2.Substring(strM2.Length - 3)
                    strM1 = "000" + pri_srtCdtn.strShokuE.intGun.ToString
                    strM2 = "000" + pri_srtCdtn.strShokuE.intCode.ToString
                    strS2 = strM1.Substring(strM1.Length - 3) + strM2.Substring(strM2.Length - 3)

                    strSql1 = "(SUBSTRING('000' + CAST(M_食品成分.食品成分群 AS nvarchar(3)),LEN(M_食品成分.食品成分群) + 1, 3) + "
                    strSql1 &= "SUBSTRING('000' + CAST(M_食品成分.食品成分コード AS nvarchar(3)),LEN(M_食品成分.食品成分コード) + 1, 3)) "
                    strSql1 &= ">= '" + strS1 + "'"
                    strSql1 &= "and "
                    strSql1 &= "(SUBSTRING('000' + CAST(M_食品成分.食品成分群 AS nvarchar(3)),LEN(M_食品成分.食品成分群) + 1, 3) + "
                    strSql1 &= "SUBSTRING('000' + CAST(M_食品成分.食品成分コード AS nvarchar(3)),LEN(M_食品成分.食品成分コード) + 1, 3)) "
                    strSql1 &= "<= '" + strS2 + "'"
            End Select
            strWhereStr = strSql1

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return strWhereStr

    End Function

#End Region

#Region " 印刷データ出力処理（サブルーチン [subDetailsプレフィックス]）"

    '作表様式１（食品基本情報）
    Private Sub subDetailsPrint_Yoshiki1(ByVal prm_dt As DataTable)
        ' Writes one row per food across 15 columns. The page break is checked before the row is
        ' written, using the shared counter.
        Dim strInatsubi As String   '出力文字列
        Dim intCol As Integer       '出力する列位置
        Dim i As Integer
        Dim intRow As Integer       '出力する行位置
        Dim intKinousho As Integer  '産地コード
        Dim strUms As String        '枝番表示
        Dim strCode As String       '食品コード表示

        Try

            strInatsubi = String.Empty

            For i = 0 To prm_dt.Rows.Count - 1

                ' With row_max 48 the rows written are sheet rows 7 to 54; the 49th food calls
                ' subNewPage first.
                If pro_intRowCnt = pri_srtList.row_max Then
                    Call subNewPage("Sheet1")
                End If
                intCol = 1
                ' The sheet row is the detail start row plus the shared counter, so a counter of 0
                ' gives row 7.
                intRow = pri_srtList.row_start_item + pro_intRowCnt

                'データセット[食品枝番]
                '------------------------------------------------------------------------------------------------
                strUms = CStr(IIf(prm_dt.Rows(i).Item("食品枝番").ToString = "_", "", "-" + prm_dt.Rows(i).Item("食品枝番").ToString))

                'データセット[食品コード]
                '------------------------------------------------------------------------------------------------
                strCode = String.Format(String.Format("{0 :D2}", prm_dt.Rows(i).Item("食品群")) + "-" + String.Format("{0 :D3}", prm_dt.Rows(i).Item("食品コード")) + strUms)
                ' The code text is the group as two digits, then the code as three digits, then
                ' the branch after a hyphen unless the branch is _. Group 5, code 12 and branch A
                ' print 05-012-A; branch _ prints 05-012.
                Call subDataItemSet(intCol, intRow, strCode, False)
                intCol += 1

                'データセット[管理コード]
                '------------------------------------------------------------------------------------------------
                Call subDataItemSet(intCol, intRow, _
                                    prm_dt.Rows(i).Item("管理コード").ToString, False)
                intCol += 1

                'データセット[呼び名]
                '------------------------------------------------------------------------------------------------
                Call subDataItemSet(intCol, intRow, _
                                    prm_dt.Rows(i).Item("呼び名").ToString, False)
                intCol += 1

                'データセット[献立表用食品名]
                '------------------------------------------------------------------------------------------------
                Call subDataItemSet(intCol, intRow, _
                                    prm_dt.Rows(i).Item("献立表用食品名").ToString, False)
                intCol += 1


                'データセット[ひらがな]
                '------------------------------------------------------------------------------------------------
                Call subDataItemSet(intCol, intRow, _
                                    prm_dt.Rows(i).Item("ひらがな").ToString, False)
                intCol += 1

                'データセット[規格]
                '------------------------------------------------------------------------------------------------
                Call subDataItemSet(intCol, intRow, _
                                    prm_dt.Rows(i).Item("規格").ToString, False)
                intCol += 1

                'データセット[産地コード]
                '------------------------------------------------------------------------------------------------
                intKinousho = Integer.Parse(CStr(prm_dt.Rows(i).Item("産地コード")))
                ' An origin code of 0 or less leaves the cell blank, but the column position still
                ' advances so later columns stay aligned.
                If intKinousho > 0 Then
                    Call subDataItemSet(intCol, intRow, intKinousho)
                End If
                intCol += 1

                'データセット[産地略称]
                '------------------------------------------------------------------------------------------------
                Call subDataItemSet(intCol, intRow, _
                                    prm_dt.Rows(i).Item("産地略称").ToString, False)
                intCol += 1

                '複合フラグ
                '------------------------------------------------------------------------------------------------
                strInatsubi = CStr(IIf(prm_dt.Rows(i).Item("複合フラグ") = 1, pri_ON_Mongon, ""))
                ' The composite flag prints the check mark only when its value equals 1.
                Call subDataItemSet(intCol, intRow, strInatsubi, False)
                intCol += 1

                '戻し率
                '------------------------------------------------------------------------------------------------
                Call subCellFormat(intCol, intRow, intCol, intRow, 1)
                ' The cell is formatted with 1 decimal place before writing; layout 6 passes each
                ' nutrient's decimal digits in this same argument.
                Call subDataItemSet(intCol, intRow, _
                                    CDbl(Decimal.Parse(CStr(prm_dt.Rows(i).Item("戻し率")))))

                intCol += 1

                '廃棄率
                '------------------------------------------------------------------------------------------------
                Call subCellFormat(intCol, intRow, intCol, intRow, 0)
                ' The waste rate is formatted with 0 decimals and written through CInt, which
                ' rounds halves to the nearest even integer.
                Call subDataItemSet(intCol, intRow, _
                                    CInt(prm_dt.Rows(i).Item("廃棄率")))

                intCol += 1

                '糖尿区分
                '------------------------------------------------------------------------------------------------
                strInatsubi = pri_strItems_tounyou(CInt(prm_dt.Rows(i).Item("糖尿区分")))
                ' The category value is used directly as an index into the names from
                ' subGetItemData, so it has to fall within that array's bounds.
                Call subDataItemSet(intCol, intRow, strInatsubi, False)
                intCol += 1

                '腎臓区分
                '------------------------------------------------------------------------------------------------
                strInatsubi = pri_strItems_jinzou(CInt(prm_dt.Rows(i).Item("腎臓区分")))
                Call subDataItemSet(intCol, intRow, strInatsubi, False)
                intCol += 1

                '穀類フラグ
                '------------------------------------------------------------------------------------------------
                strInatsubi = CStr(IIf(prm_dt.Rows(i).Item("穀類フラグ") = True, pri_ON_Mongon, ""))
                ' The boolean flags print the mark when True.
                Call subDataItemSet(intCol, intRow, strInatsubi, False)
                intCol += 1

                'お気に入りフラグ
                '------------------------------------------------------------------------------------------------
                strInatsubi = CStr(IIf(prm_dt.Rows(i).Item("お気に入りフラグ") = True, pri_ON_Mongon, ""))
                Call subDataItemSet(intCol, intRow, strInatsubi, False)

                ' The counter advances once per food, and the next iteration uses it for both the
                ' row position and the page check.
                pro_intRowCnt += 1

                ' A False from the progress counter ends this method without writing further rows.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '作表様式２（単位・単価）
    Private Sub subDetailsPrint_Yoshiki2(ByVal prm_dt As DataTable)
        ' Writes one row per food: the code and name, then four unit sets and four lot sets of
        ' three columns each.
        Dim strInatsubi As String   '作成日
        Dim intCol As Integer       '出力する列位置
        Dim i As Integer
        Dim intRow As Integer       '出力する行位置
        Dim strUms As String        '枝番表示
        Dim strCode As String       '食品コード表示
        Dim intUnit As Integer
        Dim intLot As Integer

        Try
            strInatsubi = String.Empty

            For i = 0 To prm_dt.Rows.Count - 1

                If pro_intRowCnt = pri_srtList.row_max Then
                    Call subNewPage("Sheet1")
                End If

                intCol = 1
                intRow = pri_srtList.row_start_item + pro_intRowCnt

                'データセット[食品枝番]
                '------------------------------------------------------------------------------------------------
                strUms = CStr(IIf(prm_dt.Rows(i).Item("食品枝番").ToString = "_", "", "-" + prm_dt.Rows(i).Item("食品枝番").ToString))

                'データセット[食品コード]
                '------------------------------------------------------------------------------------------------
                strCode = String.Format(String.Format("{0 :D2}", prm_dt.Rows(i).Item("食品群")) + "-" + String.Format("{0 :D3}", prm_dt.Rows(i).Item("食品コード")) + strUms)
                Call subDataItemSet(intCol, intRow, strCode, False)
                intCol += 1

                'データセット[呼び名]
                '------------------------------------------------------------------------------------------------
                Call subDataItemSet(intCol, intRow, _
                                    prm_dt.Rows(i).Item("呼び名").ToString, False)

                ' Unit set k fills columns 3k to 3k + 2: set 1 goes in columns 3 to 5 and set 4 in
                ' columns 12 to 14. The column names are built as 単位1 to 単位4, 換算1 to 換算4 and 単価1
                ' to 単価4.
                For intUnit = 1 To 4
                    'データセット[単位]
                    '------------------------------------------------------------------------------------------------
                    intCol += 1
                    Call subDataItemSet(intCol, intRow, _
                                        prm_dt.Rows(i).Item("単位" & intUnit).ToString, False)

                    'データセット[換算]
                    '------------------------------------------------------------------------------------------------
                    intCol += 1
                    Call subDataItemSet(intCol, intRow, _
                                        Double.Parse(CStr(prm_dt.Rows(i).Item("換算" & intUnit))))

                    'データセット[単価]
                    '------------------------------------------------------------------------------------------------
                    intCol += 1
                    Call subDataItemSet(intCol, intRow, _
                                        Double.Parse(CStr(prm_dt.Rows(i).Item("単価" & intUnit))))
                Next

                ' Lot set k continues after column 14 and fills columns 3k + 12 to 3k + 14, so set
                ' 4 ends at column 26, which equals col_max.
                For intLot = 1 To 4
                    'データセット[ロット単位]
                    '------------------------------------------------------------------------------------------------
                    intCol += 1
                    Call subDataItemSet(intCol, intRow, _
                                        prm_dt.Rows(i).Item("ロット単位" & intLot).ToString, False)

                    'データセット[ロット換算]
                    '------------------------------------------------------------------------------------------------
                    intCol += 1
                    Call subDataItemSet(intCol, intRow, _
                                        Double.Parse(CStr(prm_dt.Rows(i).Item("ロット換算" & intLot))))

                    'データセット[ロット単価]
                    '------------------------------------------------------------------------------------------------
                    intCol += 1
                    Call subDataItemSet(intCol, intRow, _
                                        Double.Parse(CStr(prm_dt.Rows(i).Item("ロット単価" & intLot))))
                Next

                pro_intRowCnt += 1

                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '作表様式３（食品リスト　食品構成）
    Private Sub subDetailsPrint_Yoshiki3(ByVal prm_dt As DataTable)
        ' Prints foods against composition groups as a cross table. Each block of pages shows up
        ' to six groups, each taking a code and a name column. Each food gets one row, and each of
        ' its entries is placed under its group's pair of columns.
        Dim blnContinue As Boolean          '出力継続フラグ
        Dim intSubStart As Integer          'グループ項目の取得開始位置
        Dim intGun As Integer               'グループ単位のカウント
        Dim intListCol As Integer           '出力する列位置
        Dim i As Integer                    'グループ項目の位置
        Dim intCoRow As Integer             '出力する行位置
        Dim intEda As Integer               '食品構成コード
        Dim intGroupTitleRow As Integer     'グループタイトルを出力する行
        Dim intGroupMax As Integer          '１ページのグループ数
        Dim intGroup As Integer             '該当グループの位置
        Dim strGroupCdList() As String      'グループコードの格納
        Dim strGroupNmList() As String      'グループタイトルの格納
        Dim strSetGroupTitle As String      'グループタイトル
        Dim strGunKey As String             '前回出力した食品コード
        Dim strTitleList As String
        Dim intGroupTitleDataCol As Integer 'グループタイトルを出力する列
        Dim intNowPageCol1 As Integer       'グループ項目のカウント
        Dim GroupColCount As Integer        '出力したグループ数
        Dim strWhereStr As String
        Dim datTbl As DataTable
        Dim intCoCount As Integer
        Dim strKey As String                '枝番表示
        Dim strCode As String               '食品コード表示

        Try

            strTitleList = String.Empty
            intEda = 0
            strSetGroupTitle = String.Empty
            intGroupTitleRow = CInt(c_list_Shn3.row_start_column)
            intGroupMax = CInt(c_list_Shn3.column_max)
            intListCol = 1
            intGun = 1
            intSubStart = 0
            ' i starts at -1 so the page-break test below fails on the first pass, and the first
            ' group block uses the page that is already open.
            i = -1
            intGroup = 0

            ' Hold the codes and titles of the current block's groups. Zero-based position g maps
            ' to columns 2g + 3 and 2g + 4.
            ReDim strGroupCdList(CInt(c_list_Shn3.column_max) - 1)
            ReDim strGroupNmList(CInt(c_list_Shn3.column_max) - 1)

            strGunKey = String.Empty
            blnContinue = False

            intCoRow = pri_srtList.row_start_item + pro_intRowCnt

            ' An empty group list skips the loop entirely, so nothing is printed.
            If prm_dt.Rows.Count > 0 Then
                blnContinue = True
            End If

            Do While blnContinue = True

                ' When the previous header pass read the last group row, i equals the row count
                ' and printing ends here.
                If i = prm_dt.Rows.Count Then
                    Exit Do
                End If

                'グループの区切りで改ページ
                If i = (CInt(c_list_Shn3.column_max) * (intGun - 1)) Then
                    ' Later blocks start on a new page. After block n the header loop exits with i
                    ' = 6n, which matches 6 × (intGun − 1) once intGun has been incremented.
                    Call subNewPage("Sheet1")
                    ' Clearing the previous food key keeps the first food of this block from being
                    ' merged into the last row of the previous block.
                    strGunKey = String.Empty
                End If

                '表題行設定
                intGroupTitleDataCol = CInt(c_list_Shn3.col_start_column)
                ' Heading columns restart at column 3 for each block.
                intNowPageCol1 = 0
                GroupColCount = 0

                ' Reads groups from intSubStart until the block holds intGroupMax groups or the
                ' rows run out.
                For i = intSubStart To prm_dt.Rows.Count - 1

                    '１ページ分のグループに達したら終了
                    If (intGun * intGroupMax) = i Then
                        ' With 8 groups, the first pass stops at i = 6; the second pass takes rows
                        ' 6 and 7 and ends with i = 8.
                        Exit For
                    End If

                    Dim dr As DataRow = prm_dt.Rows(i)

                    ' The heading text joins the group code and the group name with a colon.
                    strSetGroupTitle = CStr(dr("食品構成グループコード") & ":" & dr("食品構成グループ名"))
                    strGroupNmList(intNowPageCol1) = strSetGroupTitle
                    ' Codes are kept as text and later compared with each detail row's group code
                    ' to find its column pair.
                    strGroupCdList(intNowPageCol1) = CStr(dr("食品構成グループコード"))

                    ' Group heading on row 4, with the code and name subheadings on row 6 in
                    ' columns col and col + 1.
                    Call subDataItemSet(intGroupTitleDataCol, intGroupTitleRow, strSetGroupTitle, False)
                    Call subDataItemSet(intGroupTitleDataCol, intGroupTitleRow + 2, pri_cord_Mongon, False)
                    Call subDataItemSet(intGroupTitleDataCol + 1, intGroupTitleRow + 2, pri_name_Mongon, False)

                    intGroupTitleDataCol = intGroupTitleDataCol + 2
                    intNowPageCol1 = intNowPageCol1 + 1
                    GroupColCount = GroupColCount + 1

                    dr = Nothing
                    ' Progress advances once per group heading here, not once per food row.
                    If fncPrgrsBarCountUp() = False Then
                        Exit Sub
                    End If
                Next

                ' The next block starts at the first group after this one, for example at index 6
                ' after block 1.
                intSubStart = intGun * intGroupMax

                ' The detail query reuses the food key range and adds a group range on its own
                ' line.
                strWhereStr = subSetSqlWhere(c_list_kind.szi) + System.Environment.NewLine

                'key条件
                If (intGun * intGroupMax) - 1 <= prm_dt.Rows.Count - 1 Then
                    ' Full block: the range runs from the block's first group row to its last,
                    ' rows 0 and 5 for block 1. It covers only this block's groups when the group
                    ' list is sorted by group code.
                    strWhereStr &= " AND SW.食品構成グループコード BETWEEN " & prm_dt.Rows((intGun * intGroupMax) - intGroupMax).Item("食品構成グループコード") & " AND " & prm_dt.Rows(intSubStart - 1).Item("食品構成グループコード")
                Else
                    '最後のグループの場合
                    strWhereStr &= " AND SW.食品構成グループコード BETWEEN " & prm_dt.Rows((intGun * intGroupMax) - intGroupMax).Item("食品構成グループコード") & " AND " & prm_dt.Rows(prm_dt.Rows.Count - 1).Item("食品構成グループコード")
                    ' Partial final block: the range runs to the last group row and the loop ends
                    ' after this pass. With exactly six groups the full-block branch is taken
                    ' instead, and the i = Rows.Count test ends the loop.
                    blnContinue = False
                End If

                intGun += 1

                intListCol = 1
                strGunKey = String.Empty

                '明細項目の出力
                '-----------------------------------------------------------------------------------------------
                datTbl = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst8, _
                                                "", _
                                                strWhereStr, _
                                                "", "", "")
                ' Detail rows come back one per food and group entry. Entries of the same food
                ' need to be adjacent for the same-row merge below to put them on one line.
                Using datTbl

                    For intCoCount = 0 To datTbl.Rows.Count - 1

                        ' Same code text as layout 1; it also serves as the key for merging rows
                        ' of the same food.
                        strKey = CStr(IIf(datTbl.Rows(intCoCount).Item("食品枝番").ToString = "_", "", "-" + datTbl.Rows(intCoCount).Item("食品枝番").ToString))
                        strCode = String.Format(String.Format("{0 :D2}", datTbl.Rows(intCoCount).Item("食品群")) + "-" + String.Format("{0 :D3}", datTbl.Rows(intCoCount).Item("食品コード")) + strKey)

                        '該当グループの位置
                        intGroup = 0
                        ' Finds the 1-based position of the row's group within this block; a code
                        ' not found in the block leaves the position at 0.
                        For intNowPageCol1 = 0 To GroupColCount - 1
                            ' Compares the stored text with the row's Object value using VB's
                            ' loose comparison.
                            If strGroupCdList(intNowPageCol1) = datTbl.Rows(intCoCount).Item("食品構成グループコード") Then
                                intGroup = intNowPageCol1 + 1
                                Exit For
                            End If
                        Next

                        ' A row for the same food as the previous one adds its entry to the
                        ' existing line at intCoRow without advancing the counter.
                        If strGunKey = strCode Then
                            '同じ食品は同じ行に出力
                            intListCol = 2 * intGroup + 1

                            intEda = Integer.Parse(CStr(datTbl.Rows(intCoCount).Item("食品構成コード")))

                            ' A composition code of 0 or less leaves the code cell empty, but the
                            ' name is still written next to it.
                            If intEda > 0 Then
                                Call subDataItemSet(intListCol, intCoRow, _
                                            Integer.Parse(CStr(datTbl.Rows(intCoCount).Item("食品構成コード"))))
                            End If
                            intListCol += 1

                            Call subDataItemSet(intListCol, intCoRow, _
                                                datTbl.Rows(intCoCount).Item("食品構成名").ToString, False)
                        Else

                            ' New food: its row position comes from the counter before the page
                            ' check.
                            intCoRow = pri_srtList.row_start_item + pro_intRowCnt

                            ' A full page inside a block starts a new page, prints the block's
                            ' saved headings again, and resets the counter here so the row
                            ' restarts at row_start_item.
                            If pro_intRowCnt = pri_srtList.row_max Then
                                Call subNewPage("Sheet1")
                                'データセット[表題項目設定]
                                '------------------------------------------------------------------------------------------------
                                intGroupTitleDataCol = CInt(c_list_Shn3.col_start_column)
                                For intNowPageCol1 = 0 To GroupColCount - 1

                                    Call subDataItemSet(intGroupTitleDataCol, intGroupTitleRow, strGroupNmList(intNowPageCol1), False)
                                    Call subDataItemSet(intGroupTitleDataCol, intGroupTitleRow + 2, pri_cord_Mongon, False)
                                    Call subDataItemSet(intGroupTitleDataCol + 1, intGroupTitleRow + 2, pri_name_Mongon, False)

                                    intGroupTitleDataCol = intGroupTitleDataCol + 2

                                Next
                                pro_intRowCnt = 0
                                intListCol = 1
                                intCoRow = pri_srtList.row_start_item + pro_intRowCnt
                            End If
                            ' Food code in column 1 and name in column 2, then the entry under its
                            ' group.
                            intListCol = 1
                            Call subDataItemSet(intListCol, intCoRow, strCode, False)
                            intListCol += 1

                            Call subDataItemSet(intListCol, intCoRow, _
                                                datTbl.Rows(intCoCount).Item("呼び名").ToString, False)
                            intListCol += 1

                            ' Group g lands in columns 2g + 1 and 2g + 2, so the third group uses
                            ' columns 7 and 8.
                            intListCol = 2 * intGroup + 1

                            intEda = Integer.Parse(CStr(datTbl.Rows(intCoCount).Item("食品構成コード")))

                            If intEda > 0 Then
                                Call subDataItemSet(intListCol, intCoRow, _
                                            Integer.Parse(CStr(datTbl.Rows(intCoCount).Item("食品構成コード"))))
                            End If
                            intListCol += 1

                            Call subDataItemSet(intListCol, intCoRow, _
                                                datTbl.Rows(intCoCount).Item("食品構成名").ToString, False)
                            intListCol += 1

                            ' The counter advances only for new foods; merged entries share the
                            ' line.
                            pro_intRowCnt += 1

                        End If

                        ' Remember this food so that following rows for it merge into the same
                        ' line.
                        strGunKey = strCode

                    Next

                End Using

            Loop

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '作表様式4（食品リスト　食品発注）
    Private Sub subDetailsPrint_Yoshiki4(ByVal prm_dt As DataTable)
        ' Same cross-table scheme as layout 3, with order groups in place of composition groups. A
        ' block holds eight groups, each entry is a supplier code and short name, group keys come
        ' from KEY1, and the detail range is on 発注グループ番号.
        Dim blnContinue As Boolean          '出力継続フラグ
        Dim intSubStart As Integer          'グループ項目の取得開始位置
        Dim intGun As Integer               'グループ単位のカウント
        Dim intListCol As Integer           '出力する列位置
        Dim i As Integer                    'グループ項目の位置
        Dim intCoRow As Integer             '出力する行位置
        Dim intEda As Integer               '業者コード
        Dim intGroupTitleRow As Integer     'グループタイトルを出力する行
        Dim intGroupMax As Integer          '１ページのグループ数
        Dim intGroup As Integer             '該当グループの位置
        Dim strGroupCdList() As String      'グループコードの格納
        Dim strGroupNmList() As String      'グループ名称の格納
        Dim strSetGroupTitle As String      'グループ名称
        Dim strGunKey As String             '前回出力した食品コード
        Dim strTitleList As String
        Dim intGroupTitleDataCol As Integer 'グループタイトルを出力する列
        Dim intNowPageCol1 As Integer       'グループ項目のカウント
        Dim GroupColCount As Integer        '出力したグループ数
        Dim strWhereStr As String
        Dim datTbl As DataTable
        Dim intCoCount As Integer
        Dim strKey As String                '枝番表示
        Dim strCode As String               '食品コード表示

        Try

            strTitleList = String.Empty
            intEda = 0
            strSetGroupTitle = String.Empty
            intGroupTitleRow = CInt(c_list_Shn4.row_start_column)
            intGroupMax = CInt(c_list_Shn4.column_max)
            intListCol = 1
            intGun = 1
            intSubStart = 0
            i = -1
            intGroup = 0

            ReDim strGroupCdList(CInt(c_list_Shn4.column_max) - 1)
            ReDim strGroupNmList(CInt(c_list_Shn4.column_max) - 1)

            strGunKey = String.Empty
            blnContinue = False

            intCoRow = pri_srtList.row_start_item + pro_intRowCnt

            If prm_dt.Rows.Count > 0 Then
                blnContinue = True
            End If

            Do While blnContinue = True

                If i = prm_dt.Rows.Count Then
                    Exit Do
                End If

                'グループの区切りで改ページ
                If i = (CInt(c_list_Shn4.column_max) * (intGun - 1)) Then
                    Call subNewPage("Sheet1")
                    strGunKey = String.Empty
                End If

                '表題行設定
                intGroupTitleDataCol = CInt(c_list_Shn4.col_start_column)
                intNowPageCol1 = 0
                GroupColCount = 0

                For i = intSubStart To prm_dt.Rows.Count - 1

                    '１ページ分のグループに達したら終了
                    If (intGun * intGroupMax) = i Then
                        Exit For
                    End If

                    Dim dr As DataRow = prm_dt.Rows(i)

                    ' The group title comes from the row's 名称 column, looked up through the same
                    ' constant that prints the name subheading.
                    strSetGroupTitle = CStr(dr(pri_name_Mongon))
                    ' Carriage returns and line feeds are removed so the heading is a single line.
                    strSetGroupTitle = strSetGroupTitle.Replace(vbCr, "").Replace(vbLf, "")
                    strGroupNmList(intNowPageCol1) = strSetGroupTitle
                    ' KEY1 is the order group number; it is matched against 発注グループ番号 both in the
                    ' range condition and when placing detail rows.
                    strGroupCdList(intNowPageCol1) = CStr(dr("KEY1"))

                    Call subDataItemSet(intGroupTitleDataCol, intGroupTitleRow, strSetGroupTitle, False)
                    Call subDataItemSet(intGroupTitleDataCol, intGroupTitleRow + 2, pri_cord_Mongon, False)
                    Call subDataItemSet(intGroupTitleDataCol + 1, intGroupTitleRow + 2, pri_name_Mongon, False)

                    intGroupTitleDataCol = intGroupTitleDataCol + 2
                    intNowPageCol1 = intNowPageCol1 + 1
                    GroupColCount = GroupColCount + 1

                    dr = Nothing
                    If fncPrgrsBarCountUp() = False Then
                        Exit Sub
                    End If
                Next

                intSubStart = intGun * intGroupMax

                strWhereStr = subSetSqlWhere(c_list_kind.szi) + System.Environment.NewLine

                'key条件
                If (intGun * intGroupMax) - 1 <= prm_dt.Rows.Count - 1 Then
                    ' With 8 groups per block, block 1 covers group rows 0 to 7 and block 2 starts
                    ' at row 8.
                    strWhereStr &= " AND SW.発注グループ番号 BETWEEN " & prm_dt.Rows((intGun * intGroupMax) - intGroupMax).Item("KEY1") & " AND " & prm_dt.Rows(intSubStart - 1).Item("KEY1")
                Else
                    '最後のグループの場合
                    strWhereStr &= " AND SW.発注グループ番号 BETWEEN " & prm_dt.Rows((intGun * intGroupMax) - intGroupMax).Item("KEY1") & " AND " & prm_dt.Rows(prm_dt.Rows.Count - 1).Item("KEY1")
                    blnContinue = False
                End If

                intGun += 1

                intListCol = 1

                '明細項目の出力
                '-----------------------------------------------------------------------------------------------
                datTbl = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst9, _
                                                "", _
                                                strWhereStr, _
                                                "", "", "")
                ' Same merge rule as layout 3: consecutive rows for the same food fill the same
                ' line. The previous-food key is cleared at later blocks by the page-break branch
                ' above.
                Using datTbl

                    For intCoCount = 0 To datTbl.Rows.Count - 1

                        strKey = CStr(IIf(datTbl.Rows(intCoCount).Item("食品枝番").ToString = "_", "", "-" + datTbl.Rows(intCoCount).Item("食品枝番").ToString))
                        strCode = String.Format(String.Format("{0 :D2}", datTbl.Rows(intCoCount).Item("食品群")) + "-" + String.Format("{0 :D3}", datTbl.Rows(intCoCount).Item("食品コード")) + strKey)

                        '該当グループの位置
                        intGroup = 0
                        For intNowPageCol1 = 0 To GroupColCount - 1
                            If strGroupCdList(intNowPageCol1) = datTbl.Rows(intCoCount).Item("発注グループ番号") Then
                                intGroup = intNowPageCol1 + 1
                                Exit For
                            End If
                        Next

                        ' Same food as the previous row: the supplier entry goes on the existing
                        ' line.
                        If strGunKey = strCode Then
                            '同じ食品は同じ行に出力
                            intListCol = 2 * intGroup + 1

                            intEda = Integer.Parse(CStr(datTbl.Rows(intCoCount).Item("業者コード")))

                            If intEda > 0 Then
                                Call subDataItemSet(intListCol, intCoRow, _
                                            Integer.Parse(CStr(datTbl.Rows(intCoCount).Item("業者コード"))))
                            End If
                            intListCol += 1

                            Call subDataItemSet(intListCol, intCoRow, _
                                                datTbl.Rows(intCoCount).Item("業者略称").ToString, False)
                        Else

                            intCoRow = pri_srtList.row_start_item + pro_intRowCnt

                            ' A full page within a block prints the saved headings again and
                            ' resets the counter to 0.
                            If pro_intRowCnt = pri_srtList.row_max Then
                                Call subNewPage("Sheet1")
                                'データセット[表題項目設定]
                                '------------------------------------------------------------------------------------------------
                                intGroupTitleDataCol = CInt(c_list_Shn4.col_start_column)
                                For intNowPageCol1 = 0 To GroupColCount - 1

                                    Call subDataItemSet(intGroupTitleDataCol, intGroupTitleRow, strGroupNmList(intNowPageCol1), False)
                                    Call subDataItemSet(intGroupTitleDataCol, intGroupTitleRow + 2, pri_cord_Mongon, False)
                                    Call subDataItemSet(intGroupTitleDataCol + 1, intGroupTitleRow + 2, pri_name_Mongon, False)

                                    intGroupTitleDataCol = intGroupTitleDataCol + 2

                                Next
                                pro_intRowCnt = 0
                                intListCol = 1
                                intCoRow = pri_srtList.row_start_item + pro_intRowCnt
                            End If
                            intListCol = 1
                            Call subDataItemSet(intListCol, intCoRow, strCode, False)
                            intListCol += 1

                            Call subDataItemSet(intListCol, intCoRow, _
                                                datTbl.Rows(intCoCount).Item("呼び名").ToString, False)
                            intListCol += 1

                            ' The third group uses columns 7 and 8, and the eighth uses columns 17
                            ' and 18.
                            intListCol = 2 * intGroup + 1

                            intEda = Integer.Parse(CStr(datTbl.Rows(intCoCount).Item("業者コード")))

                            If intEda > 0 Then
                                Call subDataItemSet(intListCol, intCoRow, _
                                            Integer.Parse(CStr(datTbl.Rows(intCoCount).Item("業者コード"))))
                            End If
                            intListCol += 1

                            Call subDataItemSet(intListCol, intCoRow, _
                                                datTbl.Rows(intCoCount).Item("業者略称").ToString, False)
                            intListCol += 1

                            pro_intRowCnt += 1

                        End If

                        strGunKey = strCode

                    Next

                End Using

            Loop

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '作表様式５（アレルギー）
    Private Sub subDetailsPrint_Yoshiki5(ByVal prm_dt As DataTable)
        '必要な変数を宣言
        Dim intListCol As Integer   '出力する列位置
        ' Prints one line per food, with a mark in each allergy column it has. The input holds one
        ' row per food and allergy, so rows with the same key add marks to the current line.
        Dim intListRow As Integer   '出力する行位置
        Dim strInatsubi As String   '作成日
        Dim strKey As String
        Dim strGroupKey As String
        Dim i As Integer
        Dim j As Integer

        Dim intAlrCnt As Integer        'アレルギー項目のカウント用
        Dim intAlrPos As Integer        'アレルギー項目の場所
        Dim strAlrKbn As String         'アレルギー項目の区分名称


        Try

            'グループキーの初期化（前行と同じグループキーかチェックに使用）
            strInatsubi = String.Empty
            ' strGroupKey holds the key of the food last printed; its empty start value makes the
            ' first row begin a new line.
            strKey = ""
            strGroupKey = ""
            intListCol = 1
            intListRow = pri_srtList.row_start_item + pro_intRowCnt

            For i = 0 To prm_dt.Rows.Count - 1

                '食品コード　および　食品名が同じ場合（アレルギー項目が別々の行にある）
                strKey = CStr(prm_dt.Rows(i).Item("食品群") & "-" & _
                         prm_dt.Rows(i).Item("食品コード") & "-" & _
                         prm_dt.Rows(i).Item("食品枝番"))

                If Me.pro_intRowCnt = 0 Or Me.pro_intRowCnt = pri_srtList.row_max Then

                    If Me.pro_intRowCnt = pri_srtList.row_max And (Not strKey = strGroupKey) Then
                        '改ページとグループキーが異なった場合改ページをする
                        Call subNewPage("Sheet1")

                    End If

                End If

                If Not strKey = strGroupKey Then
                    '食品コード　および　食品名が異なった場合

                    '新しい食品情報の出力前に、列位置を初期化
                    intListCol = 1

                    ' Row of the new food; intListRow then stays fixed for that food's later
                    ' allergy rows.
                    intListRow = pri_srtList.row_start_item + pro_intRowCnt

                    strAlrKbn = CStr(IIf(prm_dt.Rows(i).Item("食品枝番").ToString = "_", "", "-" + prm_dt.Rows(i).Item("食品枝番").ToString))

                    Dim strCode As String = String.Format(String.Format("{0 :D2}", prm_dt.Rows(i).Item("食品群")) + "-" + String.Format("{0 :D3}", prm_dt.Rows(i).Item("食品コード")) + strAlrKbn)

                    '食品コード
                    Call subDataItemSet(intListCol, intListRow, strCode, False)
                    intListCol += 1

                    '食品名称
                    Call subDataItemSet(intListCol, intListRow, prm_dt.Rows(i).Item("呼び名").ToString, False)

                    '出力したキー項目を保持
                    strGroupKey = strKey
                    '-----------------------------------------------------------------------
                    '行数追加
                    pro_intRowCnt += 1

                    ' Progress counts foods, not input rows.
                    If fncPrgrsBarCountUp() = False Then
                        Exit Sub
                    End If

                End If

                intAlrCnt = 0
                ' A NULL or 0 allergy code means the food has no allergy; its code and name line
                ' is still printed.
                If IsDBNull(prm_dt.Rows(i).Item("アレルギー項目コード")) _
                        OrElse prm_dt.Rows(i).Item("アレルギー項目コード") = 0 Then
                    'アレルギー項目コードが無い場合、出力をしないで次のループへ
                Else
                    '--------------------------------------------
                    '　アレルギー位置の特定
                    For j = 0 To pri_intAlrCdList.Count - 1

                        ' The matching position j in the loaded code list gives column 3 + j, the
                        ' same column where the header printed that allergy's name.
                        intAlrPos = CInt(prm_dt.Rows(i).Item("アレルギー項目コード"))
                        If intAlrPos = Integer.Parse(CStr(pri_intAlrCdList.Item(j))) Then
                            intAlrCnt = j
                            Exit For
                        End If

                    Next

                    'アレルギー項目の出力
                    strAlrKbn = CStr(IIf(CInt(prm_dt.Rows(i).Item("アレルギー区分")) = 1, PRI_AL_MK_ALR, PRI_AL_MK_CONT))
                    ' The mark is ○ for 区分 1 and △ otherwise, written on the food's line.
                    Call subDataItemSet(CInt(c_list_Shn5.col_start_alr) + intAlrCnt, intListRow, strAlrKbn, False)

                End If

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '作表様式６栄養価　サブルーチン
    Private Sub subDetailsPrint_Yoshiki6(ByVal prm_dt As DataTable)
        ' Writes the code and name, then one value per nutrient in pro_srtEiyoInfo order from
        ' column 3, each formatted with that nutrient's decimal digits.
        Dim strInatsubi As String   '作成日
        Dim intCol As Integer       '出力する列位置
        Dim i As Integer
        Dim intRow As Integer       '出力する行位置
        Dim strUms As String        '枝番表示
        Dim strCode As String       '食品コード表示

        Dim intEI As Integer
        Dim intNo As Integer
        Dim intKeta As Integer
        Dim dblNum As Double

        Try

            strInatsubi = String.Empty

            For i = 0 To prm_dt.Rows.Count - 1

                If pro_intRowCnt = pri_srtList.row_max Then
                    Call subNewPage("Sheet1")
                End If

                intCol = 1
                intRow = pri_srtList.row_start_item + pro_intRowCnt

                'データセット[食品枝番]
                '------------------------------------------------------------------------------------------------
                strUms = CStr(IIf(prm_dt.Rows(i).Item("食品枝番").ToString = "_", "", "-" + prm_dt.Rows(i).Item("食品枝番").ToString))

                'データセット[食品コード]
                '------------------------------------------------------------------------------------------------
                strCode = String.Format(String.Format("{0 :D2}", prm_dt.Rows(i).Item("食品群")) + "-" + String.Format("{0 :D3}", prm_dt.Rows(i).Item("食品コード")) + strUms)
                Call subDataItemSet(intCol, intRow, strCode, False)
                intCol += 1

                'データセット[呼び名]
                '------------------------------------------------------------------------------------------------
                Call subDataItemSet(intCol, intRow, _
                                    prm_dt.Rows(i).Item("呼び名").ToString, False)
                intCol += 1

                '栄養価マスタのサイズ分をループ
                For intEI = 0 To pro_intEiyoMax - 1

                    ' The decimal digits and the nutrient number come from the base class's
                    ' nutrient info, indexed by column offset.
                    intKeta = pro_srtEiyoInfo(intEI).deci_keta
                    Call subCellFormat(CInt(c_list_Shn6.eiyo_start) + intEI, intRow, CInt(c_list_Shn6.eiyo_start) + intEI, intRow, intKeta)

                    '栄養価番号取得
                    intNo = pro_srtEiyoInfo(intEI).no

                    'エネルギーはkjに変換
                    If intNo = clsEnum.e_eiyo.栄養価1 Then
                        ' For nutrient 1 the stored value is rounded to an integer by CInt and
                        ' converted by fncGetKj before printing.
                        dblNum = pro_clsCom.fncGetKj(CInt(prm_dt.Rows(i).Item("栄養価1")))
                        Call subDataItemSet(CInt(c_list_Shn6.eiyo_start) + intEI, intRow, dblNum)

                    Else
                        ' Other nutrients are read from the column named 栄養価 plus the number, for
                        ' example 栄養価4, which the data query built with NULL replaced by 0.
                        Call subDataItemSet(CInt(c_list_Shn6.eiyo_start) + intEI, intRow, _
                                           Double.Parse(CStr(prm_dt.Rows(i).Item("栄養価" & _
                                                                intNo))))
                    End If
                Next

                pro_intRowCnt += 1

                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    '作表様式7（複合食品）　サブルーチン
    Private Sub subDetailsPrint_Yoshiki7(ByVal prm_dt As DataTable)
        ' Prints composite foods. A food row (種別 食品) carries the code, name and product weight,
        ' and the component rows (種別 食品構成) that follow carry the component code, allergy mark,
        ' name, amount and ratio. A top border separates one food from the next.
        Dim intRow As Integer       '出力する行位置
        Dim strInatsubi As String   '作成日
        Dim intShubetu As Integer   '種別
        Dim i As Integer
        Dim strUms As String
        Dim strCode As String
        Dim strKumiEda As String
        Dim strKumi As String

        Try

            strInatsubi = String.Empty
            intRow = 0

            For i = 0 To prm_dt.Rows.Count - 1

                ' Paging works as in layout 1, with up to 60 rows per page.
                If pro_intRowCnt = pri_srtList.row_max Then
                    Call subNewPage("Sheet1")
                End If

                intRow = pri_srtList.row_start_item + pro_intRowCnt

                ' The row kind decides which columns are filled; a row of any other kind gets no
                ' cells but still takes a line.
                intShubetu = Integer.Parse(CStr(prm_dt.Rows(i).Item("種別")))

                If intShubetu = clsEnum.e_disp_shubetu.食品 Then

                    ' The separating border is drawn unless the counter equals the value from
                    ' fncGetRowStart.
                    If Me.pro_intRowCnt <> fncGetRowStart() Then
                        '食品の区切りの罫線
                        Call subSetLineTop(1, pri_srtList.col_max, intRow, _
                                           CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), _
                                           CType(1879048200, AdvanceSoftware.VBReport7.xlColor), True)

                    End If

                End If

                '種別=1（食品）の行のみ
                If intShubetu = clsEnum.e_disp_shubetu.食品 Then
                    'データセット[食品枝番]
                    '------------------------------------------------------------------------------------------------
                    strUms = CStr(IIf(prm_dt.Rows(i).Item("食品枝番").ToString = "_", "", "-" + prm_dt.Rows(i).Item("食品枝番").ToString))

                    'データセット[食品コード]
                    '------------------------------------------------------------------------------------------------
                    strCode = String.Format(String.Format("{0 :D2}", prm_dt.Rows(i).Item("食品群")) + "-" + String.Format("{0 :D3}", prm_dt.Rows(i).Item("食品コード")) + strUms)
                    ' Food rows use fixed columns 1 and 2 for the code and name.
                    Call subDataItemSet(1, intRow, strCode, False)

                    '食品名
                    '------------------------------------------------------------------------------------------------
                    Call subDataItemSet(2, intRow, _
                                        prm_dt.Rows(i).Item("食品名").ToString, False)
                End If

                '種別=2（食品構成）の行のみ
                If intShubetu = clsEnum.e_disp_shubetu.食品構成 Then

                    'データセット[構成食品コード]
                    '------------------------------------------------------------------------------------------------
                    strKumiEda = CStr(IIf(prm_dt.Rows(i).Item("構成食品枝番").ToString = "_", "", "-" + prm_dt.Rows(i).Item("構成食品枝番").ToString))

                    ' The component code is formatted like a food code: a two-digit group, a
                    ' three-digit code, and the branch unless it is _.
                    strKumi = String.Format("{0 :D2}", prm_dt.Rows(i).Item("構成食品群")) + "-" + String.Format("{0 :D3}", prm_dt.Rows(i).Item("構成食品コード")) + strKumiEda

                    ' Component rows fill columns 3, 4 and 5; the mark from
                    ' clsShard.pub_strAryMark prints when アレルギーフラグ is 1.
                    Call subDataItemSet(3, intRow, strKumi, False)

                    'データセット[アレルギーフラグ]
                    '------------------------------------------------------------------------------------------------
                    Call subDataItemSet(4, intRow, _
                                        If(prm_dt.Rows(i).Item("アレルギーフラグ") = 1, clsShard.pub_strAryMark, ""), False)
                    'データセット[構成食品名]
                    '------------------------------------------------------------------------------------------------
                    Call subDataItemSet(5, intRow, _
                                        prm_dt.Rows(i).Item("構成食品名").ToString, False)

                End If


                ' Product weight goes in column 6, on food rows only.
                If intShubetu = clsEnum.e_disp_shubetu.食品 Then
                    'データセット[製品重量]
                    '------------------------------------------------------------------------------------------------
                    Call subDataItemSet(6, intRow, _
                                        CDbl(Decimal.Parse(CStr(prm_dt.Rows(i).Item( _
                                            "製品重量")))))
                End If

                ' Amount goes in column 7 and ratio in column 8, on component rows only, so each
                ' line fills the columns of one kind.
                If intShubetu = clsEnum.e_disp_shubetu.食品構成 Then

                    'データセット[構成分量]
                    '------------------------------------------------------------------------------------------------
                    Call subDataItemSet(7, intRow, _
                                        CDbl(Decimal.Parse(CStr(prm_dt.Rows(i).Item( _
                                            "構成分量")))))


                    'データセット[構成比率]
                    '------------------------------------------------------------------------------------------------
                    Call subDataItemSet(8, intRow, _
                                        CDbl(Decimal.Parse(CStr(prm_dt.Rows(i).Item( _
                                            "構成比率")))))

                End If

                pro_intRowCnt += 1

                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            '最終データの罫線
            If pro_intRowCnt < pri_srtList.row_max Then

                ' After the last row, a border on the next free row closes the final food, unless
                ' the page is already full.
                intRow = pri_srtList.row_start_item + pro_intRowCnt

                Call subSetLineTop(1, pri_srtList.col_max, intRow, _
                                   CType(16777216, AdvanceSoftware.VBReport7.BorderStyle), _
                                   CType(1879048200, AdvanceSoftware.VBReport7.xlColor), True)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

#End Region

#Region "構造体宣言（定数宣言後に宣言可)"
    '抽出範囲の構造体（印刷用）
    Private Structure srtCdtn
        ''' <summary>
        ''' intYousiki is stored by subSetCondition; strShokuS and strShokuE are the inclusive start
        ''' and end food keys used by subSetSqlWhere.
        ''' </summary>
        Dim intYousiki As Integer         '様式
        Dim strShokuS As clsBasePrint.srtShnKey    '食品FROM
        Dim strShokuE As clsBasePrint.srtShnKey    '食品TO
    End Structure

    '印刷物の基本情報（印刷用）
    Private Structure srtList
        ''' <summary>
        ''' Filled per layout by subSetDataList from the c_list_Shn enums. row_max is a count of
        ''' detail rows, not a sheet row number.
        ''' </summary>
        Dim row_start_header As Integer     '表題開始行
        Dim row_start_item As Integer       '出力開始行
        Dim row_max As Integer              '出力最大行
        Dim row_del As Integer              '削除する行
        Dim col_max As Integer              '出力最大列
        Dim col_insatubi As Integer         '印刷日列
    End Structure

#End Region

End Class
