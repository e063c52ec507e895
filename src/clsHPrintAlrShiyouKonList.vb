' Prints a per-person allergy menu list in one of two sheet layouts, chosen by pro_printNo.
' subSetCondition stores the selection in pro_srtCdtn, which the data query, header and detail
' steps read, so it has to be called before those overrides run. fncOvrInitBefore sets the first
' detail row and builds pri_row_alr_pos/pri_row_alr_pos_nm, the map from allergen code to sheet
' column. fncOvrGetDataTable selects the people, subOvrHeadItemSet fills the header, and
' subOvrDataSet hands the people table to subDetailsPrint_Yoshiki1 or subDetailsPrint_Yoshiki2.
' Both read each person's menu rows for the date range, break on date, meal time and dish, and
' mark flagged allergens in their mapped columns.
Imports System.Reflection.MethodBase
Imports ComCalLib.clsEnum

''' <summary>
''' アレルギー使用献立一覧印刷クラス
''' </summary>
''' <remarks></remarks>
Public Class clsHPrintAlrShiyouKonList : Inherits clsBasePrint

#Region "メンバー変数宣言/初期化"

    ''' <summary>
    ''' Helper built in the constructor with this instance; the only use shown is the fncGetSqlWhere
    ''' overload that takes a table name.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' Written by subSetAlrData, subOutputData and subGetAlr into the column mapped for an allergen
    ''' code, on the row of the dish that carries it.
    ''' </summary>
    Private pri_alr_Mongon As String = "●"                  '　メニューにアレルギーがあった場合、項目名の代わりに表示する文字
    ''' <summary>
    ''' Filled by subGetArlDataTable with 51 slots (0 to 50). Slot 0 holds the highest displayed
    ''' allergen code, slot n holds the sheet column for code n, and the value is 0 where a code has
    ''' no column. Although the name speaks of rows, these values are passed as the column argument
    ''' of subDataItemSet.
    ''' </summary>
    Private pri_row_alr_pos() As Integer                    'アレルギー項目名表示行位置
    ''' <summary>
    ''' Allergen item names indexed by the same code as pri_row_alr_pos; subSetArlDataTable prints
    ''' them as column headings and subGetAlr matches row names against them.
    ''' </summary>
    Private pri_row_alr_pos_nm() As String                  'アレルギー項目名
    Private pri_intSyokusyuKbn() As Integer                 'アレルギー献立個数設定
    Private pri_intSyokusyuKbnTotal() As Integer            'アレルギー献立個数設定
    Private pri_col_offset As Integer = -1

    ''' <summary>
    ''' Thresholds on the fncGetLenB length of a bracketed dish name in layout 2. subOutputData
    ''' draws a right border at col_konnm_y2, col_hitori_tni and col_hitori_g once the length passes
    ''' 20, 30 and 38 respectively.
    ''' </summary>
    Private pri_RyoNmDispLenMax_1 As Integer = 20
    Private pri_RyoNmDispLenMax_2 As Integer = 30
    Private pri_RyoNmDispLenMax_3 As Integer = 38

    ''' <summary>
    ''' 抽出条件　
    ''' </summary>
    ''' <remarks></remarks>
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' 印刷明細一覧
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_ListPrintInfo As New ArrayList

    ''' <summary>
    ''' Sheet columns of the header items. The writers pair them with fixed rows: the user name goes
    ''' on row 2, and tou and room go on row 4. The _y1/_y2 pairs belong to the two layouts.
    ''' </summary>
    Private Enum c_header_col
        title_y1 = 11
        title_y2 = 12
        usernm = 3
        shisetsu = 1
        tou = 6
        room = 12
        date_YM = 1
        print_date_y1 = 55
        print_date_y2 = 58
        ouin_y1 = 43
        ouin_y2 = 46
        ouin_offx = 5
    End Enum

    ''' <summary>
    ''' Row and column positions of the detail area; _y1 members serve gmnPrt25511 and _y2 members
    ''' serve gmnPrt25512. Layout 1 starts dishes at row 12 and allergen columns at column 6, while
    ''' layout 2 starts at row 8 and column 9. Both layouts allow 40 detail rows per page.
    ''' </summary>
    Protected Enum c_list
        row_start_header = 1
        row_start_header_m_y1 = 6
        row_start_header_m_y2 = 6
        row_start_item_y1 = 12
        row_start_item_y2 = 8
        row_max_y1 = 40
        row_max_y2 = 40
        col_max_y1 = 55
        col_max_y2 = 58

        col_start_pos_y1 = 6
        col_start_pos_y2 = 9

        col_date = 1
        col_week = 2
        col_time_y1 = 3
        col_time_y2 = 1

        col_shkon_y1 = 4
        col_shkon_y2 = 2

        col_konnm_y1 = 5
        col_konnm_y2 = 4

        col_start = 1

        col_hitori_tni = 7
        col_hitori_g = 8

    End Enum

    Private Enum c_time_kbn
        tmk_1 = 1
        tmk_2
        tmk_3
        tmk_4
        tmk_5
        tmk_6
        tmk_7
    End Enum

    ''' <summary>M_個人処理区分.処理種別</summary>
    Private Enum e_prcs_syubetu
        ''' <summary>
        ''' Codes placed in the 処理種別 IN list by fncGetSqlWhere: 3 is always included, and 2 and 4
        ''' are added on request.
        ''' </summary>
        prsTaisyo = 2       '退所
        prsAribaiI = 3      '状況変更
        prsSpotAri = 4      'スポット
    End Enum

    ''' <summary>
    ''' 抽出条件
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        ''' <summary>施設情報</summary>
        Dim srtShisetsu As CdtnSub_No
        ''' <summary>献立日</summary>
        Dim srtDate As CdtnSub_RangeDt
        ''' <summary>
        ''' 0 leaves the tou filter out of the person query; intRoomNo works the same way.
        ''' </summary>
        Dim intTouNo As Integer
        Dim intRoomNo As Integer
        ''' <summary>
        ''' 0 selects people with any allergen code above 0 in their six history slots; any other
        ''' value selects people holding that code in one of the slots.
        ''' </summary>
        Dim intArlNo As Integer
        ''' <summary>
        ''' Only a one-element array narrows the query to that person code; any other length queries
        ''' everyone who matches the remaining conditions.
        ''' </summary>
        Dim intUserNo() As Integer
        ''' <summary>
        ''' When True, subAddShnInfo adds a line for each component food of a dish in layout 2.
        ''' </summary>
        Dim blKsiPring As Boolean
        ''' <summary>印刷ヘッダー情報</summary>
        Dim sysInfo As srtPrintHeader
    End Structure

    ''' <summary>
    ''' One buffered output line of layout 2, collected in pri_ListPrintInfo and written by
    ''' subOutputData. blnTimeKbn and blnKonFlg say whether the line opens a new meal-time block or
    ''' a new dish heading. blnHitoriFlg says whether the per-person amount and unit are printed.
    ''' </summary>
    Private Structure srtPrintInfo
        Dim strTimeNm As String     '各項目
        Dim blnTimeKbn As Boolean
        Dim strShokuSelNm As String
        Dim strKonNm As String
        Dim blnKonFlg As Boolean
        Dim strRyoNm As String
        Dim intAlrCnt As Integer
        ''' <summary>
        ''' Allergen codes to mark, packed from index 0; intAlrCnt says how many are valid. Callers
        ''' ReDim it to six slots.
        ''' </summary>
        Dim intAlrNo() As Integer
        Dim dblHitoriBun As Double
        Dim strHitoriTni As String
        Dim blnHitoriFlg As Boolean
        Dim dblHitorig As Double
    End Structure

#End Region

#Region "クラス外処理"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' 提供数印刷アレルギー表共通文用条件設定
    ''' </summary>
    ''' <param name="prm_intShisetsuNo"></param>
    ''' <param name="prm_strShisetsuNm"></param>
    ''' <param name="prm_strDateS"></param>
    ''' <param name="prm_strDateE"></param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer _
                             , ByVal prm_strShisetsuNm As String _
                             , ByVal prm_strDateS As String _
                             , ByVal prm_strDateE As String _
                             , ByVal prm_intTouNo As Integer _
                             , ByVal prm_intRoomNo As Integer _
                             , ByVal prm_intAlrNo As Integer _
                             , ByRef prm_intUserNo() As Integer _
                             , Optional ByVal prm_blKsiPrint As Boolean = False)

        '選択された条件をプロパティに格納します
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        ' The values stay in pro_srtCdtn for the overrides to read; nothing is checked or queried
        ' here.
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.intTouNo = prm_intTouNo
        pro_srtCdtn.intRoomNo = prm_intRoomNo
        pro_srtCdtn.intArlNo = prm_intAlrNo
        ' The array reference is kept, so later changes the caller makes to its array are seen by
        ' fncOvrGetDataTable.
        pro_srtCdtn.intUserNo = prm_intUserNo
        pro_srtCdtn.blKsiPring = prm_blKsiPrint

    End Sub

#End Region

#Region "オーバーライド"

    ''' <summary>
    ''' 初期処理前　オーバーライド用
    ''' </summary>
    ''' <remarks>オーバーライド先でFalseを戻すと、汎用フォーム呼出元に戻ります</remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Picks the first detail row for the layout and builds the allergen column map. Any other
        ' print number skips the row setting but still builds the map, and every code column then
        ' stays 0.
        Try

            '開始行の設定
            Select Case pro_printNo
                Case e_gmn_prt_no.gmnPrt25511
                    subSetRowStart(c_list.row_start_item_y1)
                Case e_gmn_prt_no.gmnPrt25512
                    subSetRowStart(c_list.row_start_item_y2)
            End Select

            'アレルギー項目名の取得
            subGetArlDataTable()

            ' Returning True lets the caller go on; exceptions are rethrown with this method added
            ' to the route.
            Return True

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' アレルギー項目名の取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subGetArlDataTable()
        ' Reads the allergen master and gives each row the next column, in the order the table
        ' returns the rows: layout 1 starts from column 6 and layout 2 from column 9.
        Dim row_idx As Integer              'row_index
        Dim lst_idx As Integer              'List_index
        Dim arlInfDt As String = ""         '抽出条件
        Dim arlNo As Integer = 0            'アレルギー項目数
        Dim dr() As DataRow
        Dim ts_arlInf As DataTable

        Try

            arlInfDt = " 表示フラグ = 1 "
            ' Only items with 表示フラグ = 1 get a column; other codes keep 0 and are never marked or
            ' headed.
            ts_arlInf = pro_clsDb.fncGetTblData(e_data_kind.m_arlkmk, , arlInfDt)
            If ts_arlInf.Rows.Count > 0 Then
                ' DataTable.Select with an aggregate in the filter returns the row(s) holding the
                ' highest code. Its value becomes the loop bound used by subSetArlDataTable.
                dr = ts_arlInf.Select("アレルギー項目コード = MAX(アレルギー項目コード) ")
                ' With no rows arlNo stays 0, so no headings are printed later.
                arlNo = dr(0).Item("アレルギー項目コード")
            End If
            ' Codes index these arrays directly, so a displayed code above 50 throws and is
            ' rethrown as ThrowException. The ReDim also clears the previous map on every call.
            ReDim pri_row_alr_pos(50)                                                   ' 0 to 50
            ReDim pri_row_alr_pos_nm(50)                                                ' 0 to 50
            pri_row_alr_pos(0) = arlNo

            For lst_idx = 0 To ts_arlInf.Rows.Count - 1
                Select Case pro_printNo
                    Case e_gmn_prt_no.gmnPrt25511
                        ' Example: the third row read (row_idx 2) with code 15 gets column 6 + 2 =
                        ' 8 in layout 1. In layout 2 it would get column 9 + 2 = 11.
                        pri_row_alr_pos(Integer.Parse(CStr(ts_arlInf.Rows(lst_idx).Item("アレルギー項目コード")))) = c_list.row_start_header_m_y1 + row_idx
                        pri_row_alr_pos_nm(Integer.Parse(CStr(ts_arlInf.Rows(lst_idx).Item("アレルギー項目コード")))) = ts_arlInf.Rows(lst_idx).Item("アレルギー項目名")
                    Case e_gmn_prt_no.gmnPrt25512
                        pri_row_alr_pos(Integer.Parse(CStr(ts_arlInf.Rows(lst_idx).Item("アレルギー項目コード")))) = c_list.col_start_pos_y2 + row_idx
                        pri_row_alr_pos_nm(Integer.Parse(CStr(ts_arlInf.Rows(lst_idx).Item("アレルギー項目コード")))) = ts_arlInf.Rows(lst_idx).Item("アレルギー項目名")
                End Select
                row_idx += 1
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)     '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        Finally
            ' ts_arlInf is Nothing when the query itself threw, hence the check.
            If IsNothing(ts_arlInf) = False Then ts_arlInf.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' アレルギー項目名の設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetArlDataTable()
        ' Called on every new page in layout 1 and on every new day page in layout 2, so the
        ' allergen headings are repeated each time.
        Dim row_idx As Integer

        Try

            ' Walks every code from 1 to the highest one read and writes the name of each code
            ' that has a column on row 6 at that column. With no allergen rows, pri_row_alr_pos(0) is 0 and the loop
            ' writes nothing.
            For row_idx = 1 To pri_row_alr_pos(0)
                If pri_row_alr_pos(row_idx) > 0 Then
                    subDataItemSet(pri_row_alr_pos(row_idx), c_list.row_start_header_m_y1, pri_row_alr_pos_nm(row_idx))
                End If
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Sub

    ''データテーブルの取得を行う　オーバーライド用
    ''SQLを生成してください
    ''汎用フォームの取得ボタンイベントで呼ばれます
    ''<returns>データーテーブル</returns>
    ''<remarks>オーバーライド先でデーターテーブルを戻してください</remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        ' First refreshes the personal daily work table for the whole date range. It then returns
        ' the people that pass fncGetSqlWhere, judged by their history as of today rather than as
        ' of the range.
        Dim dt As DataTable
        Dim dbSql_Mst_Pri As clsDbSqlKojin
        Dim shisuGrup As Integer
        Dim strSqlString As String
        Dim strTargetDt As String
        Dim strWhere As String
        Try
            ' The facility's group number is what subSetDayWkKojinTbl works on.
            shisuGrup = pro_clsCom.fncGetSisetuNoHattyuGrp(pro_srtCdtn.srtShisetsu.intNo)

            '個人日別ワークテーブルの更新
            pro_clsCom.subSetDayWkKojinTbl(shisuGrup, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE,
                                           False, True, False)

            ' Today's date, not the range start, is the target day for the history condition.
            strTargetDt = Now.ToString("yyyyMMdd")
            strWhere = fncGetSqlWhere(pro_srtCdtn.srtShisetsu.intNo,
                                      strTargetDt, False, True, pro_srtCdtn.intTouNo, pro_srtCdtn.intRoomNo,
                                      pro_srtCdtn.intArlNo, If(pro_srtCdtn.intUserNo.Length = 1, pro_srtCdtn.intUserNo(0), 0))

            '個人情報SELECT　SQL文生成
            dbSql_Mst_Pri = New clsDbSqlKojin

            ' The j_kjn25 query receives the whole condition string, including the second part
            ' after the tab.
            strSqlString = dbSql_Mst_Pri.fncGetSqlString(e_data_kind.j_kjn25, , strWhere)

            dt = pro_clsDb.fncGetQueryData(strSqlString)

            Return dt

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' SQLの作成
    ''' </summary>
    ''' <param name="prm_sisetu">施設番号</param>
    ''' <param name="prm_date">処理日</param>
    ''' <param name="prm_taisyo_komi">対象者込</param>
    ''' <param name="prm_tou">棟最大[0]</param>
    ''' <param name="prm_heya">部屋最大[0]</param>
    ''' <param name="prm_alrno">種別コード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetSqlWhere(ByVal prm_sisetu As Integer,
                                    ByVal prm_date As String,
                                    ByVal prm_taisyo_komi As Boolean,
                                    ByVal prm_spot_komi As Boolean,
                                    Optional ByVal prm_tou As Integer = 0,
                                    Optional ByVal prm_heya As Integer = 0,
                                    Optional ByVal prm_alrno As Integer = 0,
                                    Optional ByVal prm_KojinCd As Integer = 0,
                                    Optional ByVal prm_rireki_ari As Boolean = True) As String

        ' Builds the person-query condition from these parts: the facility, optional
        ' tou/room/person filters (0 skips each), the allowed 処理種別 codes, and an allergen test
        ' over six history slots. After a tab it adds a second condition on facility, 変更日 and 時間区分
        ' for the target date.
        Dim dbmain As clsDbMain = New clsDbMain
        Dim alrNo As Integer
        Dim str_Syubetu As String
        Dim strSql As String
        Dim strDirect As String
        Dim strWhere As String = String.Empty

        strWhere = String.Format("M_個人情報.施設番号 = {0} ", prm_sisetu)

        '2015/03/24 Add Start
        '範囲指定なし(prm_tou = 0)の場合は条件指定しない
        If prm_tou > 0 Then
            strWhere &= String.Format(" AND M_個人履歴.棟番号 = {0} ", prm_tou)
        End If
        '2015/03/24 Add End

        '2015/03/24 Add Start
        '範囲指定なし(prm_heya = 0)の場合は条件指定しない
        If prm_heya > 0 Then
            strWhere &= String.Format(" AND M_個人履歴.部屋番号 = {0} ", prm_heya)
        End If
        '2015/03/24 Add End

        If prm_KojinCd > 0 Then
            ' A person code of 0 or below leaves this filter out, like tou and room.
            strWhere &= String.Format(" AND M_個人情報.個人コード= {0} ", prm_KojinCd)
        End If

        ' Example: from fncOvrGetDataTable the flags are (False, True), so the list becomes "3,4".
        str_Syubetu = CStr(e_prcs_syubetu.prsAribaiI)
        If prm_taisyo_komi = True Then '対象者を含む場合
            str_Syubetu &= "," & CStr(e_prcs_syubetu.prsTaisyo)     '対象者
        End If
        If prm_spot_komi = True Then 'スポットを含む場合
            str_Syubetu &= "," & CStr(e_prcs_syubetu.prsSpotAri)    'スポット有り
        End If

        strWhere &= String.Format(" AND M_個人処理区分.処理種別 IN ({0}) ", str_Syubetu)

        ' With the default True, only people with a matching M_個人履歴 row are kept, because a null
        ' history facility number is excluded.
        If prm_rireki_ari = True Then
            strWhere &= " AND M_個人履歴.施設番号 IS NOT NULL "
        End If


        'アレルギー検索
        strDirect = CStr(IIf(prm_alrno = 0, ">", "="))
        ' With prm_alrno = 0 the operator is ">", so the six-way OR keeps anyone with some code
        ' above 0. With prm_alrno = 5 each slot is tested with "= 5".
        strWhere &= String.Format(" AND (M_個人履歴.アレルギー項目コード1 {0} {1} ", strDirect, prm_alrno)
        strWhere &= String.Format(" OR M_個人履歴.アレルギー項目コード2 {0} {1} ", strDirect, prm_alrno)
        strWhere &= String.Format(" OR M_個人履歴.アレルギー項目コード3 {0} {1} ", strDirect, prm_alrno)
        strWhere &= String.Format(" OR M_個人履歴.アレルギー項目コード4 {0} {1} ", strDirect, prm_alrno)
        strWhere &= String.Format(" OR M_個人履歴.アレルギー項目コード5 {0} {1} ", strDirect, prm_alrno)
        ' The closing parenthesis keeps the OR group bound to the preceding AND terms.
        strWhere &= String.Format(" OR M_個人履歴.アレルギー項目コード6 {0} {1}) ", strDirect, prm_alrno)

        ' A tab separates the first condition from a second one that has no table prefixes; both
        ' travel in the one returned string.
        strWhere &= vbTab
        strWhere &= String.Format("施設番号={0} ", prm_sisetu) & Environment.NewLine
        strWhere &= "AND ("
        ' Quotes in the date are doubled before it goes into the literal. This branch compares, as
        ' text, 変更日 followed by the one-digit 時間区分 with the target date followed by 1234567, for
        ' types 2 and 3.
        strWhere &= String.Format("(変更日+CAST(時間区分 AS NVARCHAR(1))<='{0}1234567' AND 処理種別 IN (2,3)) ", Replace(prm_date, "'", "''"))
        strWhere &= String.Format("OR (変更日='{0}'", Replace(prm_date, "'", "''"))
        ' Same-day changes with a time code from 1 to 7 are also accepted. Their type list is 3,4
        ' when spot is included and 2,3 otherwise.
        strWhere &= String.Format(" AND 時間区分 IN (1,2,3,4,5,6,7) AND 処理種別 IN ({0}))", If(prm_spot_komi = True, "3,4", "2,3"))
        strWhere &= ")"

        Return strWhere

    End Function
    ''' <summary>
    ''' ヘッダーにデータをセットする　オーバーライド用
    ''' </summary>
    ''' <remarks>subHeadItemSetで行ってください</remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        ' base_idx is the header row: 1 for the title, then 3 for the facility name, then 4 for
        ' the period and print date.
        Dim base_idx As Integer = 1

        Try

            Select Case pro_printNo
                Case e_gmn_prt_no.gmnPrt25511
                    'タイトル・出院回数
                    subHeadItemSetTitle(c_header_col.title_y1, 1)
                    ' The third argument is the offset passed to subHeadItemSetOuin_S; layout 1
                    ' passes 3 and layout 2 passes ouin_offx (5).
                    subHeadItemSetOuin_S(c_header_col.ouin_y1, 1, 3)

                    base_idx += 2

                    '施設名
                    subHeadItemSetItem(c_header_col.shisetsu, base_idx, pro_srtCdtn.srtShisetsu.strNm)
                    base_idx += 1

                    '期間
                    subHeadItemSetItem(c_header_col.shisetsu, base_idx, _
                                         pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS) & _
                                      " ～ " & pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strE))

                    '印刷日付等
                    subHeadItemSetPrintDate(c_header_col.print_date_y1, base_idx)

                ' Layout 2 has no period line because subDetailsPrint_Yoshiki2 writes each menu
                ' date at the top of its own page.
                Case e_gmn_prt_no.gmnPrt25512
                    'タイトル・出院回数
                    subHeadItemSetTitle(c_header_col.title_y2, 1)
                    subHeadItemSetOuin_S(c_header_col.ouin_y2, 1, c_header_col.ouin_offx)

                    base_idx += 2

                    '施設名
                    subHeadItemSetItem(c_header_col.shisetsu, base_idx, pro_srtCdtn.srtShisetsu.strNm)
                    base_idx += 1

                    '印刷日付等
                    subHeadItemSetPrintDate(c_header_col.print_date_y2, base_idx)

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw                                           '呼び出し元にエラーを通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' データをセットする　オーバーライド用
    ''' </summary>
    ''' <param name="prm_dt">取得したデータテーブル</param>
    ''' <remarks>subDataItemSetで行ってください</remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        ' Any other print number writes no detail rows.
        Try

            Select Case pro_printNo
                Case e_gmn_prt_no.gmnPrt25511
                    subDetailsPrint_Yoshiki1(prm_dt)

                Case e_gmn_prt_no.gmnPrt25512
                    subDetailsPrint_Yoshiki2(prm_dt)

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' 【献立表示形式別】出力形式１
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Private Sub subDetailsPrint_Yoshiki1(ByVal prm_dt As DataTable)

        ' Layout 1 gives each person their own pages, with rows in menu order. Date and weekday
        ' cells span all rows of a day, and meal-time and diet/menu cells span all rows of a meal
        ' time. Each span is made by merging from the block's first row to the last written row
        ' when the block closes. One row is written per distinct dish number, and pri_alr_Mongon
        ' marks accumulate on it.
        Dim intBkTou As Integer = -1                'ブレイクキー　棟
        Dim intBkHeya As Integer = -1               'ブレイクキー　部屋
        Dim intRowPage As Integer = 0                '改頁によりずれてくる行数
        Dim strBkDt As String = String.Empty                'ブレイクキー　日付
        Dim intBkSKbn As Integer = 0               'ブレイクキー　時間区分
        Dim strBkKnNm As String = String.Empty                'ブレイクキー　料理名
        ' First row of the open date block; it is merged down to the last written row when the
        ' date changes, the page fills or the person ends.
        Dim intDat As Integer = 0                   '日付の開始行
        ' First row of the open meal-time block, handled the same way.
        Dim intTime As Integer = 0                  '時間区分の開始行
        Dim lngBkCnt As Long = 0               'ブレイクキー件数
        ' Row count of the person being printed. Nonzero means something was printed, which
        ' triggers the page break before the next person. If it is still 0 after the loop, nothing
        ' was printed.
        Dim intCntAll As Integer = 0               '件数
        Dim intBkRyoNo As Integer = 0
        ' Detail rows written on the current page, compared with row_max_y1.
        Dim intPageCnt As Integer = 0

        Try

            Dim dr As DataRow
            Dim dr1 As DataRow
            Dim i1 As Integer
            Dim intTou As Integer
            Dim intHeya As Integer
            Dim strTou As String
            Dim strHeya As String
            Dim strUserNm As String
            Dim tsKnKD As DataTable
            Dim dtDatSeikei As DateTime
            Dim intKon, intSKbn As Integer
            Dim strDate, strWrkFrom, strShnNm As String
            Dim intRyoNo As Integer

            For i1 = 0 To prm_dt.Rows.Count - 1
                dr = prm_dt.Rows(i1)
                ' People with a false 給食フラグ are skipped entirely, including the progress count.
                If Not dr("給食フラグ") Then
                    Continue For
                End If

                intTou = dr("棟番号")
                intHeya = dr("部屋番号")
                strTou = dr("棟名")
                strHeya = dr("部屋名")
                strUserNm = dr("氏名")

                tsKnKD = New DataTable
                ' Rows come back ordered by date, meal time, dish number and display order, and
                ' the break logic below depends on that order.
                tsKnKD = fncGetKojinKondateData(dr("施設番号"), dr("個人情報_個人コード"), pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)

                '印刷するデータが存在した場合、前供給者の前に改ページを呼ぶ
                If tsKnKD.Rows.Count > 0 Then
                    ' A new page is opened before a person only when rows were already written for
                    ' an earlier one. The break keys and merge anchors restart on that page.
                    If i1 > 0 And intCntAll <> 0 Then
                        subNewPage("Sheet1")
                        strBkDt = String.Empty
                        intBkSKbn = 0
                        strBkKnNm = String.Empty
                        intDat = pro_intRowCnt
                        intTime = pro_intRowCnt
                        intCntAll = 0
                        intPageCnt = 0
                    End If
                End If

                For i2 = 0 To tsKnKD.Rows.Count - 1
                    dr1 = tsKnKD.Rows(i2)

                    ' On a person's first menu row the page header is filled: allergen headings,
                    ' the name at column 3 of row 2, and tou at column 6 and room at column 12 of
                    ' row 4.
                    If i2 = 0 Then
                        subSetArlDataTable()
                        subDataItemSet(c_header_col.usernm, 2, strUserNm)
                        subDataItemSet(c_header_col.tou, 4, strTou)
                        subDataItemSet(c_header_col.room, 4, strHeya)
                    End If

                    intCntAll = tsKnKD.Rows.Count

                    strDate = dr1("献立日")
                    intSKbn = Integer.Parse(CStr(dr1("時間区分")))
                    intKon = dr1("献立枝番")
                    strShnNm = dr1("料理名")

                    '料理番号の保存
                    intRyoNo = dr1("献立料理番号")

                    '日付を求める
                    dtDatSeikei = System.DateTime.ParseExact(strDate, "yyyyMMdd", Nothing)

                    '改頁処理
                    If intPageCnt + 1 > c_list.row_max_y1 Then
                        If intDat < pro_intRowCnt - 1 Then
                            ' col_start and col_date are both column 1, so this merges within a
                            ' single column.
                            subMergeCells(c_list.col_start, intDat, c_list.col_date, pro_intRowCnt - 1)     ' 日付
                            subMergeCells(c_list.col_week, intDat, c_list.col_week, pro_intRowCnt - 1)     ' 曜日
                        End If

                        If intTime < pro_intRowCnt - 1 Then
                            subMergeCells(c_list.col_time_y1, intTime, c_list.col_time_y1, pro_intRowCnt - 1)  ' 時間区分
                            subMergeCells(c_list.col_shkon_y1, intTime, c_list.col_shkon_y1, pro_intRowCnt - 1) ' 食種・献立表示
                        End If

                        subNewPage("Sheet1")
                        subSetArlDataTable()
                        subDataItemSet(c_header_col.usernm, 2, strUserNm)
                        subDataItemSet(c_header_col.tou, 4, strTou)
                        subDataItemSet(c_header_col.room, 4, strHeya)

                        ' Clearing the keys forces the date and meal-time cells to be written
                        ' again at the top of the new page.
                        strBkDt = String.Empty
                        intBkSKbn = 0
                        strBkKnNm = String.Empty
                        intDat = pro_intRowCnt
                        intTime = pro_intRowCnt
                        intCntAll = tsKnKD.Rows.Count
                        intPageCnt = 0
                    End If

                    '献立日が前行と異なった場合
                    If strBkDt <> strDate Then
                        If strBkDt <> "" Then
                            If intDat < pro_intRowCnt - 1 Then
                                subMergeCells(c_list.col_start, intDat, c_list.col_date, pro_intRowCnt - 1)     ' 日付
                                subMergeCells(c_list.col_week, intDat, c_list.col_week, pro_intRowCnt - 1)     ' 曜日
                            End If
                        End If
                        intDat = pro_intRowCnt
                        strWrkFrom = String.Format("{0}/{1}", dtDatSeikei.Month, dtDatSeikei.Day)
                        subDataItemSet(c_list.col_date, pro_intRowCnt, strWrkFrom)
                        strWrkFrom = pro_clsDate.fncGetYoubiName(dtDatSeikei, e_week_fmt.str1)
                        subDataItemSet(c_list.col_week, pro_intRowCnt, strWrkFrom)
                    End If


                    '時間区分が前行と異なった場合
                    If strBkDt <> strDate Or intBkSKbn <> intSKbn Then
                        If intBkSKbn <> 0 Then
                            If intTime < pro_intRowCnt - 1 Then
                                subMergeCells(c_list.col_time_y1, intTime, c_list.col_time_y1, pro_intRowCnt - 1)  ' 時間区分
                                subMergeCells(c_list.col_shkon_y1, intTime, c_list.col_shkon_y1, pro_intRowCnt - 1) ' 食種・献立表示
                            End If
                        End If
                        intTime = pro_intRowCnt
                        subDataItemSet(c_list.col_time_y1, pro_intRowCnt, subGetTimeKbn(intSKbn))
                        subDataItemSet(c_list.col_shkon_y1, pro_intRowCnt, subGetShokusyuSelMenu(dr1))
                    End If

                    ' A row is added only when the date, time or 献立料理番号 changes. Further
                    ' ingredient rows of the same dish stay on that row and only add marks.
                    If strBkDt <> strDate Or intBkSKbn <> intSKbn Or intBkRyoNo <> intRyoNo Then
                        subDataItemSet(c_list.col_konnm_y1, pro_intRowCnt, strShnNm)
                        pro_intRowCnt = pro_intRowCnt + 1
                        intPageCnt = intPageCnt + 1
                    End If

                    ' Offset 1 targets pro_intRowCnt - 1, which is the row of the current dish
                    ' whether or not a row was just added.
                    Call subSetAlrData(dr1, 1)

                    strBkDt = strDate
                    intBkSKbn = intSKbn
                    strBkKnNm = strShnNm

                    intBkRyoNo = intRyoNo

                Next

                ' After a person's last menu row, the open date and meal-time blocks are closed.
                If intCntAll > 0 Then

                    If intDat < pro_intRowCnt - 1 Then
                        subMergeCells(c_list.col_start, intDat, c_list.col_date, pro_intRowCnt - 1)     ' 日付
                        subMergeCells(c_list.col_week, intDat, c_list.col_week, pro_intRowCnt - 1)     ' 曜日
                    End If

                    If intTime < pro_intRowCnt - 1 Then
                        subMergeCells(c_list.col_time_y1, intTime, c_list.col_time_y1, pro_intRowCnt - 1)  ' 時間区分
                        subMergeCells(c_list.col_shkon_y1, intTime, c_list.col_shkon_y1, pro_intRowCnt - 1) ' 食種・献立表示
                    End If
                End If

                ' A False return stops the whole print at once and skips the no-data check.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next

            '抽出データがない場合
            If intCntAll = 0 Then
                pro_blnDataExistsFlg = False
                Exit Sub
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Sub


    ''' <summary>
    ''' 【献立表示形式別】出力形式２
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Private Sub subDetailsPrint_Yoshiki2(ByVal prm_dt As DataTable)

        ' Layout 2 gives each person and menu date their own page. Lines are buffered in
        ' pri_ListPrintInfo and written by subOutputData only when the date changes or the person
        ' ends. Before that, subPageFormat inserts extra rows for anything beyond 40 lines.
        ' lngBkCnt counts the buffered lines, dish headings included.
        Dim intBkTou As Integer = 0              'ブレイクキー　棟
        Dim intBkHeya As Integer = 0              'ブレイクキー　部屋
        Dim intBkRow As Integer = -1             '行追加された分、スタート行をずらすため
        Dim intBkKon As Integer = -1             '行追加された分、スタート行をずらすため
        Dim intRowDat As Integer = 0              '行追加された分、スタート行をずらすため
        Dim strBkDt As String = String.Empty               'ブレイクキー　日付
        Dim intBkSKbn As Integer = 0              'ブレイクキー　時間区分
        Dim strBkKnNm As String = String.Empty               'ブレイクキー　料理名
        Dim lngBkCnt As Long = 0               'ブレイクキー件数
        Dim intBkRyoNo As Integer = 0              'ブレイクキー　料理番号
        Dim strWrkFrom As String = String.Empty
        Dim arlinf As srtPrintInfo
        ' Menu rows handled for the current person. It drives the page break before the next
        ' person and, if 0 at the end, the no-data flag.
        Dim intCntPrn As Integer = 0              '件数

        Try

            Dim dr As DataRow
            Dim dr1 As DataRow
            Dim i1 As Integer
            Dim intTou As Integer
            Dim intHeya As Integer
            Dim strTou As String
            Dim strHeya As String
            Dim strUserNm As String
            Dim tsKnKD As DataTable
            Dim dtDatSeikei As DateTime
            Dim intKon As Integer
            Dim strDate, strShnNm As String
            Dim intSKbn, intRyoNo As Integer
            Dim intAlrAri As Integer

            For i1 = 0 To prm_dt.Rows.Count - 1
                dr = prm_dt.Rows(i1)

                '給食フラグ
                If Not dr("給食フラグ") Then
                    Continue For
                End If

                intTou = dr("棟番号")
                intHeya = dr("部屋番号")
                strTou = dr("棟名")
                strHeya = dr("部屋名")
                strUserNm = dr("氏名")

                tsKnKD = New DataTable
                tsKnKD = fncGetKojinKondateData(dr("施設番号"), dr("個人情報_個人コード"), pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)

                '印刷するデータが存在した場合、前供給者の前に改ページを呼ぶ
                If tsKnKD.Rows.Count > 0 Then
                    ' A page break comes before a person only when an earlier person produced
                    ' lines.
                    If intCntPrn > 0 Then
                        subNewPage("Sheet1")
                        strBkDt = String.Empty
                        intBkSKbn = 0
                        strBkKnNm = String.Empty
                        lngBkCnt = 0
                        intCntPrn = 0
                    End If
                End If

                For i2 = 0 To tsKnKD.Rows.Count - 1
                    dr1 = tsKnKD.Rows(i2)

                    intCntPrn = intCntPrn + 1

                    strDate = dr1("献立日")
                    intSKbn = Integer.Parse(CStr(dr1("時間区分")))
                    intKon = dr1("献立枝番")
                    strShnNm = dr1("料理名")

                    '料理番号の保存
                    intRyoNo = dr1("献立料理番号")

                    '日付を求める
                    dtDatSeikei = System.DateTime.ParseExact(strDate, "yyyyMMdd", Nothing)

                    '献立日の変わり目の場合、GL、タイトルを表示
                    If strBkDt <> strDate Then
                        If strBkDt <> String.Empty Then
                            'ページ改ページ
                            subPageFormat(lngBkCnt, CInt(c_list.row_max_y2))
                            '直前行の処理
                            subOutputData()
                            ''改ページ
                            subNewPage("Sheet1")
                        End If

                        '施設名、個人名＆ページ数、担当日付、食種（朝　昼　夕）、頭書き
                        subSetArlDataTable()
                        ' Each day page repeats the allergen headings, name, tou and room. It also
                        ' writes the date in Japanese form, with the weekday in brackets, at
                        ' column 1 of row 4.
                        subDataItemSet(c_header_col.usernm, 2, strUserNm)
                        subDataItemSet(c_header_col.tou, 4, strTou)
                        subDataItemSet(c_header_col.room, 4, strHeya)
                        '日付
                        subDataItemSet(c_list.col_start, 4, _
                        String.Format("{0}{1}", pro_clsDate.fncGetYmdJp(strDate), pro_clsDate.fncGetYoubiName(strDate, e_week_fmt.kakko)))
                        '
                        pri_ListPrintInfo.Clear()
                        ReDim arlinf.intAlrNo(5)

                        ' Clearing the keys makes the first line of the day open a new meal-time
                        ' block and a new dish heading.
                        strBkDt = String.Empty
                        intBkSKbn = 0
                        strBkKnNm = String.Empty
                        lngBkCnt = 0
                    End If

                    arlinf.blnTimeKbn = False
                    arlinf.blnKonFlg = False
                    arlinf.intAlrCnt = 0
                    arlinf.blnHitoriFlg = False
                    ' srtPrintInfo is a structure, but its array field is a reference, so each
                    ' line needs its own array. Reusing one array would make every buffered line
                    ' show the last line's codes.
                    ReDim arlinf.intAlrNo(5)

                    arlinf.strTimeNm = subGetTimeKbn(intSKbn)
                    arlinf.strShokuSelNm = subGetShokusyuSelMenu(dr1)

                    '時間区分が異なる場合、時間区分セット
                    If intBkSKbn <> intSKbn Then
                        arlinf.blnTimeKbn = True
                    End If

                    ' A new 料理名 adds a heading line "【name】" in subOutputData, so lngBkCnt counts
                    ' one extra row for it.
                    If strBkKnNm <> strShnNm Then
                        strWrkFrom = String.Format("【{0}】", strShnNm)
                        arlinf.strKonNm = strWrkFrom
                        arlinf.blnKonFlg = True
                        lngBkCnt = lngBkCnt + 1
                    End If

                    '料理名セット
                    strWrkFrom = String.Format("　{0}", dr1("呼び名"))
                    arlinf.strRyoNm = strWrkFrom

                    ' Amount and unit are printed only when the unit code is above 0. Otherwise
                    ' dblHitoriBun keeps its earlier value, but it is not shown.
                    If dr1("一人分量単位") > 0 Then
                        arlinf.dblHitoriBun = Double.Parse(CStr(dr1("一人分量")))
                        arlinf.strHitoriTni = Space(1) & dr1("一人分量単位名").ToString
                        arlinf.blnHitoriFlg = True

                    End If

                    ' Grams are stored for every ingredient line and subOutputData always prints
                    ' them.
                    arlinf.dblHitorig = Double.Parse(CStr(dr1("一人分量g")))

                    'アレルギーセット
                    intAlrAri = 1
                    ' Codes whose flag is 1 are packed from slot 0. Example: flags 0,1,0,1,0,0
                    ' with code 3 in slot 2 and code 7 in slot 4 give intAlrNo = {3, 7, 0, ...}
                    ' and intAlrCnt = 2.
                    If Integer.Parse(CStr(dr1("アレルギー有無1"))) = intAlrAri _
                    OrElse Integer.Parse(CStr(dr1("アレルギー有無2"))) = intAlrAri OrElse Integer.Parse(CStr(dr1("アレルギー有無3"))) = intAlrAri _
                    OrElse Integer.Parse(CStr(dr1("アレルギー有無4"))) = intAlrAri OrElse Integer.Parse(CStr(dr1("アレルギー有無5"))) = intAlrAri _
                    OrElse Integer.Parse(CStr(dr1("アレルギー有無6"))) = intAlrAri _
                    Then
                        Dim intWrk1st As Integer = 0
                        For intWk = 1 To 6
                            strWrkFrom = String.Format("アレルギー有無{0}", intWk)
                            If intAlrAri = Integer.Parse(CStr(dr1(strWrkFrom))) Then
                                strWrkFrom = String.Format("アレルギー項目コード{0}", intWk)
                                arlinf.intAlrNo(intWrk1st) = Integer.Parse(CStr(dr1(strWrkFrom)))
                                intWrk1st = intWrk1st + 1
                            End If
                        Next
                        arlinf.intAlrCnt = intWrk1st
                    End If

                    ' Appends this line and, when component printing is on, one line per
                    ' component; lngBkCnt grows by one for each component line.
                    subAddShnInfo(arlinf, dr1, lngBkCnt)

                    ' Counts the ingredient line itself.
                    lngBkCnt = lngBkCnt + 1

                    strBkDt = strDate
                    intBkSKbn = intSKbn
                    strBkKnNm = strShnNm
                    intBkRyoNo = intRyoNo


                Next

                '一人分のデータの印刷処理
                If lngBkCnt > 0 Then
                    'ページ改ページ
                    subPageFormat(lngBkCnt, CInt(c_list.row_max_y2))
                    '直前行の処理
                    subOutputData()
                    lngBkCnt = 0
                End If

                ' False stops the print at once and skips the no-data check.
                If Not fncPrgrsBarCountUp() Then
                    Exit Sub
                End If

            Next

            '抽出データがない場合
            If intCntPrn = 0 Then
                pro_blnDataExistsFlg = False
                Exit Sub
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Sub
    ''' <summary>
    ''' Adds the line to the buffer first. With blKsiPring set, it looks up the dish food's
    ''' components (p_Print11) and adds one line per component. Each component line carries its
    ''' share of the per-person grams and its own allergen marks from subSetAlrInfo. With no
    ''' component rows it returns after the first line.
    ''' </summary>
    Private Sub subAddShnInfo(ByVal prm_srtPrintInfo As srtPrintInfo, ByVal prm_dtRow As DataRow, ByRef prm_rowCnt As Integer)
        Dim intRowCnt As Integer
        Dim intRowIdx As Integer
        Dim strShnEdaNo As String
        Dim tsShnKS As DataTable
        Dim dblKsGTtl As Decimal = 0.0
        Dim dblSisGRwk As Decimal = 0.0
        Dim dblSisGRwkTtl As Decimal = 0.0
        Dim tou_dr As DataRow
        Dim srtShnKeyO As New srtShnKey
        Dim srtShnKeyAlr As srtShnKey
        Dim strWhere As String
        Dim dbShnInf As DataTable
        Dim strBfr As New srtPrintInfo

        Try

            '式次一覧に追加
            pri_ListPrintInfo.Add(prm_srtPrintInfo)

            ' prm_srtPrintInfo is a ByVal copy. The resets below change only the component lines,
            ' not the caller's structure or the boxed copy already added to the list.
            If pro_srtCdtn.blKsiPring Then
                strWhere = ""

                '献立に紐づく使用(検食で使用した場合は、済で印字・1枚に纏めて出力)食品情報の取得
                strWhere = "食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}' "
                ' Quotes in the branch number are doubled for the literal.
                strWhere = String.Format(strWhere, prm_dtRow("食品群"), prm_dtRow("食品コード"), Replace(prm_dtRow("食品枝番").ToString, "'", "''"))
                tsShnKS = pro_clsDb.fncGetTblData(e_data_kind.p_Print11, , strWhere)

                Try
                    ' The Finally below still disposes the table on this early return.
                    If tsShnKS.Rows.Count = 0 Then
                        'Table取得で件数0件の場合は、処理中止
                        Return
                    End If

                    'レシピの一人分量g(100%)
                    dblKsGTtl = prm_dtRow("一人分量g")
                    ' dblKsGTtl holds the dish's 一人分量g. Each component but the last gets total ×
                    ' 構成比率 / 100, rounded to two decimals. The last gets what remains, so the
                    ' parts add up to the total.
                    dblSisGRwkTtl = 0

                    For intRowIdx = 0 To tsShnKS.Rows.Count - 1
                        tou_dr = tsShnKS.Rows(intRowIdx)

                        ' Component lines never open a time block or dish heading and print no
                        ' unit amount.
                        prm_srtPrintInfo.blnTimeKbn = False
                        prm_srtPrintInfo.blnKonFlg = False
                        prm_srtPrintInfo.intAlrCnt = 0
                        prm_srtPrintInfo.blnHitoriFlg = False
                        ' A fresh array keeps this component's codes apart from the previous
                        ' line's.
                        ReDim prm_srtPrintInfo.intAlrNo(5)


                        srtShnKeyO = New srtShnKey
                        srtShnKeyO.intGun = Integer.Parse(CStr(tou_dr("構成食品群")))
                        srtShnKeyO.intCode = Integer.Parse(CStr(tou_dr("構成食品コード")))
                        srtShnKeyO.strEda = tou_dr("構成食品枝番").ToString

                        strShnEdaNo = ""

                        '食品マスタデータ取得
                        strWhere = "食品群 = {0} AND 食品コード = {1} AND 食品枝番 = '{2}'"
                        strWhere = String.Format(strWhere, srtShnKeyO.intGun, srtShnKeyO.intCode, Replace(srtShnKeyO.strEda, "'", "''"))
                        dbShnInf = pro_clsDb.fncGetTblData(e_data_kind.n_Yobina, , strWhere)


                        Try
                            If dbShnInf.Rows.Count <> 0 Then

                                ' Two full-width spaces indent components one level below the
                                ' ingredient. When no 呼び名 row is found, the name from the previous
                                ' line stays.
                                prm_srtPrintInfo.strRyoNm = String.Format("　　{0}", dbShnInf.Rows(0)("呼び名").ToString)

                            End If
                        Finally
                            If dbShnInf IsNot Nothing Then dbShnInf.Dispose()
                        End Try

                        'レシピの一人分量g(構成比率)
                        If intRowIdx <> tsShnKS.Rows.Count - 1 Then
                            ' Example: a total of 10 with three components at 33.33 each gives
                            ' 3.33 and 3.33 from this branch, and 10 − 6.66 = 3.34 for the last.
                            dblSisGRwk = dblKsGTtl * (Decimal.Parse(CStr(tou_dr("構成比率"))) / 100)
                            dblSisGRwk = pro_clsCom.fncHasuShori(e_hasu_mode.sisyagonyu, dblSisGRwk, 2)
                            dblSisGRwkTtl = dblSisGRwkTtl + dblSisGRwk
                        Else
                            dblSisGRwk = dblKsGTtl - dblSisGRwkTtl
                            ' The remainder is clamped at 0 when rounding has already used more
                            ' than the total.
                            If dblSisGRwk < 0 Then dblSisGRwk = 0.0
                        End If


                        prm_srtPrintInfo.dblHitorig = CDbl(dblSisGRwk)

                        'アレルギー食品
                        srtShnKeyAlr = New srtShnKey
                        ' The second flag is 0, so only the component's アレルギーフラグ decides whether
                        ' allergens are looked up; the codes land in this line's fresh array.
                        Call subSetAlrInfo(Integer.Parse(CStr(tou_dr("アレルギーフラグ"))), 0, srtShnKeyO.intGun, srtShnKeyO.intCode, srtShnKeyO.strEda, prm_srtPrintInfo.intAlrNo, srtShnKeyAlr, prm_dtRow, prm_srtPrintInfo.intAlrCnt)

                        pri_ListPrintInfo.Add(prm_srtPrintInfo)
                        ' Tells the caller one more row is buffered.
                        prm_rowCnt = prm_rowCnt + 1
                    Next

                Finally
                    If tsShnKS IsNot Nothing Then tsShnKS.Dispose()
                End Try
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Collects into prm_intAlrKbnList the allergen codes of one food that also appear in the six
    ''' code columns of the dish row. It does nothing when both flags are 0 or when none of the
    ''' row's six 有無 flags is 1. Otherwise it resets the count, reads the food's allergen rows
    ''' (m_shnMst6) and appends each matching non-null code. The list has six slots, so at most six
    ''' matches fit.
    ''' </summary>
    Private Sub subSetAlrInfo(ByVal prm_intAlrFlg As Integer,
                                                                            ByVal prm_intFsAlrFlg As Integer,
                                                                            ByVal prm_intShnGun As Integer,
                                                                            ByVal prm_intShnCode As Integer,
                                                                            ByVal prm_strShnEdaNo As String,
                                                                            ByRef prm_intAlrKbnList() As e_alr_kbn,
                                                                            ByVal prm_srtShnKey As srtShnKey,
                                                                            ByVal prm_dtRow As DataRow,
                                                                            ByRef prm_intAlrCnt As Integer)

        Dim intAlrSyo As Integer
        Dim intAlrHainyu As Integer
        Dim strShnEdaNo As String
        Dim tsShnKS As DataTable
        Dim tou_dr As DataRow
        Dim intAlrKbn As Integer
        Dim intAlrCod As Integer
        Dim intRowCount As Integer

        Try

            intAlrSyo = 1
            intAlrHainyu = 1

            'アレルギーフラグ=0 ALL
            'アレルギーフラグ='1'
            '料理にアレルギー化含有食品が含まれている場合　
            'アレルギーフラグ='2'
            '料理にアレルギー食品が含まれている場合
            'アレルギーフラグ='3'
            '料理にアレルギー食品も、アレルギー化含有食品も含まれている場合　

            If prm_intAlrFlg = 0 And prm_intFsAlrFlg = 0 Then
                Exit Sub
            End If

            '料理のアレルギー項目の存在するか調べる
            If Integer.Parse(CStr(prm_dtRow("アレルギー有無1"))) = intAlrSyo _
            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無2"))) = intAlrSyo _
            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無3"))) = intAlrSyo _
            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無4"))) = intAlrSyo _
            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無5"))) = intAlrSyo _
            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無6"))) = intAlrSyo _
            Then

                prm_intAlrCnt = 0
                strShnEdaNo = ""

                strShnEdaNo = "M_食品.食品群 = {0} " & Environment.NewLine
                strShnEdaNo = strShnEdaNo & "AND M_食品.食品コード = {1} " & Environment.NewLine
                strShnEdaNo = strShnEdaNo & "AND M_食品.食品枝番 = '{2}' " & Environment.NewLine

                strShnEdaNo = String.Format(strShnEdaNo, prm_intShnGun, prm_intShnCode, Replace(prm_strShnEdaNo, "'", "''"))


                tsShnKS = pro_clsDb.fncGetTblData(e_data_kind.m_shnMst6, , strShnEdaNo)

                Try
                    For intRowCount = 0 To tsShnKS.Rows.Count - 1

                        tou_dr = tsShnKS.Rows(intRowCount)

                        'アレルギー食品
                        'アレルギー化含有食品
                        If IsDBNull(tou_dr("アレルギー項目コード")) = False Then
                            intAlrKbn = Integer.Parse(CStr(tou_dr("アレルギー項目コード")))
                            intAlrCod = Integer.Parse(CStr(tou_dr("アレルギー区分")))

                            '2011.10.03 ↓------------------------------------
                            If Integer.Parse(CStr(prm_dtRow("アレルギー項目コード1"))) = intAlrKbn _
                            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー項目コード2"))) = intAlrKbn _
                            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー項目コード3"))) = intAlrKbn _
                            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー項目コード4"))) = intAlrKbn _
                            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー項目コード5"))) = intAlrKbn _
                            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー項目コード6"))) = intAlrKbn _
                            Then
                                '2011.10.03 ↑------------------------------------
                                prm_intAlrKbnList(prm_intAlrCnt) = intAlrKbn
                                prm_intAlrCnt = prm_intAlrCnt + 1

                            End If

                        End If

                    Next

                Finally
                    If IsNothing(tsShnKS) = False Then tsShnKS.Dispose()
                End Try

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the buffered lines of one day from row 8: one row per ingredient or component line,
    ''' plus an extra row for each dish heading. Meal-time and diet/menu labels go in columns 1 and
    ''' 2 and are merged across the rows of their block. Every 40 rows a page break goes in and the
    ''' current labels are repeated.
    ''' </summary>
    Private Sub subOutputData()
        Dim intRowStart As Integer
        Dim intClmHyojiNum As Integer
        Dim intKon As Integer
        Dim intColSp As Integer
        Dim intClmkon As Integer
        Dim intClmSp As Integer
        Dim strSp As String
        Dim strSpKon As String
        Dim itm_dr As srtPrintInfo
        Dim intCntAlr As Integer
        Dim intWrkTp As Integer = 0

        Try

            ' 8 matches row_start_item_y2, the layout 2 start row.
            intRowStart = 8 '行
            intClmHyojiNum = 1
            intClmkon = 0
            intClmSp = 1
            ' Rows per printed block before a page break is placed.
            intKon = 40
            intWrkTp = 0
            intColSp = 0

            strSp = String.Empty
            strSpKon = String.Empty

            For Each itm_dr In pri_ListPrintInfo

                ' intClmHyojiNum counts written rows from 1, so the first break comes when it
                ' reaches 41, which is row 48 when writing starts at 8.
                If intClmHyojiNum > (intKon * intClmSp) Then
                    If intClmkon <> 0 Then
                        subMergeCells(c_list.col_start, intClmkon, c_list.col_date, intRowStart - 1)                '時間区分
                        ' Columns 2 to 3 are merged for the diet/menu label.
                        subMergeCells(c_list.col_week, intClmkon, 3, intRowStart - 1)                               '食種・献立表示
                    End If
                    ' Truncating intRowStart − 0.025 gives intRowStart − 1 (48 gives 47), and a
                    ' multiple of 40 lowers it by one more. A positive result places the page
                    ' break at intRowStart.
                    intWrkTp = pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, CDec(intRowStart - 0.025), 0)
                    If intRowStart Mod 40 = 0 Then intWrkTp = intWrkTp - 1
                    If intWrkTp > 0 Then subPageBreak(intRowStart)
                    ' The open labels are repeated at the top of the new block, which then becomes
                    ' the merge anchor.
                    subDataItemSet(c_list.col_date, intRowStart, strSp)
                    subDataItemSet(c_list.col_week, intRowStart, strSpKon)
                    intClmkon = intRowStart
                    intClmSp = intClmSp + 1
                End If

                ' A new meal time closes the previous block's merge and underlines its last row
                ' from column 1 to 55. It then writes the new labels.
                If itm_dr.blnTimeKbn Then
                    If intClmkon <> 0 And intRowStart > intClmkon Then
                        subMergeCells(c_list.col_date, intClmkon, c_list.col_date, intRowStart - 1)                 '時間区分
                        subMergeCells(c_list.col_week, intClmkon, 3, intRowStart - 1)                               '食種・献立表示
                        subSetLineBottom(c_list.col_date, 55, intRowStart - 1)
                    End If
                    subDataItemSet(c_list.col_date, intRowStart, itm_dr.strTimeNm)
                    subDataItemSet(c_list.col_week, intRowStart, itm_dr.strShokuSelNm)
                    strSp = itm_dr.strTimeNm
                    strSpKon = itm_dr.strShokuSelNm
                    intClmkon = intRowStart
                End If

                If itm_dr.blnKonFlg Then
                    ' The dish heading takes its own row. The column is fitted, and right borders
                    ' are drawn once the fncGetLenB length passes each threshold.
                    subDataItemSet(c_list.col_konnm_y2, intRowStart, itm_dr.strKonNm)

                    '列幅の自動調整
                    subSetColumnFit(c_list.col_konnm_y2, intRowStart)

                    '罫線の描画
                    intColSp = pro_clsCom.fncGetLenB(itm_dr.strKonNm)
                    If intColSp > pri_RyoNmDispLenMax_1 Then
                        subSetLineRight(c_list.col_konnm_y2, intRowStart, intRowStart)
                    End If
                    If intColSp > pri_RyoNmDispLenMax_2 Then
                        subSetLineRight(c_list.col_hitori_tni, intRowStart, intRowStart)
                    End If
                    If intColSp > pri_RyoNmDispLenMax_3 Then
                        subSetLineRight(c_list.col_hitori_g, intRowStart, intRowStart)
                    End If

                    intRowStart = intRowStart + 1
                    intClmHyojiNum = intClmHyojiNum + 1
                End If
                subDataItemSet(c_list.col_konnm_y2, intRowStart, itm_dr.strRyoNm)
                ' Amount and unit are joined as text, for example 1.5 followed by a space and the
                ' unit name.
                If itm_dr.blnHitoriFlg Then subDataItemSet(c_list.col_hitori_tni, intRowStart, itm_dr.dblHitoriBun & itm_dr.strHitoriTni)

                subDataItemSet(c_list.col_hitori_g, intRowStart, itm_dr.dblHitorig)
                ' Codes with no column (0) are skipped; codes above 50 would throw on the array
                ' index.
                For intCntAlr = 1 To itm_dr.intAlrCnt
                    If pri_row_alr_pos(itm_dr.intAlrNo(intCntAlr - 1)) > 0 Then
                        subDataItemSet(pri_row_alr_pos(itm_dr.intAlrNo(intCntAlr - 1)), intRowStart, pri_alr_Mongon)
                    End If
                Next

                intRowStart = intRowStart + 1
                intClmHyojiNum = intClmHyojiNum + 1

            Next
            ' Closes the last open block after the loop when it spans rows or a page break
            ' occurred.
            If intClmSp > 1 Or (intRowStart - 1 > intClmkon) Then
                subMergeCells(c_list.col_start, intClmkon, c_list.col_date, intRowStart - 1)                        '時間区分
                subMergeCells(c_list.col_week, intClmkon, 3, intRowStart - 1)                                       '食種・献立表示
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Layout 1 marking. For each of the six 有無 flags equal to 1, it writes pri_alr_Mongon at the
    ''' column mapped for the paired code, on row pro_intRowCnt − prm_offset. Codes with no column
    ''' are skipped. The outer test only avoids the loop when no flag is set.
    ''' </summary>
    Private Sub subSetAlrData(ByVal prm_dtRow As DataRow, Optional ByVal prm_offset As Integer = 1)

        Dim intAlrAri As Integer
        Dim intWk1st As Integer
        Dim intWk As Integer
        Dim strFlg As String
        Dim strCod As String
        Dim row_pos As Integer

        Try

            intAlrAri = 1
            intWk1st = 1

            If Integer.Parse(CStr(prm_dtRow("アレルギー有無1"))) = intAlrAri _
            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無2"))) = intAlrAri OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無3"))) = intAlrAri _
            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無4"))) = intAlrAri OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無5"))) = intAlrAri _
            OrElse Integer.Parse(CStr(prm_dtRow("アレルギー有無6"))) = intAlrAri _
            Then
                For intWk = 1 To 6
                    strFlg = String.Format("アレルギー有無{0}", intWk)
                    If intAlrAri = Integer.Parse(CStr(prm_dtRow(strFlg))) Then
                        strCod = String.Format("アレルギー項目コード{0}", intWk)
                        ' The code indexes pri_row_alr_pos directly, so it must lie between 0 and
                        ' 50.
                        row_pos = pri_row_alr_pos(CInt(prm_dtRow(strCod)))
                        If row_pos > 0 Then
                            subDataItemSet(row_pos, pro_intRowCnt - prm_offset, pri_alr_Mongon)
                        End If
                    End If
                Next
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' 改頁
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageFormat(ByVal prm_RowCnt As Long,
                              ByVal prm_RowMax As Integer)

        ' Grows the page by one copied row for each line beyond prm_RowMax. Example: 45 lines with
        ' a maximum of 40 calls subRowInsertCopied 5 times, using the row after fncGetRowStart and
        ' the one below it. At or under the maximum nothing is inserted.
        Dim lngCnt As Long

        Try

            If prm_RowCnt > prm_RowMax Then
                For lngCnt = (prm_RowMax + 1) To prm_RowCnt
                    subRowInsertCopied(1 + fncGetRowStart, 1 + fncGetRowStart + 1)
                Next

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)       '経路追加
            Throw                                                                                   '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, GetCurrentMethod().DeclaringType.ToString, GetCurrentMethod().Name)
        End Try

    End Sub

#End Region

#Region "SQL文生成関連"

    ''' <summary>
    ''' Forwards to pro_clsHPrintFunc.fncGetSqlWhere with the stored facility and date range, adding
    ''' only the table name and the passed number.
    ''' </summary>
    Private Function fncGetSqlWhere(ByVal prm_strTblNm As String, ByVal prm_intShKbn As Integer) As String

        Try
            Dim strWhere As String = ""

            strWhere = pro_clsHPrintFunc.fncGetSqlWhere(prm_strTblNm, pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, prm_intShKbn)

            Return strWhere

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

#End Region


    Private Function fncGetKojinKondateData(ByVal prm_intShisetuNo As Integer,
                                            ByVal prm_intKojinCode As Integer,
                                            ByVal prm_strDateS As String,
                                            ByVal prm_strDateE As String) As DataTable

        ' Returns one person's menu rows for the date range. A condition on facility, 献立日 range
        ' and personal code goes into the p_Print137 query. Its ORDER clause is then replaced so
        ' rows arrive by date, meal time, dish number and display order, the order both layouts
        ' break on.
        Dim strWhere As String = String.Empty
        Dim strSqlString As String

        Dim dbSql_Mst_Pri As clsDbSqlPri
        Dim dt_Sub As New DataTable

        Try
            strWhere = String.Format("KR.施設番号 = {0} ", prm_intShisetuNo.ToString)
            ' BETWEEN on the text dates is inclusive at both ends; quotes are doubled first.
            strWhere &= String.Format(" AND KR.献立日 BETWEEN '{0}' AND '{1}' ", Replace(prm_strDateS, "'", "''"), Replace(prm_strDateE, "'", "''"))
            strWhere &= String.Format(" AND WK.個人コード = {0} ", prm_intKojinCode.ToString)

            dbSql_Mst_Pri = New clsDbSqlPri
            strSqlString = dbSql_Mst_Pri.fncGetSqlString(e_data_kind.p_Print137, , strWhere)
            Dim intSP As Integer
            Dim strSql As String
            ' The generated text must contain ORDER; otherwise IndexOf gives −1 and Substring
            ' throws. The character just before ORDER is dropped along with the old clause.
            intSP = strSqlString.IndexOf("ORDER")
            strSql = strSqlString.Substring(0, intSP - 1)
            strSql &= "ORDER BY WK.献立日, WK.時間区分, KR.料理番号, KS.料理内表示番号"

            dt_Sub = pro_clsDb.fncGetQueryData(strSql)

            Return dt_Sub

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    Private Sub subGetTouRoomNm(ByVal prm_UserId As Integer, ByRef prm_TouNm As String, ByRef prm_RoomNm As String)

        ' Reads the person's record for today with the stored tou and room filters and copies the
        ' tou and room names. With several rows the last one wins; with none, the ByRef values
        ' stay as passed.
        Dim dt_kojin As DataTable
        Dim dr_kojin As DataRow
        Dim intRow As Integer

        Try

            dt_kojin = pro_clsCom.fncGetKojinDt(pro_srtCdtn.srtShisetsu.intNo,
                                                Date.Today.ToString("yyyyMMdd"), False, True, True, -1, prm_UserId,
                                                String.Empty, String.Empty, pro_srtCdtn.intTouNo, pro_srtCdtn.intRoomNo,
                                                0, 0, 1)
            For intRow = 0 To dt_kojin.Rows.Count - 1
                dr_kojin = dt_kojin.Rows(intRow)
                prm_TouNm = dr_kojin("棟名")
                prm_RoomNm = dr_kojin("部屋名")

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub


    ''' <summary>
    ''' For each of the six name columns on the given row, searches pri_row_alr_pos_nm for an equal
    ''' name. On a hit, it marks the column mapped for that slot's paired code on row pro_intRowCnt.
    ''' An empty name stops the search for that slot.
    ''' </summary>
    Private Sub subGetAlr(ByVal prm_dt As DataTable, ByVal prm_row As Integer)

        Dim intWk As Integer
        Dim strAlrNm As String
        Dim strAlrCod As String
        Dim intWk1 As Integer

        Try

            For intWk = 1 To 6
                strAlrNm = String.Format("アレルギー項目名{0}", intWk)
                strAlrCod = String.Format("アレルギー項目コード{0}", intWk)

                For intWk1 = 1 To pri_row_alr_pos_nm.Length - 1
                    If "" = prm_dt.Rows(prm_row)(strAlrNm) Then Exit For
                    If prm_dt.Rows(prm_row)(strAlrNm) = pri_row_alr_pos_nm(intWk1) Then
                        subDataItemSet(pri_row_alr_pos(prm_dt.Rows(prm_row)(strAlrCod)), pro_intRowCnt, pri_alr_Mongon)
                        Exit For
                    End If
                Next

            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' 食種・献立表示
    ''' </summary>
    ''' <param name="prm_dtRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function subGetShokusyuSelMenu(ByVal prm_dtRow As DataRow) As String
        ' Builds "diet short name/branch name"; for branch 0 the part after the slash is 基本. Each
        ' call queries the diet table once through fncGetShokushuNm.
        Dim strSyokusyuSelMenu As String = String.Empty

        Try
            strSyokusyuSelMenu = String.Format("{0}/{1}", fncGetShokushuNm(prm_dtRow("食種区分")),
                                               fncGetKonEdaNm(prm_dtRow("献立枝番")))
            Return strSyokusyuSelMenu

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Returns the 食種略称 of the first matching row, or an empty string when there is none. It uses
    ''' its own clsDbMain rather than pro_clsDb.
    ''' </summary>
    Private Function fncGetShokushuNm(ByVal prm_intShokushuNo As Integer) As String
        Dim dbMain As clsDbMain
        Dim dt_shokusyu As DataTable
        Dim strSyokusyu As String
        Dim strWhere As String

        Try
            dbMain = New clsDbMain
            strSyokusyu = ""

            strWhere = "食種区分 = {0} "

            strWhere = String.Format(strWhere, prm_intShokushuNo)

            dt_shokusyu = dbMain.fncGetTblData(e_data_kind.m_shokusyu, , strWhere)

            Try
                If dt_shokusyu.Rows.Count > 0 Then
                    strSyokusyu = dt_shokusyu.Rows(0)("食種略称").ToString      '食種略称
                End If

            Finally
                If dt_shokusyu IsNot Nothing Then dt_shokusyu.Dispose()
            End Try

            Return strSyokusyu

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Branches 0 to 4 have names. Any other value gives an empty string, so the label ends in a
    ''' bare slash.
    ''' </summary>
    Private Function fncGetKonEdaNm(ByVal prm_intKonEdaNo As Integer) As String
        Dim strKonEdaNm As String = String.Empty

        Try
            Select Case prm_intKonEdaNo
                Case 0
                    strKonEdaNm = "基本"
                Case 1
                    strKonEdaNm = "選択1"
                Case 2
                    strKonEdaNm = "選択2"
                Case 3
                    strKonEdaNm = "選択3"
                Case 4
                    strKonEdaNm = "選択4"
            End Select
            Return strKonEdaNm

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    Private Function subSetSqlString(ByVal strDt As String, _
                                    ByVal intTarget As Integer) As String
        ' Builds the full person query for a given date, using intTarget as the tou filter and
        ' passing 0 for room, allergen and person. It then swaps the ORDER clause for facility,
        ' tou, room, diet and change date, under the same ORDER rule as fncGetKojinKondateData.
        Dim strSQLwhere As String = String.Empty
        Dim strSqlString As String


        Try
            strSQLwhere = Me.fncGetSqlWhere(Me.pro_srtCdtn.srtShisetsu.intNo, _
                                            strDt, _
                                            False, _
                                            True, _
                                            intTarget, _
                                            0, _
                                            0, _
                                            0, _
                                            True)

            Dim dbKojin As clsDbSqlKojin = New clsDbSqlKojin()
            strSqlString = dbKojin.fncGetSqlString(e_data_kind.j_kjn25, , strSQLwhere)
            Dim intSP As Integer
            Dim strSql As String
            intSP = strSqlString.IndexOf("ORDER")
            strSql = strSqlString.Substring(0, intSP - 1)
            strSql &= "ORDER BY JJ.施設番号, JR.棟番号, JR.部屋番号, JR.食種区分, JR.変更日"

            Return strSql


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' 【時間区分】時間区分データの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function subGetTimeKbn(ByVal intTarget As Integer) As String
        ' Returns the 時間区分略称 for a time code: the last row's value if several match, or an empty
        ' string when none do. The Using block disposes the table.
        Dim strWhere, strRet As String
        Dim intRow As Integer

        Try
            strWhere = String.Empty
            strRet = String.Empty

            strWhere = String.Format("時間区分 = {0}", intTarget)

            Using tsTimeKbn As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_timekbn, , strWhere)
                For intRow = 0 To tsTimeKbn.Rows.Count - 1
                    strRet = tsTimeKbn.Rows(intRow)("時間区分略称")
                Next
            End Using

            Return strRet

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)      '経路追加
            Throw                                                                                                                               '上位に通知
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function


End Class
