' Prints master-data listings through the VBReport7 library by overriding the hooks of
' clsBasePrint, with one branch per print number held in pro_printNo. fncOvrInitBefore picks the
' data kind and the column-name array, subOvrHeadItemSet fills the page layout in pri_srtList and
' writes the title, print date and column headers, and fncOvrGetDataTable builds a filter and
' loads the rows. subOvrDataSet then writes those rows to sheet cells and runs extra queries of
' its own for the system, standard-value, building/room, food-composition and facility reports.
' subSetCondition must run before any print that reads the year or facility number, because
' subSetDataInfo and the filters read pri_srtCdtn. In most branches a row goes to row_start_item
' plus the inherited counter pro_intRowCnt, and a new page starts when that counter reaches the
' page's row limit.
Imports AdvanceSoftware.VBReport7


''' <summary>
''' The pro_ members and the subDataItemSet, subNewPage and fncPrgrsBarCountUp helpers used without
''' qualification come from clsBasePrint. This class overrides its hooks and keeps per-print state
''' in the pri_ fields, so one instance carries its choices from one hook to the next within a
''' print.
''' </summary>
Public Class clsHPrintMasList
    Inherits clsBasePrint

    '印刷種類（マスタ）
    '---mas001.frm クリア　フィルター
    Private pri_datakind As clsEnum.e_data_kind
    ''' <summary>
    ''' Column names for the current print, set by subSetDataInfo. The same strings are used as
    ''' header text and as DataRow column keys in subOvrDataSet, so each entry must match a column
    ''' of the loaded table. The building and food-composition branches replace it partway through
    ''' with their second-sheet columns. The per-facility meal-count print fills it by category
    ''' number and leaves the unused slots as Nothing.
    ''' </summary>
    Private pri_strColumn() As String
    '---mas005.frm(メッセージ表示)
    Private Const pri_GyunyuTrue_Mongon As String = "献立プラン／献立原案で牛乳を標準で付ける"
    Private Const pri_GyunyuFalse_Mongon As String = "献立プラン／献立原案で牛乳を標準で付けない"
    Private Const pri_SizuA4_Mongon As String = "A4"
    Private Const pri_SizuA3_Mongon As String = "A3"
    Private Const pri_SizuB4_Mongon As String = "B4"
    Private Const pri_NetuTrue_Mongon As String = "熱損耗を加味する"
    Private Const pri_NetuFalse_Mongon As String = "熱損耗を加味しない"
    Private pri_strWhere As String = ""
    '---mas026.frm
    Private Const pri_G_Mongon As String = "ｇ"
    Private Const pri_PFC_Mongon As String = "％"
    '---mas021.frm(メッセージ表示)
    Private Const pri_Kanzan_shokuin_Mongon As String = "職員の換算率を使用"
    Private Const pri_Kanzan_gakunen_Mongon As String = "各学年の換算率を使用"
    ''' <summary>
    ''' Mark written into a cell when a flag column is true or equals 1. In most branches a false
    ''' flag gets an empty string or no write at all.
    ''' </summary>
    Private Const pri_ON_Mongon As String = "レ"
    Private Const pri_BunruiHeader As String = "分類項目名"

    '---mas011.frm(メッセージ表示)
    Private Const pri_Sys_Allergy_Mongon_Yes As String = "印字する"
    Private Const pri_Sys_Allergy_Mongon_No As String = "印字しない"
    Private Const pri_UserKanri_Mongon_user As String = "ユーザー"
    Private Const pri_UserKanri_Mongon_sys As String = "システム"

    Private Const pri_Keigen_Tax As String = "※軽減税率対象"

    '---施設情報一覧表
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' Page geometry for the current print: header row, first data row, rows per page, row_del and
    ''' rightmost column. subSetDataList fills it, and the facility-info branch overwrites it with
    ''' the second-sheet layout.
    ''' </summary>
    Private pri_srtList As srtList
    '---施設情報一覧表

    'パラメータに対する名称設定
    '発注日設定
    Private pri_hatyu_settei_lst() As String = {" ", "朝食", "朝食～昼食", "全時間の献立"}
    ''' <summary>
    ''' These label arrays are indexed directly by stored integer settings when the facility list is
    ''' built, so a stored value past the last index raises an exception there. For example, 納品日指定 3
    ''' selects "３日前", and index 0 is a blank entry in the arrays that start with " ".
    ''' </summary>
    Private pri_hatyu_settei_day() As String = {" ", "１日前", "２日前", "３日前", "４日前", "５日前", "６日前", "７日前"}
    '個人主食加味
    Private pri_hatyu_kojin_kami() As String = {"加味しない", "加味する"}
    '食数基準
    Private pri_kijun_syokusuu() As String = {"食種毎", "料理毎"}
    '調理日設定
    Private pri_thoribi_set() As String = {" ", "１日前", "２日前", "３日前", "４日前", "５日前"}
    '調理日設定有無
    Private pri_thoribi_set_umu() As String = {"未設定", "設定済"}

    '調理日設定有無に対するデータビュー
    Private pri_dv_thoribi As DataView

    '施設情報構造体
    Private Structure strSisetuInfoItem
        ''' <summary>
        ''' Most settings are held twice, as the stored index or code and as the label resolved for
        ''' printing. The first-sheet loop writes 表示順 and the string fields, and the second sheet
        ''' uses intSisetuNo and strSisetuName.
        ''' </summary>
        Dim intSisetuNo As Integer '施設番号
        Dim strSisetuName As String '施設名
        Dim strSisetuRyakuName As String '施設略称
        Dim strSisetuchouName As String '施設長名
        Dim intHyoujijun As Integer '表示順
        Dim strKihonKonYosan As String '基本献立（予算）
        Dim intHacchuGroupNo As Integer '発注グループ番号
        Dim strSisetuMatome As String '施設名
        Dim intNouhinbiHaniSettei As Integer '納品日範囲設定index
        Dim strKondateTime As String '献立表示時間String
        Dim intNouhinbiShitei As Integer '納品日指定index
        Dim strNouhinbi As String '納品日指定String
        Dim intKojinShushoku As Integer '個人主食加味index
        Dim strKojinShushoku As String '個人主食加味String
        Dim intKijunShokusuu As Integer '基準食数index
        Dim strKijunShokusuu As String '基準食数String
        Dim blnChoriDateInitSet As Boolean '調理日初期設定フラグTrue=設定済、False=未設定
        Dim strChoriDateInitSet As String '調理日初期設定文字（設定済、未設定）
        Dim intZaikoShimebi As Integer '在庫締日
        Dim strZaikoShimebi As String '在庫締日的中日
        Dim intShnKouseiGroupCd As Integer '食品構成グループコード
        Dim strShnKouseiGroup As String '食品構成グループ名
    End Structure

    ''' <summary>
    ''' Hands the form to clsBasePrint and sets no state here. Print conditions arrive later through
    ''' subSetCondition.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    '処理開始時パラメータによる情報の取り込み処理
    Public Sub subSetCondition(ByVal strYear As String, ByVal intSisetu As Integer, ByVal strSisetuNm As String)

        ' Stores year, facility number and facility name in pri_srtCdtn. The holiday filter reads
        ' the year, and the standard-value and meal-count prints read the facility number and
        ' name. For p_hSisetuChouriShokusuuList this must happen before fncOvrInitBefore, because
        ' subSetDataInfo queries by the facility number.
        pri_srtCdtn.strYear = strYear
        pri_srtCdtn.intSisetu = intSisetu
        pri_srtCdtn.strSisetuNm = strSisetuNm

    End Sub

    ''' <summary>
    ''' The numbers in these layout enums mirror those that subSetDataList stores in pri_srtList or
    ''' that subOvrDataSet writes as literals. For example, c_list_gyousha gives first data row 6,
    ''' 40 rows per page and 18 columns, exactly as the p_hGyousha branch sets them.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1
        row_start_item = 5
        row_max = 60
        row_del = 60
        col2_max = 2
        col3_max = 3
        col4_max = 4
    End Enum

    ''' <summary>
    ''' col_start_l and col_start_r match the two values, 1 and 6, that intLeftRight takes in
    ''' subOutputChouriKeitaiList when the list is printed in two halves.
    ''' </summary>
    Private Enum c_list_ChouriKeitaiList
        row_start_header = 1
        row_start_item = 5
        row_max = 60
        row_del = 60
        col_max = 9
        col_start_l = 1
        col_start_r = 6
    End Enum

    ''' <summary>
    ''' row_max 62 matches the literal 62 that triggers a new Sheet2 page in the room loop. Room
    ''' rows start at row 5.
    ''' </summary>
    Private Enum c_list_HeyaList
        row_start_header = 1
        row_start_item = 5
        row_max = 62
        row_del = 62
        col_max = 2
        row_tou_name = 2
    End Enum

    Private Enum c_list_ShuuhouBun
        row_start_header = 1
        row_start_item = 6
        row_max = 60
        row_del = 60
        col_max = 6
    End Enum

    Private Enum c_list_ShnKsiMst
        row_start_header = 1
        row_start_shnkousegrp = 2
        row_start_item = 5
        row_max = 62
        row_del = 62
        col_max = 3

        col_start_shnkousegrp = 1
    End Enum

    Private Enum c_list_ShnKsi
        row_start_header = 1
        row_start_item = 6
        row_max = 60
        row_del = 60
        col_max = 2
    End Enum

    '施設情報一覧表用
    Private Structure srtList
        Dim row_start_header As Integer
        Dim row_start_item As Integer
        Dim row_max As Integer
        Dim row_del As Integer
        Dim col_max As Integer
        Dim row_tou_name As Integer
    End Structure

    Private Enum c_list_gyousha
        row_start_header = 1
        row_start_item = 6
        row_max = 40
        row_del = 40
        col_max = 18
    End Enum

    Private Enum c_list_sisetu
        row_start_header = 1
        row_haba = 6
        row_start_item = 6
        col_no = 1
        col_sisetu = 2
        col_ryaku = 3
        col_kubun = 4
        col_chou = 5
        col_kijun = 6
        col_start_gakunen = 8
        col_shokuin = 14
        col_max = 14
    End Enum
    ''' <summary>
    ''' The rows here match the fixed positions used by the standard-value branch: facility name on
    ''' row 2, food-type names on row 4, per-person amount on row 5, P/F/C on rows 6 to 8 and
    ''' nutrients from row 9. max_shokusyu 7 and col_haba 2 match seven food types per page, two
    ''' columns each, starting at column 2.
    ''' </summary>
    Private Enum c_list_kijun
        row_start_header = 1
        row_sisetsu = 2
        row_shokusyu = 4
        row_hitori = 5
        row_p = 6
        row_f = 7
        row_c = 8
        row_start_item = 9
        row_max = 62
        row_del = 62
        col_sisetsu = 1
        col_name = 1
        col_start_suu = 2
        col_start_tani = 3
        col_haba = 2
        col_max = 15
        max_shokusyu = 7
    End Enum

    Private Enum c_list_SisetuChouriShokusuuList
        row_start_header = 1
        row_sisetsu = 2
        row_start_item = 5
        row_max = 62
        col_max = 8
        col_start = 1
        col_sisetsu = 1
        col_no = 5
    End Enum

    ''' <summary>
    ''' These positions match the second-sheet cells of the facility-info print. Food types run from
    ''' row 6 over columns 1 to 3, time slots from row 6 over columns 6 to 8, the budget total sits
    ''' at column 8 row 13, and resident categories start at row 18 in column 6.
    ''' </summary>
    Private Enum c_list_SisetuInfo
        row_start_header = 1
        row_start_item = 7
        row_max = 50
        row_del = 50
        col_max = 8
        row_sisetu_name = 2
        col_sisetu_name = 1
        row_start_shokusyu = 6
        col_start_shokusyu = 1
        col_max_shokusyu = 3
        row_start_time = 6
        col_start_time = 6
        col_max_time = 3
        row_total_yosan = 13
        col_total_yosan = 8
        row_start_nyuusyo = 18
        col_start_nyuusyo = 6
        col_max_nyuusyo = 3
    End Enum

    Private Enum c_list_SisetuInfoList
        row_start_header = 1
        row_start_item = 7
        row_max = 10
        row_del = 10
        col_max = 13
    End Enum

    Private Enum c_list_TouList
        row_start_header = 1
        row_start_item = 5
        row_max = 10
        row_del = 10
        col_max = 2
    End Enum

    Private Enum c_list_system
        row_start_header = 1
        col_max = 54
    End Enum

    Private Enum c_list_UserKanriList
        row_start_header = 1
        row_start_item = 6
        row_max = 63
        row_del = 63
        col_max = 8
    End Enum

    ''' <summary>
    ''' Returns True once subSetDataInfo has set the data kind and columns. Any failure is rethrown
    ''' rather than reported as False.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            subSetDataInfo()
            Return True

        Catch ex As ThrowException

            ' An error already wrapped as ThrowException gets this method's type and name appended
            ' through subAddKeiro and is rethrown. Any other exception is wrapped in a new
            ' ThrowException carrying the same location. Callers therefore always receive one
            ' exception type that records the call path, and every method in this class follows
            ' the same pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' Chooses the data kind for fncOvrGetDataTable and the column list for subOvrHeadItemSet and
    ''' subOvrDataSet. Prints not listed in the Select leave both fields unchanged. The system,
    ''' facility, standard-value and cooking-form prints set no column list because their branches
    ''' write fixed cells.
    ''' </summary>
    Private Sub subSetDataInfo()
        'データ種類と列項目の設定

        Try

            Select Case pro_printNo

                Case clsEnum.e_gmn_prt_no.p_hSystemList
                    pri_datakind = clsEnum.e_data_kind.m_system

                Case clsEnum.e_gmn_prt_no.p_hSisetuInfo
                    pri_datakind = clsEnum.e_data_kind.m_sisetsu

                Case clsEnum.e_gmn_prt_no.p_hKijunchi
                    pri_datakind = clsEnum.e_data_kind.m_kijunchi

                Case clsEnum.e_gmn_prt_no.p_hGyousha
                    pri_datakind = clsEnum.e_data_kind.m_gyousha
                    ' 18 names match col_max 18 for this print. The weekday and holiday entries
                    ' are boolean columns that print as marks.
                    pri_strColumn = New String() {"業者コード", "業者名", "業者略称", _
                                                  "月", "火", "水", "木", "金", "土", "日", "休", _
                                                  "電話番号", "FAX番号", "郵便番号", "住所", _
                                                  "担当者名", "メールアドレス", "備考"}

                Case clsEnum.e_gmn_prt_no.p_hSanchi
                    pri_datakind = clsEnum.e_data_kind.m_sanchi
                    pri_strColumn = New String() {"産地コード", "産地名", "産地略称"}

                Case clsEnum.e_gmn_prt_no.p_hKirikata
                    pri_datakind = clsEnum.e_data_kind.m_kirikata
                    pri_strColumn = New String() {"切り方コード", "切り方名"}

                Case clsEnum.e_gmn_prt_no.p_hAllergy
                    pri_datakind = clsEnum.e_data_kind.m_arlkmk
                    ' 表示フラグ prints as a mark, and subOvrHeadItemSet later overwrites its header
                    ' cell with "表示".
                    pri_strColumn = New String() {"アレルギー項目コード", "アレルギー項目名", "表示フラグ"}

                Case clsEnum.e_gmn_prt_no.p_KozukeTani
                    pri_datakind = clsEnum.e_data_kind.m_kozuke
                    pri_strColumn = New String() {"個付単位コード", "個付単位名"}

                Case clsEnum.e_gmn_prt_no.p_hShokuhinGun
                    pri_datakind = clsEnum.e_data_kind.m_shokuhingun
                    pri_strColumn = New String() {"食品群", "食品群名"}

                Case clsEnum.e_gmn_prt_no.p_hHoliday
                    pri_datakind = clsEnum.e_data_kind.m_holiday
                    ' 休日開始年月日 is stored as digits and is split into a slash-separated date in
                    ' subOvrDataSet.
                    pri_strColumn = New String() {"休日コード", "休日名", "休日開始年月日"}

                Case clsEnum.e_gmn_prt_no.p_hShnKouseiMst
                    pri_datakind = clsEnum.e_data_kind.m_shnksi_grp
                    pri_strColumn = New String() {"食品構成グループコード", "食品構成グループ名"}

                Case clsEnum.e_gmn_prt_no.p_hShokusyuList
                    pri_strColumn = New String() {"食種区分", "食種名", "食種略称", "治療食"}
                    pri_datakind = clsEnum.e_data_kind.m_shokusyu

                Case clsEnum.e_gmn_prt_no.p_hNyushosyaKbnList
                    pri_strColumn = New String() {"入所者区分", "入所者区分名", "入所者区分略称", "職員フラグ"}
                    pri_datakind = clsEnum.e_data_kind.m_nyusyosya

                Case clsEnum.e_gmn_prt_no.p_hThouriKeijouList
                    pri_strColumn = New String() {"調理形状番号", "調理形状名", "調理形状略称"}
                    pri_datakind = clsEnum.e_data_kind.m_chokei

                Case clsEnum.e_gmn_prt_no.p_hSippeiList
                    pri_strColumn = New String() {"疾病番号", "疾病名"}
                    pri_datakind = clsEnum.e_data_kind.m_sippei

                Case clsEnum.e_gmn_prt_no.p_hTokkiJikouList
                    pri_strColumn = New String() {"特記事項番号", "特記事項名"}
                    pri_datakind = clsEnum.e_data_kind.m_tokki

                Case clsEnum.e_gmn_prt_no.p_hUserKanriList
                    ' Seven data columns are printed after a running number, which is why the
                    ' layout for this print uses col_max 8.
                    pri_strColumn = New String() {"ユーザー名", "施設番号", "施設略称", "管理者レベル", _
                                                  "食品登録", "料理登録", "ユーティリティ登録"}
                    pri_datakind = clsEnum.e_data_kind.m_user2

                Case clsEnum.e_gmn_prt_no.p_hTouHeyaList
                    pri_strColumn = New String() {"棟番号", "名称"}
                    pri_datakind = clsEnum.e_data_kind.m_byoutou

                Case clsEnum.e_gmn_prt_no.p_hChouriKeitaiList
                    pri_datakind = clsEnum.e_data_kind.m_chouri

                Case clsEnum.e_gmn_prt_no.p_hSisetuChouriShokusuuList
                    ' Column names for this print are the facility's resident-category names, read
                    ' from the facility-resident table with the facility number from
                    ' subSetCondition.
                    pri_datakind = clsEnum.e_data_kind.p_Print147

                    '施設入所者区分名を列見出しに設定
                    Dim dtNyusyo As DataTable = pro_clsDb.fncGetTblData( _
                    clsEnum.e_data_kind.m_sisetu_nyuusyosya, "", "施設番号=" & pri_srtCdtn.intSisetu)

                    Try
                        ' ReDim (5) gives slots 0 to 5, so each 入所者区分 value is used directly as
                        ' the slot number. If categories 1, 2 and 4 exist, slots 3 and 5 stay
                        ' Nothing and subOutputSisetuChouriShokusuuList skips them. A category
                        ' outside 0 to 5 raises an index error, which the outer Catch wraps.
                        ReDim pri_strColumn(5)
                        Dim i As Integer
                        For i = 0 To dtNyusyo.Rows.Count - 1
                            pri_strColumn(CInt(dtNyusyo.Rows(i)("入所者区分"))) = CStr(dtNyusyo.Rows(i)("入所者区分名"))
                        Next
                    Finally
                        ' Runs in Finally so the table is disposed even when a category number is
                        ' out of range.
                        If Not dtNyusyo Is Nothing Then
                            dtNyusyo.Dispose()
                        End If
                    End Try

            End Select

        Catch ex As ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Sets only the fields named in each branch, so any other field keeps whatever pri_srtList
    ''' already held. p_hSisetuChouriShokusuuList, for example, leaves row_del unchanged.
    ''' subOvrHeadItemSet calls this before any header is written.
    ''' </summary>
    Private Sub subSetDataList()
        'ページフォーマット設定

        Try

            Select Case pro_printNo

                Case clsEnum.e_gmn_prt_no.p_hSystemList
                    pri_srtList.row_start_header = 1
                    pri_srtList.col_max = 54

                ' Only the header row and rightmost column are set, which is all that
                ' subOvrHeadItemSet needs for the title and date.
                Case clsEnum.e_gmn_prt_no.p_SchoolInfo
                    pri_srtList.row_start_header = 1
                    pri_srtList.col_max = 14
                Case clsEnum.e_gmn_prt_no.p_hKijunchi
                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 9
                    pri_srtList.row_max = 62
                    pri_srtList.row_del = 62
                    pri_srtList.col_max = 15

                Case clsEnum.e_gmn_prt_no.p_hGyousha
                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 6
                    pri_srtList.row_max = 40
                    pri_srtList.row_del = 40
                    pri_srtList.col_max = 18

                Case clsEnum.e_gmn_prt_no.p_ShuuhouBunList
                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 6
                    pri_srtList.row_max = 60
                    pri_srtList.row_del = 60
                    pri_srtList.col_max = 6

                Case clsEnum.e_gmn_prt_no.p_hShnKouseiMst
                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 5
                    pri_srtList.row_max = 62
                    pri_srtList.row_del = 62
                    pri_srtList.col_max = 3

                ' Shared layout for the short code/name lists: data from row 5 and 60 rows per
                ' page, so the first page fills rows 5 to 64. Only col_max differs between these
                ' lists.
                Case clsEnum.e_gmn_prt_no.p_hSanchi, _
                    clsEnum.e_gmn_prt_no.p_hKirikata, _
                    clsEnum.e_gmn_prt_no.p_hAllergy, _
                    clsEnum.e_gmn_prt_no.p_KozukeTani, _
                    clsEnum.e_gmn_prt_no.p_hShokuhinGun, _
                    clsEnum.e_gmn_prt_no.p_hHoliday, _
                    clsEnum.e_gmn_prt_no.p_KisoShnList, _
                    clsEnum.e_gmn_prt_no.p_ShouBunrui, _
                    clsEnum.e_gmn_prt_no.p_ShiharaiBunrui, _
                    clsEnum.e_gmn_prt_no.p_hSippeiList, _
                    clsEnum.e_gmn_prt_no.p_hTokkiJikouList, _
                    clsEnum.e_gmn_prt_no.p_hThouriKeijouList, _
                    clsEnum.e_gmn_prt_no.p_hShokusyuList, _
                    clsEnum.e_gmn_prt_no.p_hNyushosyaKbnList

                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 5
                    pri_srtList.row_max = 60
                    pri_srtList.row_del = 60


                    'データ項目数が1の場合
                    If pro_printNo = clsEnum.e_gmn_prt_no.p_hKirikata _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_KozukeTani _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_hShokuhinGun _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_KisoShnList _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_ShouBunrui _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_ShiharaiBunrui _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_hSippeiList _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_hTokkiJikouList Then

                        ' col_max equals the number of entries in pri_strColumn for each print, so
                        ' the print date lands over the last column. The Japanese comments count
                        ' the items after the code column; for example, 切り方 has a code and a name,
                        ' which gives 2.
                        pri_srtList.col_max = 2

                        'データ項目数が2の場合
                    ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_hSanchi _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_hAllergy _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_hHoliday _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_hThouriKeijouList Then

                        pri_srtList.col_max = 3

                    ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_hShokusyuList _
                        Or pro_printNo = clsEnum.e_gmn_prt_no.p_hNyushosyaKbnList Then

                        pri_srtList.col_max = 4
                    End If

                Case clsEnum.e_gmn_prt_no.p_hUserKanriList

                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 6
                    pri_srtList.row_max = 63
                    pri_srtList.row_del = 63
                    pri_srtList.col_max = 8

                Case clsEnum.e_gmn_prt_no.p_hTouHeyaList

                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 5
                    pri_srtList.row_max = 10
                    pri_srtList.row_del = 10
                    pri_srtList.col_max = 2

                Case clsEnum.e_gmn_prt_no.p_hSisetuInfo

                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 7
                    pri_srtList.row_max = 10
                    pri_srtList.row_del = 10
                    pri_srtList.col_max = 13

                Case clsEnum.e_gmn_prt_no.p_hChouriKeitaiList

                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 5
                    pri_srtList.row_max = 60
                    pri_srtList.row_del = 60
                    pri_srtList.col_max = 9

                ' row_del is not set for this print, and subOutputSisetuChouriShokusuuList pages
                ' by row_max only.
                Case clsEnum.e_gmn_prt_no.p_hSisetuChouriShokusuuList

                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 5
                    pri_srtList.row_max = 62
                    pri_srtList.col_max = 8

            End Select

        Catch ex As ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Calls subSetDataList before writing anything, so pri_srtList is ready both here and later in
    ''' subOvrDataSet. The title goes to column 1 on the header row. The print date goes to the
    ''' rightmost column one row lower, for example column 18, row 2 for the supplier list.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try



            'フォーマット情報を設定する
            subSetDataList()

            Dim row As Integer
            Dim col As Integer

            '行見出し設定
            row = pri_srtList.row_start_header
            subHeadItemSetTitle(1, row)

            row = pri_srtList.row_start_header + 1
            col = pri_srtList.col_max
            subHeadItemSetPrintDate(col, row)

            Select Case pro_printNo

                Case clsEnum.e_gmn_prt_no.p_KozukeTani, _
                     clsEnum.e_gmn_prt_no.p_ShouBunrui, _
                     clsEnum.e_gmn_prt_no.p_ShiharaiBunrui, _
                     clsEnum.e_gmn_prt_no.p_hAllergy, _
                     clsEnum.e_gmn_prt_no.p_hKirikata, _
                     clsEnum.e_gmn_prt_no.p_hSanchi, _
                     clsEnum.e_gmn_prt_no.p_hShokuhinGun, _
                     clsEnum.e_gmn_prt_no.p_hShokusyuList, _
                     clsEnum.e_gmn_prt_no.p_hNyushosyaKbnList, _
                     clsEnum.e_gmn_prt_no.p_hThouriKeijouList, _
                     clsEnum.e_gmn_prt_no.p_hSippeiList, _
                     clsEnum.e_gmn_prt_no.p_hTokkiJikouList
                    Dim vntItem As Integer
                    ' Headers go on row 4 (header row plus 3), starting from array index 1 at
                    ' column 2, so entry 0 is not written by this loop. For 産地, 産地名 goes to column
                    ' 2 and 産地略称 to column 3. The holiday list is not in this Case, so its column
                    ' names are not written here.
                    row = pri_srtList.row_start_header + 3
                    '項目名出力ループ
                    For vntItem = 1 To pri_strColumn.Length - 1
                        subHeadItemSetItem(vntItem + 1, row, pri_strColumn(vntItem).ToString, False)
                    Next

            End Select

            ' For the holiday list, the year from subSetCondition followed by 年度 is written at
            ' column 1, row 2.
            If pro_printNo = clsEnum.e_gmn_prt_no.p_hHoliday Then
                col = 1
                row = pri_srtList.row_start_header + 1
                Dim strStr As String
                strStr = pri_srtCdtn.strYear & "年度"
                subHeadItemSetItem(col, row, strStr, False)

            ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_hAllergy Then
                ' Runs after the header loop, replacing the "表示フラグ" text written in column 3 with
                ' "表示".
                row = pri_srtList.row_start_header + 3
                col = 3
                subHeadItemSetItem(col, row, "表示", False)

            End If

        Catch ex As ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Only the allergy list changes column widths: column 2 becomes 35 and column 3 becomes 15.
    ''' Every other print keeps the widths it already has.
    ''' </summary>
    Protected Overrides Sub subOvrPageFormat()


        Try
            'ページフォーマット設定

            Select Case pro_printNo

                Case clsEnum.e_gmn_prt_no.p_hAllergy
                    subSetColumnWidth(2, 35)
                    subSetColumnWidth(3, 15)

            End Select


        Catch ex As ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a filter for five prints and loads rows of the data kind chosen by subSetDataInfo.
    ''' Every other print passes strWhere as it was initialised.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            Dim strWhere As String = ""
            If pro_printNo = clsEnum.e_gmn_prt_no.p_hHoliday Then
                ' Val turns the stored year string into a number, so a year that does not start
                ' with digits filters on 休日年度=0.
                strWhere = "休日年度=" & Val(pri_srtCdtn.strYear)
            ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_hUserKanriList Then
                ' The facility-number column is qualified with M_施設, and only facilities numbered
                ' above 0 are selected.
                strWhere = " M_施設.施設番号 > 0 "
            ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_hTouHeyaList Then
                ' Selects only building rows (部屋番号 0). Rooms, which have 部屋番号 above 0, are read
                ' per building in subOvrDataSet.
                strWhere = " 部屋番号 = 0 "
            ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_hChouriKeitaiList Then
                ' Skips cooking-form rows whose 調理形態表示名 is blank, so subOutputChouriKeitaiList
                ' only sees rows that have a label to print.
                strWhere = " 調理形態表示名 <> '' "
            ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_hSisetuChouriShokusuuList Then
                strWhere = "施設番号=" & pri_srtCdtn.intSisetu
            End If

            Return pro_clsDb.fncGetTblData(pri_datakind, "", strWhere)

        Catch ex As ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try

            ' Most prints write to grid positions built from pri_srtList and pro_intRowCnt. The
            ' system and standard-value prints write fixed or named cells, and two prints are
            ' handed to dedicated methods.
            Select Case pro_printNo
                ' Generic list output: column j of a row goes to sheet column j+1 on row
                ' row_start_item + pro_intRowCnt. For example, on a list starting at row 5, the
                ' second row of a page (counter 1) lands on row 6.
                Case clsEnum.e_gmn_prt_no.p_KozukeTani, _
                    clsEnum.e_gmn_prt_no.p_ShouBunrui, _
                    clsEnum.e_gmn_prt_no.p_ShiharaiBunrui, _
                    clsEnum.e_gmn_prt_no.p_hAllergy, _
                    clsEnum.e_gmn_prt_no.p_hKirikata, _
                    clsEnum.e_gmn_prt_no.p_hSanchi, _
                    clsEnum.e_gmn_prt_no.p_hShokuhinGun, _
                    clsEnum.e_gmn_prt_no.p_hHoliday, _
                    clsEnum.e_gmn_prt_no.p_hGyousha, _
                    clsEnum.e_gmn_prt_no.p_KisoShnList, _
                    clsEnum.e_gmn_prt_no.p_ShuuhouBunList, _
                    clsEnum.e_gmn_prt_no.p_ShnKsiList, _
                    clsEnum.e_gmn_prt_no.p_ShouBunrui, _
                    clsEnum.e_gmn_prt_no.p_ShiharaiBunrui, _
                    clsEnum.e_gmn_prt_no.p_hSippeiList, _
                    clsEnum.e_gmn_prt_no.p_hTokkiJikouList, _
                    clsEnum.e_gmn_prt_no.p_hThouriKeijouList, _
                    clsEnum.e_gmn_prt_no.p_hShokusyuList, _
                    clsEnum.e_gmn_prt_no.p_hNyushosyaKbnList


                    Dim i As Integer
                    Dim j As Integer
                    Dim w_strData As String

                    For i = 0 To prm_dt.Rows.Count - 1

                        '改ページ条件
                        If pro_intRowCnt = pri_srtList.row_max Then
                            ' The check runs before a row is written, so a page holds exactly
                            ' row_max rows. The counter is compared, not reset, here.
                            subNewPage()
                        End If

                        For j = 0 To pri_strColumn.Length - 1

                            Dim w_intRow As Integer
                            w_intRow = pri_srtList.row_start_item + pro_intRowCnt

                            Select Case pri_strColumn(j)
                                Case "月", "火", "水", "木", "金", "土", "日", "休", _
                                     "パン麺フラグ", "小麦粉製品フラグ", _
                                     "表示フラグ"

                                    ' A true flag writes the mark. A false flag writes nothing, so
                                    ' the cell keeps whatever it already held.
                                    If prm_dt.Rows(i)(pri_strColumn(j)) = True Then
                                        subDataItemSet(j + 1, w_intRow, pri_ON_Mongon)
                                    End If

                                Case "基準値1", "基準値2", "基準値3", "基準値4", _
                                     "基準値5", "基準値6", "基準値7"
                                    ' The cell gets a two-decimal format first. The value is then
                                    ' parsed from its string form into a Double before it is
                                    ' written.
                                    subCellFormat(j + 1, w_intRow, j + 1, w_intRow, 2)
                                    subDataItemSet(j + 1, w_intRow, Double.Parse(prm_dt.Rows(i)(pri_strColumn(j))))
                                Case "休日開始年月日", "休日終了年月日"

                                    ' Expects the digits as year, month and day in eight
                                    ' characters, and joins the 4-, 2- and 2-character pieces with
                                    ' slashes. A value shorter than eight characters makes
                                    ' Substring throw, which the outer Catch wraps.
                                    Dim w_date As String = prm_dt.Rows(i)(pri_strColumn(j)).ToString.Substring(0, 4) + "/" +
                                            prm_dt.Rows(i)(pri_strColumn(j)).ToString.Substring(4, 2) + "/" +
                                            prm_dt.Rows(i)(pri_strColumn(j)).ToString.Substring(6, 2)
                                    subDataItemSet(j + 1, w_intRow, w_date)
                                Case "治療食"

                                    ' 治療食 prints the mark only when the value equals 1, while
                                    ' 職員フラグ below is used directly as a boolean.
                                    w_strData = IIf(prm_dt.Rows(i)(pri_strColumn(j)) = 1, pri_ON_Mongon, "")
                                    subDataItemSet(j + 1, w_intRow, w_strData)
                                Case "職員フラグ"

                                    w_strData = IIf(prm_dt.Rows(i)(pri_strColumn(j)), pri_ON_Mongon, "")
                                    subDataItemSet(j + 1, w_intRow, w_strData)
                                Case Else
                                    subDataItemSet(j + 1, w_intRow, prm_dt.Rows(i)(pri_strColumn(j)).ToString)
                            End Select
                        Next j

                        ' The counter advances once per data row, after all of its columns are
                        ' written. The page-break check above compares against this count.
                        pro_intRowCnt += 1

                        ' When the progress helper returns False, output stops and the remaining
                        ' rows are not written.
                        If fncPrgrsBarCountUp() = False Then
                            Exit Sub
                        End If

                    Next i


                Case clsEnum.e_gmn_prt_no.p_hSystemList

                    ' The system sheet fills named cells ("**…") rather than grid positions.
                    ' System settings are loaded into pro_srtPrmkey, taken from
                    ' pro_srtPrmkey_Form, before any of them are read.
                    pro_srtPrmkey = pro_srtPrmkey_Form
                    pro_clsCom.subSetSystemInf(pro_srtPrmkey)

                    subDataItemSet("**栄養士名", pro_srtPrmkey.sys_inf.eiyoushi)
                    subDataItemSet("**所有者名", pro_srtPrmkey.sys_inf.shoyusha)

                    Dim decHosei As Decimal

                    '小数点第1位以下は、切り捨て（2007.7.13)
                    decHosei = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, pro_srtPrmkey.sys_inf.tax_rate(1))
                    ' Each tax rate is passed through fncHasuShori in truncation mode and
                    ' formatted "0", so a stored 10.5 prints as "10".
                    subDataItemSet("**消費税1", decHosei.ToString("0"))

                    decHosei = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, pro_srtPrmkey.sys_inf.tax_rate(2))
                    subDataItemSet("**消費税2", decHosei.ToString("0"))

                    If pro_srtPrmkey.sys_inf.keigen_tax = True Then
                        subDataItemSet("**軽減税率", pri_Keigen_Tax)
                    End If
                    If pro_srtPrmkey.sys_inf.keigen_tax2 = True Then
                        subDataItemSet("**軽減税率2", pri_Keigen_Tax)
                    End If

                    '印刷設定制御 2007.8.29
                    subDataItemSet("**サイズ", pro_srtPrmkey.sys_inf.paper_size)
                    ' The raw paper_size number is written first. Values 1, 2 and 3 then replace
                    ' it with A4, A3 and B4, and any other value leaves the number in the cell.
                    Select Case pro_srtPrmkey.sys_inf.paper_size
                        Case 1
                            subDataItemSet("**サイズ", pri_SizuA4_Mongon)
                        Case 2
                            subDataItemSet("**サイズ", pri_SizuA3_Mongon)
                        Case 3
                            subDataItemSet("**サイズ", pri_SizuB4_Mongon)
                    End Select

                    '倍率処理変更 2007.9.28
                    subDataItemSet("**倍率", pro_srtPrmkey.sys_inf.paper_ritsu)

                    subDataItemSet("**プリンター名", pro_srtPrmkey.sys_inf.printer_name)


                    ' Reads the system table again for its アレルギー表示 flag, which selects 印字する or
                    ' 印字しない for the **アレルギーマーク cell.
                    Dim w_rs As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_system)
                    Dim i As Integer
                    Try

                        For i = 0 To w_rs.Rows.Count - 1

                            If w_rs.Rows(0)("アレルギー表示") Then
                                subDataItemSet("**アレルギーマーク", pri_Sys_Allergy_Mongon_Yes)
                            Else
                                subDataItemSet("**アレルギーマーク", pri_Sys_Allergy_Mongon_No)
                            End If
                        Next
                    Finally

                        If Not w_rs Is Nothing Then
                            w_rs.Dispose()
                        End If
                    End Try



                    ' Chooses the wording for the heat-loss setting. The same sys_inf.netu flag
                    ' also decides below whether real rates or "100.0" are printed.
                    If pro_srtPrmkey.sys_inf.netu = True Then
                        subDataItemSet("**熱損耗", pri_NetuTrue_Mongon)
                    Else
                        subDataItemSet("**熱損耗", pri_NetuFalse_Mongon)
                    End If


                    '料理区分の取得

                    Dim w_rs_ryokbn As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryokbn)
                    Dim w_intIndex As Integer
                    Try
                        For i = 0 To w_rs_ryokbn.Rows.Count - 1
                            ' The row's category number is appended to the cell name, so 料理区分 3
                            ' fills **料理区分名3. The 材料区分 and 熱損耗番号 loops below name their cells the
                            ' same way.
                            w_intIndex = w_rs_ryokbn.Rows(i)("料理区分")
                            subDataItemSet("**料理区分名" & w_intIndex, w_rs_ryokbn.Rows(i)("料理区分名").ToString)
                        Next i
                    Finally
                        If Not w_rs_ryokbn Is Nothing Then w_rs_ryokbn.Dispose()
                    End Try

                    Dim w_rs_zairyo As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_zairyo)

                    Try
                        For i = 0 To w_rs_zairyo.Rows.Count - 1
                            w_intIndex = w_rs_zairyo.Rows(i)("材料区分")
                            subDataItemSet("**材料区分名" & w_intIndex, w_rs_zairyo.Rows(i)("材料名").ToString)

                        Next i
                    Finally
                        If Not w_rs_zairyo Is Nothing Then w_rs_zairyo.Dispose()
                    End Try

                    ' The heat-loss rows are read with pri_strWhere as the filter.
                    Dim w_rs_netu As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_netu, , pri_strWhere)

                    Try
                        For i = 0 To w_rs_netu.Rows.Count - 1
                            w_intIndex = w_rs_netu.Rows(i)("熱損耗番号")
                            subDataItemSet("**熱損耗名" & w_intIndex, w_rs_netu.Rows(i)("熱損耗名").ToString)
                            '印刷設定制御

                            If pro_srtPrmkey.sys_inf.netu = True Then
                                '小数点第2位以下は切捨て   2008/5/9
                                decHosei = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, w_rs_netu.Rows(i)("熱損耗率"), 1)
                                ' With the setting on, the rate is truncated to one decimal and
                                ' formatted "0.0", so 92.37 prints "92.3". With it off, every
                                ' entry prints "100.0" whatever rate is stored.
                                subDataItemSet("**熱損耗率" & w_intIndex, decHosei.ToString("0.0"))
                            Else
                                subDataItemSet("**熱損耗率" & w_intIndex, "100.0")
                            End If

                        Next i

                    Finally
                        If Not w_rs_netu Is Nothing Then w_rs_netu.Dispose()

                    End Try



                    ' The whole system sheet counts as one progress step.
                    If fncPrgrsBarCountUp() = False Then Exit Sub

                    '基準値
                Case clsEnum.e_gmn_prt_no.p_hKijunchi

                    ' col_start_shokusyu holds the column after the last one used. Once it reaches
                    ' 15, the next food type starts a new page.
                    Dim col_start_shokusyu As Integer = 2
                    Dim intMax_Shokusyu As Integer = 0
                    Dim c_start_shokusyu As Integer = 0
                    Dim intMax_Eiyouka As Integer = 0
                    Dim dblKijunTi As Double = 0

                    Dim col() As Integer
                    Dim row() As Integer
                    Dim Name() As String
                    Dim EiyouNo() As Integer
                    Dim Keta() As Integer
                    Dim EiyouName() As String
                    Dim Tani() As String

                    Dim i As Integer
                    Dim j As Integer

                    Dim w_Where As String = String.Empty

                    ' The facility condition is qualified with SSY. because the facility food-type
                    ' query needs the column prefixed.
                    w_Where = "SSY.施設番号 = " & pri_srtCdtn.intSisetu

                    '施設食種テーブルの情報を取得
                    ' 食数情報の行数を取得する為
                    Dim Dt_Sisetu_Shokusyu As DataTable = pro_clsDb.fncGetTblData( _
                    clsEnum.e_data_kind.m_sisetu_shokusyu, , w_Where)

                    Try

                        ' The arrays are sized from the row count. With no food types, ReDim (-1)
                        ' gives empty arrays and the value loop below writes nothing beyond the
                        ' nutrient names.
                        intMax_Shokusyu = Dt_Sisetu_Shokusyu.Rows.Count  ' 食種数

                        ReDim row(intMax_Shokusyu - 1)   '食種区分
                        ReDim col(intMax_Shokusyu - 1)   '食数開始列
                        ReDim Name(intMax_Shokusyu - 1)  '食種名称

                        For i = 0 To Dt_Sisetu_Shokusyu.Rows.Count - 1
                            row(i) = Dt_Sisetu_Shokusyu.Rows(i)("食種区分")
                            Name(i) = Dt_Sisetu_Shokusyu.Rows(i)("食種名").ToString

                            ' Seven food types fit per page, two columns each, from column 2. The
                            ' group number is (i+1)\7, reduced by one when i+1 is a multiple of 7.
                            ' For example, i=6 gives group 0 and column 2+6*2=14, while i=7 gives
                            ' group 1 and column 2+0=2, the first column of the next page.
                            c_start_shokusyu = (i + 1) \ 7
                            If (i + 1) Mod 7 = 0 Then
                                c_start_shokusyu -= 1
                            End If

                            col(i) = 2 + (i - (7 * c_start_shokusyu)) * 2
                        Next i

                    Finally
                        If Not Dt_Sisetu_Shokusyu Is Nothing Then
                            Dt_Sisetu_Shokusyu.Dispose()
                        End If
                    End Try

                    '栄養価マスタテーブルの情報を取得(５２件:栄養価番号の行情報)
                    Dim dtEiyouKa As DataTable = pro_clsDb.fncGetTblData( _
                    clsEnum.e_data_kind.m_eiyoka)

                    Try
                        ' One nutrient per row from row 9 in column 1, so 52 nutrients occupy rows
                        ' 9 to 60. Number, decimal digits, name and unit are kept because each
                        ' food type's values reuse them.
                        intMax_Eiyouka = dtEiyouKa.Rows.Count

                        ReDim EiyouNo(intMax_Eiyouka - 1)    '栄養価番号
                        ReDim Keta(intMax_Eiyouka - 1)       '小数桁
                        ReDim EiyouName(intMax_Eiyouka - 1)  '栄養価名称
                        ReDim Tani(intMax_Eiyouka - 1)       '表示単位
                        For i = 0 To dtEiyouKa.Rows.Count - 1
                            EiyouNo(i) = dtEiyouKa.Rows(i)("栄養価番号")
                            Keta(i) = dtEiyouKa.Rows(i)("小数桁")
                            EiyouName(i) = dtEiyouKa.Rows(i)("名称").ToString
                            Tani(i) = dtEiyouKa.Rows(i)("表示単位").ToString

                            subDataItemSet(1, i + 9, EiyouName(i))

                        Next

                    Finally
                        If Not dtEiyouKa Is Nothing Then
                            dtEiyouKa.Dispose()
                        End If
                    End Try

                    '基準値挿入処理
                    subDataItemSet(1, 2, pri_srtCdtn.strSisetuNm)


                    For i = 0 To intMax_Shokusyu - 1

                        ' Happens when the previous food type ended at column 14. The facility
                        ' name and every nutrient name are reprinted because the new page starts
                        ' empty.
                        If col_start_shokusyu = 15 Then
                            'ページ切り替え
                            subNewPage()
                            subDataItemSet(1, 2, pri_srtCdtn.strSisetuNm)

                            For j = 0 To intMax_Eiyouka - 1
                                subDataItemSet(1, j + 9, EiyouName(j))
                            Next

                        End If

                        '食種名を印字
                        subDataItemSet(col(i), 4, Name(i))

                        '基準値と食種区分を指定し、内容を取得
                        Dim w_sisetsu_shokusyu As String = "施設番号 = {0} AND 食種区分 = {1}"
                        ' One standard-value query runs per food type, keyed by this facility and
                        ' that type's 食種区分.
                        w_sisetsu_shokusyu = String.Format(w_sisetsu_shokusyu, pri_srtCdtn.intSisetu, row(i))


                        Dim Dt_Kijunnchi As DataTable = pro_clsDb.fncGetTblData( _
                        clsEnum.e_data_kind.m_kijunchi, , w_sisetsu_shokusyu)
                        Try

                            'セルフォーマット変更 2007.04.27
                            '小数位指定追加 2008.05.09
                            subCellFormat(col(i), 5, col(i), 5, 2)

                            ' When the facility has no standard-value row for this food type, 0 is
                            ' printed instead.
                            dblKijunTi = CDbl(If(Dt_Kijunnchi.Rows.Count > 0, Dt_Kijunnchi.Rows(0)("一人分量"), 0))


                            ' The per-person amount goes on row 5 with two decimals, followed by
                            ' the ｇ unit in the next column. P, F and C follow on rows 6 to 8 with
                            ' no decimals and a ％ unit.
                            subDataItemSet(col(i), 5, dblKijunTi)
                            subDataItemSet(col(i) + 1, 5, pri_G_Mongon)

                            ' Cell rows in this branch are fixed numbers and are not computed from
                            ' pro_intRowCnt. The counter is still advanced for each value written.
                            pro_intRowCnt += 1

                            subCellFormat(col(i), 6, col(i), 6, 0)

                            dblKijunTi = CDbl(If(Dt_Kijunnchi.Rows.Count > 0, Dt_Kijunnchi.Rows(0)("P基準値"), 0))

                            subDataItemSet(col(i), 6, dblKijunTi)
                            subDataItemSet(col(i) + 1, 6, pri_PFC_Mongon)

                            '2015/4/7　追加
                            pro_intRowCnt += 1

                            subCellFormat(col(i), 7, col(i), 7, 0)

                            dblKijunTi = CDbl(If(Dt_Kijunnchi.Rows.Count > 0, Dt_Kijunnchi.Rows(0)("F基準値"), 0))

                            subDataItemSet(col(i), 7, dblKijunTi)
                            subDataItemSet(col(i) + 1, 7, pri_PFC_Mongon)

                            '2015/4/7　追加
                            pro_intRowCnt += 1

                            subCellFormat(col(i), 8, col(i), 8, 0)

                            dblKijunTi = CDbl(If(Dt_Kijunnchi.Rows.Count > 0, Dt_Kijunnchi.Rows(0)("C基準値"), 0))

                            subDataItemSet(col(i), 8, dblKijunTi)
                            subDataItemSet(col(i) + 1, 8, pri_PFC_Mongon)

                            pro_intRowCnt += 1
                            '2015/4/7　追加


                            For j = 0 To intMax_Eiyouka - 1

                                Dim decHosei As Decimal
                                ' A positive nutrient number reads column 栄養価n, rounds it to that
                                ' nutrient's decimal digits with fncHasuShori and formats the cell
                                ' to match. Negative numbers write nothing.
                                If EiyouNo(j) > 0 Then
                                    decHosei = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, If(Dt_Kijunnchi.Rows.Count > 0, Dt_Kijunnchi.Rows(0)("栄養価" & EiyouNo(j)), 0), Keta(j))
                                    subCellFormat(col(i), j + 9, col(i), j + 9, Keta(j))
                                    subDataItemSet(col(i), j + 9, CDbl(decHosei))
                                    subDataItemSet(col(i) + 1, j + 9, Tani(j))
                                ElseIf EiyouNo(j) = 0 Then
                                    ' Nutrient number 0 has no column of its own. Its value comes
                                    ' from fncGetKj applied to 栄養価1 and is printed with no
                                    ' decimals.
                                    decHosei = pro_clsCom.fncGetKj(If(Dt_Kijunnchi.Rows.Count > 0, Dt_Kijunnchi.Rows(0)("栄養価" & 1), 0))  '単位当たりの熱量
                                    subCellFormat(col(i), j + 9, col(i), j + 9, 0)
                                    subDataItemSet(col(i), j + 9, CDbl(decHosei))
                                    subDataItemSet(col(i) + 1, j + 9, Tani(j))
                                End If

                                pro_intRowCnt += 1

                                ' Set after each nutrient row, so after the loop it is the column
                                ' after this food type's value column. For example, column 14
                                ' gives 15, which forces the next food type onto a new page.
                                col_start_shokusyu = col(i) + 1

                                If fncPrgrsBarCountUp() = False Then Exit Sub

                            Next
                        Finally
                            If Not Dt_Kijunnchi Is Nothing Then
                                Dt_Kijunnchi.Dispose()
                            End If

                        End Try

                    Next

                Case clsEnum.e_gmn_prt_no.p_hUserKanriList

                    ' User list: each row is one user, with a running number in column 1 and the
                    ' seven columns from subSetDataInfo shifted one column to the right.
                    Dim i, j As Integer
                    For i = 0 To prm_dt.Rows.Count - 1

                        '改ページ条件
                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage()
                        End If

                        For j = 0 To pri_strColumn.Length - 1
                            Dim w_intRow As Integer
                            w_intRow = pri_srtList.row_start_item + pro_intRowCnt

                            Dim w_data As String
                            Select Case pri_strColumn(j)

                                Case "食品登録", "料理登録", "ユーティリティ登録"
                                    ' The three permission columns print the mark when true and an
                                    ' empty string otherwise.
                                    w_data = IIf(prm_dt.Rows(i)(pri_strColumn(j)), pri_ON_Mongon, "")
                                    subDataItemSet(j + 2, w_intRow, w_data)

                                Case "管理者レベル"
                                    ' A true 管理者レベル prints システム, and false prints ユーザー.
                                    w_data = IIf(prm_dt.Rows(i)(pri_strColumn(j)), pri_UserKanri_Mongon_sys, pri_UserKanri_Mongon_user)
                                    subDataItemSet(j + 2, w_intRow, w_data)
                                Case "ユーザー名"
                                    ' ユーザー名 is the first column, so its iteration also writes the
                                    ' 1-based row number into column 1. All columns go to j+2,
                                    ' filling columns 2 to 8.
                                    subDataItemSet(j + 1, w_intRow, i + 1)
                                    subDataItemSet(j + 2, w_intRow, prm_dt.Rows(i)(pri_strColumn(j)).ToString)
                                Case Else
                                    subDataItemSet(j + 2, w_intRow, prm_dt.Rows(i)(pri_strColumn(j)).ToString)

                            End Select

                        Next
                        pro_intRowCnt += 1

                        If fncPrgrsBarCountUp() = False Then Exit Sub
                    Next


                ' Building list on the main sheet, then, for each building with rooms, a Sheet2
                ' page listing its rooms.
                Case clsEnum.e_gmn_prt_no.p_hTouHeyaList

                    '棟マスタの行レコード数を取得
                    Dim TouRecordCount As Integer = 0
                    Dim TouNo() As String
                    Dim TouNoName() As String

                    ReDim TouNo(0)
                    ReDim TouNoName(0)

                    ' With two or more buildings, the arrays get one slot per building. With one,
                    ' or none, the single slot from the ReDim above is kept and TouRecordCount
                    ' stays 0.
                    If 0 < prm_dt.Rows.Count - 1 Then

                        'レコードが2件以上ある場合
                        TouRecordCount = prm_dt.Rows.Count - 1

                        ReDim TouNo(TouRecordCount)
                        ReDim TouNoName(TouRecordCount)
                    End If

                    Dim TouIndex As Integer
                    For TouIndex = 0 To prm_dt.Rows.Count - 1

                        TouNo(TouIndex) = prm_dt.Rows(TouIndex)("棟番号").ToString
                        ' Heading text for the building's room pages, written as 棟番号 and 名称 joined
                        ' by a colon.
                        TouNoName(TouIndex) = prm_dt.Rows(TouIndex)("棟番号").ToString & ":" & prm_dt.Rows(TouIndex)("名称").ToString

                        '行に対して改ページ

                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage()
                        End If


                        '棟マスタの項目
                        Dim intCol As Integer
                        Dim w_intRow As Integer
                        For intCol = 0 To pri_strColumn.Length - 1

                            w_intRow = pri_srtList.row_start_item + pro_intRowCnt

                            subDataItemSet(intCol + 1, w_intRow, prm_dt.Rows(TouIndex)(pri_strColumn(intCol)).ToString)

                        Next intCol

                        pro_intRowCnt += 1

                        If fncPrgrsBarCountUp() = False Then Exit Sub

                    Next


                    '部屋マスタ（2シート目）
                    Dim strBuff As String = String.Empty

                    ' Rooms have the same two-column shape, so the column list is swapped to their
                    ' names before the room pages are written.
                    pri_strColumn = New String() {"部屋番号", "名称"}

                    '棟マスタの行数分だけループ
                    Dim TouNameIndex As Integer
                    ' Runs from 0 to TouRecordCount, which is one pass per stored building, and
                    ' once when the count stays 0.
                    For TouNameIndex = 0 To TouRecordCount
                        ' One room query per building, filtered by that building's number and 部屋番号
                        ' above 0.
                        Dim tblBasho2 As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_byoutou, , strBuff & " 棟番号 = " & Val(TouNo(TouNameIndex)) & " AND 部屋番号 > 0 ")


                        Try


                            '部屋マスタの行レコード数が0より大きい場合
                            Dim intTouCnt As Integer
                            For intTouCnt = 0 To tblBasho2.Rows.Count - 1

                                'ページ切替処理
                                If 0 = intTouCnt Then
                                    ' The first room of each building opens a new Sheet2 page with
                                    ' the building heading at column 1, row 2. A building with no
                                    ' rooms gets no page.
                                    subNewPage("Sheet2")
                                    subDataItemSet(1, 2, TouNoName(TouNameIndex))
                                End If

                                '行に対して改ページ
                                If pro_intRowCnt = 62 Then
                                    ' Room pages break at 62 rows and write from row 5. The
                                    ' heading is repeated on each continuation page.
                                    subNewPage("Sheet2")
                                    subDataItemSet(1, 2, TouNoName(TouNameIndex))
                                End If

                                '部屋マスタの項目
                                Dim intCol As Integer
                                Dim w_intRow As Integer


                                For intCol = 0 To pri_strColumn.Length - 1

                                    w_intRow = 5 + pro_intRowCnt

                                    subDataItemSet(intCol + 1, w_intRow, tblBasho2.Rows(intTouCnt)(pri_strColumn(intCol)).ToString)
                                Next intCol

                                pro_intRowCnt += 1

                            Next
                        Finally
                            If Not tblBasho2 Is Nothing Then
                                tblBasho2.Dispose()
                            End If

                        End Try
                    Next TouNameIndex

                ' Group list on the main sheet, then, for each group with items, a new page
                ' listing the food-composition entries of that group. Arrays and paging follow the
                ' same rules as the building/room branch.
                Case clsEnum.e_gmn_prt_no.p_hShnKouseiMst

                    '食品構成マスタの行レコード数を取得
                    Dim ShnKsiGrpRr As Integer = 0

                    Dim ShnKsiGrpCd() As String
                    Dim ShnKsiGrpNm() As String

                    ReDim ShnKsiGrpCd(0)
                    ReDim ShnKsiGrpNm(0)


                    If 0 < prm_dt.Rows.Count - 1 Then
                        '食品構成グループマスタの行レコード数をセット
                        ShnKsiGrpRr = prm_dt.Rows.Count - 1
                        '食品構成グループマスタの行数分確保
                        ReDim ShnKsiGrpCd(ShnKsiGrpRr)
                        ReDim ShnKsiGrpNm(ShnKsiGrpRr)
                    End If

                    '座標用変数
                    Dim intLoop As Integer
                    For intLoop = 0 To prm_dt.Rows.Count - 1

                        '食品構成グループマスタの食品構成グループコード,食品構成グループ名を変数に保管
                        ShnKsiGrpCd(intLoop) = prm_dt.Rows(intLoop)("食品構成グループコード").ToString
                        ' Heading text for the group's detail pages, made of the group code and
                        ' group name joined by a colon.
                        ShnKsiGrpNm(intLoop) = prm_dt.Rows(intLoop)("食品構成グループコード").ToString & ":" & prm_dt.Rows(intLoop)("食品構成グループ名").ToString

                        '行に対して改ページ

                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage()
                        End If

                        '食品構成グループマスタの項目
                        Dim intCol As Integer

                        Dim w_intRow As Integer
                        '座標用変数
                        For intCol = 0 To pri_strColumn.Length - 1

                            w_intRow = pri_srtList.row_start_item + pro_intRowCnt
                            subDataItemSet(intCol + 1, w_intRow, prm_dt.Rows(intLoop)(pri_strColumn(intCol)).ToString)

                        Next

                        pro_intRowCnt += 1

                        If fncPrgrsBarCountUp() = False Then Exit Sub
                    Next
                    '食品構成マスタ

                    Dim i, j As Integer
                    Dim Blank As String = String.Empty

                    '列見出し項目を設定
                    pri_strColumn = New String() {"食品構成コード", "食品構成名"}

                    '食品構成グループマスタの行レコード数の回数だけループする。
                    For i = 0 To ShnKsiGrpRr

                        '食品構成マスタ
                        Dim Dt_Shn As DataTable = pro_clsDb.fncGetTblData( _
                        clsEnum.e_data_kind.m_shnksi, , Blank & " 食品構成グループコード = " & Val(ShnKsiGrpCd(i)))

                        ' The first entry of a group opens a new page with the group heading at
                        ' column 1, row 2. Later pages break at 62 rows, write from row 5 and
                        ' repeat the heading.
                        Try
                            '食品構成マスタの行レコード数が0より大きい場合
                            For j = 0 To Dt_Shn.Rows.Count - 1

                                If j = 0 Then

                                    subNewPage()
                                    subDataItemSet(1, 2, ShnKsiGrpNm(i))

                                End If

                                '行に対して改ページ

                                If pro_intRowCnt = 62 Then
                                    subNewPage()
                                    subDataItemSet(1, 2, ShnKsiGrpNm(i))
                                End If

                                '食品構成マスタの項目
                                Dim intCol As Integer
                                Dim w_intRow As Integer
                                '座標用変数
                                For intCol = 0 To pri_strColumn.Length - 1
                                    w_intRow = 5 + pro_intRowCnt
                                    subDataItemSet(intCol + 1, w_intRow, Dt_Shn.Rows(j)(pri_strColumn(intCol)).ToString)
                                Next

                                pro_intRowCnt += 1

                            Next j
                        Finally
                            If Not Dt_Shn Is Nothing Then
                                Dt_Shn.Dispose()
                            End If
                        End Try
                    Next i

                ' Facility info: one summary row per facility on the first sheet. Then, for every
                ' facility with 表示順 above 0, a Sheet2 page with its food types, time-slot budgets
                ' and resident categories.
                Case clsEnum.e_gmn_prt_no.p_hSisetuInfo

                    '施設情報(3シートセット）
                    ' OVer Flowバグ解消のため、変数の定義追加　2006.6.16
                    Dim strSisetuInfo As strSisetuInfoItem()

                    Dim strNumberValueNm As String() '食品構成グループ名
                    Dim strDispValueNm As String() '入所者区分名

                    Dim i As Integer

                    '食品構成グループコードを添え字として名称を保持
                    ReDim strNumberValueNm(250)


                    '食品構成グループマスタ
                    Dim Dt_Shng As DataTable = pro_clsDb.fncGetTblData( _
                    clsEnum.e_data_kind.m_shnksi_grp)

                    Try
                        Dim rw As DataRow
                        For i = 0 To Dt_Shng.Rows.Count - 1

                            rw = Dt_Shng.Rows(i)
                            ' Group names are stored at the slot equal to their code, so only
                            ' codes 0 to 250 fit. The facility loop then looks up each facility's
                            ' 規定食品構成グループ番号 directly.
                            strNumberValueNm(CInt(rw("食品構成グループコード"))) = rw("食品構成グループ名").ToString

                            rw = Nothing
                        Next

                    Finally
                        If Not Dt_Shng Is Nothing Then
                            Dt_Shng.Dispose()
                        End If
                    End Try

                    ' Resident-category names are held at slots 0 to 5, indexed by 入所者区分. A
                    ' category above 5 raises an index error.
                    ReDim strDispValueNm(5)

                    Dim dr_ny As DataRow
                    Dim Dt_Sisetuny As DataTable = pro_clsDb.fncGetTblData( _
                    clsEnum.e_data_kind.m_nyusyosya, , , , "1")

                    Try
                        For i = 0 To Dt_Sisetuny.Rows.Count - 1
                            dr_ny = Dt_Sisetuny.Rows(i)
                            strDispValueNm(dr_ny("入所者区分")) = dr_ny("入所者区分名").ToString
                            dr_ny = Nothing
                        Next
                    Finally
                        If Not Dt_Sisetuny Is Nothing Then
                            Dt_Sisetuny.Dispose()
                        End If
                    End Try

                    Dim w_strSQLTime As String = _
                        "select * from M_施設調理日設定"

                    ' Loads every facility's cooking-date settings once and sorts by facility
                    ' number. Each facility then narrows the view through RowFilter, instead of
                    ' running a query per facility.
                    pri_dv_thoribi = pro_clsDb.fncGetQueryDataView(w_strSQLTime)
                    pri_dv_thoribi.Sort = "施設番号"

                    '施設データ数分のループ
                    For i = 0 To prm_dt.Rows.Count - 1

                        ' The array grows by one element per facility row, keeping the entries
                        ' already filled.
                        ReDim Preserve strSisetuInfo(i)

                        With strSisetuInfo(i)

                            .intSisetuNo = prm_dt.Rows(i)("施設番号") '施設番号
                            .strSisetuName = prm_dt.Rows(i)("施設名").ToString '施設名
                            .strSisetuRyakuName = prm_dt.Rows(i)("施設略称").ToString '施設略称
                            .strSisetuchouName = prm_dt.Rows(i)("施設長名").ToString '施設長名
                            .intHyoujijun = prm_dt.Rows(i)("表示順") '表示順
                            .strKihonKonYosan = CStr(IIf(prm_dt.Rows(i)("予算基本フラグ"), pri_ON_Mongon, "")) '基本献立（予算）
                            .intHacchuGroupNo = prm_dt.Rows(i)("発注グループ番号") '発注グループ番号
                            .strSisetuMatome = pub_grp_items(.intHacchuGroupNo) '施設取扱品集計
                            .intNouhinbiHaniSettei = prm_dt.Rows(i)("納品日範囲設定") '納品日範囲設定
                            .strKondateTime = pri_hatyu_settei_lst(.intNouhinbiHaniSettei) '献立表示時間
                            .intNouhinbiShitei = prm_dt.Rows(i)("納品日指定") '納品日指定
                            .strNouhinbi = pri_hatyu_settei_day(.intNouhinbiShitei) '納品日指定
                            .intKojinShushoku = prm_dt.Rows(i)("個人主食加味") '個人主食加味
                            .strKojinShushoku = pri_hatyu_kojin_kami(.intKojinShushoku) '個人主食加味
                            .intKijunShokusuu = prm_dt.Rows(i)("基準食数") '基準食数
                            .strKijunShokusuu = pri_kijun_syokusuu(.intKijunShokusuu) '基準食数
                            pri_dv_thoribi.RowFilter = "施設番号=" & .intSisetuNo.ToString
                            ' Any matching cooking-date row counts as 設定済. With none, the facility
                            ' is 未設定.
                            If pri_dv_thoribi.Count > 0 Then
                                .blnChoriDateInitSet = True
                                .strChoriDateInitSet = pri_thoribi_set_umu(1) '調理日初期設定（設定済を取得）
                            Else
                                .blnChoriDateInitSet = False
                                .strChoriDateInitSet = pri_thoribi_set_umu(0) '調理日初期設定（未設定を取得）
                            End If

                            .intZaikoShimebi = prm_dt.Rows(i)("在庫締日") '在庫締日
                            ' 0 prints nothing, 31 prints 末日, and any other day prints the number
                            ' followed by 日, so 15 gives "15日".
                            Select Case .intZaikoShimebi
                                Case 0  '0日の時
                                    .strZaikoShimebi = ""

                                Case 31 '31日の時
                                    .strZaikoShimebi = "末日"

                                Case Else
                                    .strZaikoShimebi = .intZaikoShimebi & "日"
                            End Select
                            .intShnKouseiGroupCd = prm_dt.Rows(i)("規定食品構成グループ番号") '規定食品構成グループ番号
                            ' A code with no group name leaves Nothing in the slot, so the cell
                            ' gets no name.
                            .strShnKouseiGroup = strNumberValueNm(.intShnKouseiGroupCd)

                        End With

                    Next

                    Dim siI As Integer
                    For siI = 0 To strSisetuInfo.Length - 1
                        '施設の数だけループ
                        Dim siJ As Integer
                        Dim siRow As Integer

                        '施設の開始行に対して改ページ
                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage()
                        End If

                        ' siJ is advanced after each of the 13 writes inside the With block, so
                        ' one pass fills columns 1 to 13. siJ then stands at 14, and Next makes it
                        ' 15, past col_max 13, so the loop body runs once per facility.
                        For siJ = 1 To pri_srtList.col_max

                            siRow = pri_srtList.row_start_item + pro_intRowCnt

                            With strSisetuInfo(siI)
                                subDataItemSet(siJ, siRow, .intHyoujijun)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strSisetuName)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strSisetuRyakuName)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strSisetuchouName)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strKihonKonYosan)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strSisetuMatome)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strKondateTime)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strNouhinbi)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strKojinShushoku)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strKijunShokusuu)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strChoriDateInitSet)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strZaikoShimebi)
                                siJ += 1
                                subDataItemSet(siJ, siRow, .strShnKouseiGroup)
                                siJ += 1
                            End With

                        Next
                        pro_intRowCnt += 1

                        If fncPrgrsBarCountUp() = False Then Exit Sub

                    Next

                    ' Switches pri_srtList to the detail-page layout (items from row 7, 50 rows, 8
                    ' columns), matching c_list_SisetuInfo.
                    pri_srtList.row_start_header = 1
                    pri_srtList.row_start_item = 7
                    pri_srtList.row_max = 50
                    pri_srtList.row_del = 50
                    pri_srtList.col_max = 8

                    ' Writes the print date at column 8 of row 2, the new rightmost column.
                    subHeadItemSetPrintDate(pri_srtList.col_max, 2)

                    For siI = 0 To strSisetuInfo.Length - 1
                        Dim shisetuName As String

                        With strSisetuInfo(siI)

                            ' Facilities whose 表示順 is 0 or below are listed on the first sheet but
                            ' get no detail page.
                            If .intHyoujijun > 0 Then

                                '以下、2枚目以降で施設のタイトルを印字
                                subNewPage("Sheet2")

                                shisetuName = .intSisetuNo.ToString & ":" & .strSisetuName
                                subDataItemSet(1, 2, shisetuName)

                                '施設食種一覧
                                Dim w_Where As String = "施設番号 = " & .intSisetuNo
                                Dim shI As Integer

                                '施設食種テーブルの情報を取得
                                Dim Dt_Sisetu_Shokusyu As DataTable = pro_clsDb.fncGetTblData( _
                                clsEnum.e_data_kind.m_sisetu_shokusyu, , "SSY." & w_Where)

                                '施設食種データを行分ループ
                                Try

                                    ' Food types start at row 6, with 食種区分 in column 1, 食種名 in
                                    ' column 2 and 換算率 truncated to two decimals in column 3.
                                    For shI = 0 To Dt_Sisetu_Shokusyu.Rows.Count - 1

                                        Dim shClm As Integer

                                        shClm = 1

                                        '食種区分(数値)
                                        subDataItemSet(shClm, 6 + shI, Integer.Parse(Dt_Sisetu_Shokusyu.Rows(shI)("食種区分")))

                                        shClm += 1
                                        '食種名(文字列)
                                        subDataItemSet(shClm, 6 + shI, Dt_Sisetu_Shokusyu.Rows(shI)("食種名").ToString)

                                        shClm += 1
                                        '換算率(数値)
                                        subDataItemSet(shClm, 6 + shI, CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, Dt_Sisetu_Shokusyu.Rows(shI)("換算率"), 2)))

                                    Next

                                Finally
                                    If Not Dt_Sisetu_Shokusyu Is Nothing Then
                                        Dt_Sisetu_Shokusyu.Dispose()
                                    End If
                                End Try

                                '施設予算

                                Dim totYosan As Decimal = 0

                                Dim w_shokusyu_fu As String

                                Dim Dt_Sisetu_time As DataTable = pro_clsDb.fncGetTblData( _
                                clsEnum.e_data_kind.m_sisetu_time2, , "ST." & w_Where, , "1")

                                Try

                                    ' Time slots start at row 6 in columns 6 to 8. 表示 equal to 1
                                    ' prints the mark, and the budget is truncated to two
                                    ' decimals. The total at column 8 row 13 adds the truncated
                                    ' values, so 100.456 and 50.789 give 100.45 + 50.78 = 151.23.
                                    For shI = 0 To Dt_Sisetu_time.Rows.Count - 1
                                        '施設時間マスタ

                                        Dim shClm As Integer
                                        Dim shRow As Integer


                                        shClm = 6
                                        shRow = 6 + shI



                                        subDataItemSet(shClm, shRow, Dt_Sisetu_time.Rows(shI)("時間区分名").ToString)
                                        shClm += 1

                                        w_shokusyu_fu = If(Dt_Sisetu_time.Rows(shI)("表示") = 1, pri_ON_Mongon, "")

                                        subDataItemSet(shClm, shRow, w_shokusyu_fu)
                                        shClm += 1

                                        '時間毎に予算換算（予算の小数点制御 2007.07.30）
                                        totYosan = totYosan + pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, Dt_Sisetu_time.Rows(shI)("予算"), 2)

                                        subDataItemSet(shClm, shRow, CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, Dt_Sisetu_time.Rows(shI)("予算"), 2)))
                                    Next


                                Finally
                                    If Not Dt_Sisetu_time Is Nothing Then
                                        Dt_Sisetu_time.Dispose()
                                    End If
                                End Try

                                '施設予算のトータル
                                subDataItemSet(8, 13, CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, totYosan, 2)))


                                Dim shnX As Integer

                                ' Category names from slots 1 to 5 go to column 6, rows 18 to 22.
                                ' Column 7 is written blank for each of them before the facility's
                                ' own rows set marks.
                                For shnX = 1 To strDispValueNm.Length - 1                          '施設入所者マスタ

                                    subDataItemSet(6, 18 + (shnX - 1), strDispValueNm(shnX))
                                    subDataItemSet(7, 18 + (shnX - 1), "")

                                Next

                                Dim Dt_Sisetu_ny As DataTable = pro_clsDb.fncGetTblData( _
                                    clsEnum.e_data_kind.m_sisetu_nyuusyosya, , "SNY." & w_Where)

                                Try
                                    For shI = 0 To Dt_Sisetu_ny.Rows.Count - 1

                                        Dim shwichi As Integer
                                        ' Category n maps to row 17+n, so category 3 lands on row
                                        ' 20. The mark is printed only when 対象 equals 1.
                                        shwichi = Dt_Sisetu_ny.Rows(shI)("入所者区分")

                                        subDataItemSet(7, 18 + (shwichi - 1), If(Dt_Sisetu_ny.Rows(shI)("対象") = 1, pri_ON_Mongon, ""))

                                    Next

                                Finally

                                    If Not Dt_Sisetu_ny Is Nothing Then
                                        Dt_Sisetu_ny.Dispose()
                                    End If

                                End Try

                            End If

                        End With
                    Next

                Case clsEnum.e_gmn_prt_no.p_hChouriKeitaiList
                    ' Cooking forms need a two-half page layout, so they are written by a
                    ' dedicated method.
                    subOutputChouriKeitaiList(prm_dt)

                Case clsEnum.e_gmn_prt_no.p_hSisetuChouriShokusuuList
                    ' The meal-count list uses the resident-category columns prepared in
                    ' subSetDataInfo, so it is written by its own method.
                    subOutputSisetuChouriShokusuuList(prm_dt)

            End Select

        Catch ex As ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub


    ''' <summary>
    ''' Prints cooking forms in two halves per page. A major class goes in the first two columns of
    ''' a half and its minor classes in the next two. The left half (column 1) fills 60 rows, then
    ''' the right half (column 6) fills 60 rows, and only then does a new page begin.
    ''' </summary>
    Private Sub subOutputChouriKeitaiList(ByVal prm_dt As DataTable)

        Try

            ' intLeftRight is the first column of the half being filled. blnRightSet is True while
            ' a major class has been written without a minor class on its row yet.
            Dim intLeftRight As Integer = 1 '左右の開始列（1または6）
            Dim blnRightSet As Boolean = False '右側データセットフラグ

            '----- 初期化 -----
            pro_intRowCnt = 0
            '------------------

            Dim i As Integer
            For i = 0 To prm_dt.Rows.Count - 1
                Dim intDaiBun As Integer = Integer.Parse(prm_dt.Rows(i)("調理形態大分類"))
                Dim intShouBun As Integer = Integer.Parse(prm_dt.Rows(i)("調理形態小分類"))
                Dim intDispNum As Integer = Integer.Parse(prm_dt.Rows(i)("表示順"))

                '右データ挿入行ならば行進行
                If intShouBun = 0 Then
                    ' A major class that follows another major class with no minor class means the
                    ' earlier row is still open. The row is advanced first, so the two major
                    ' classes do not overwrite each other.
                    If blnRightSet Then
                        pro_intRowCnt += 1
                    End If
                End If

                '右データ挿入完了してれば
                If pro_intRowCnt > 0 Then
                    '行がmaxならば改ページ
                    If pro_intRowCnt Mod pri_srtList.row_max = 0 Then
                        ' Reaching a multiple of row_max on the left half resets the counter and
                        ' moves to the right half. Reaching it on the right half starts a new page
                        ' and returns to the left. The pro_intRowCnt > 0 guard stops the check
                        ' from firing again right after the reset to 0.
                        If intLeftRight = 6 Then
                            subNewPage()
                            intLeftRight = 1
                        Else
                            pro_intRowCnt = 0
                            intLeftRight = 6
                        End If
                    End If
                End If

                Dim intRow As Integer = pro_intRowCnt + pri_srtList.row_start_item

                If intShouBun = 0 Then
                    '大分類
                    Dim intHyoujiNum As Integer = CInt(intDispNum / 100)  '百の位以上
                    ' The display number is divided by 100 and converted with CInt, which rounds
                    ' halves to the even number. 1203 gives 12, and 250 gives 2.
                    subDataItemSet(intLeftRight, intRow, intHyoujiNum)
                    subDataItemSet(intLeftRight + 1, intRow, prm_dt.Rows(i)("調理形態表示名").ToString)

                    blnRightSet = True
                Else
                    '小分類（右半分に入れる）
                    Dim intHyoujiNum As Integer = intDispNum Mod 100  '下2桁
                    ' A minor class writes the last two digits of its display number (1203 gives
                    ' 3) and its name beside the major class on the same row. It then closes the
                    ' row.
                    subDataItemSet(intLeftRight + 2, intRow, intHyoujiNum)
                    subDataItemSet(intLeftRight + 3, intRow, prm_dt.Rows(i)("調理形態表示名").ToString)
                    pro_intRowCnt += 1
                    blnRightSet = False
                End If

                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

        Catch ex As ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub

    ''' <summary>
    ''' Prints the facility's meal counts, one row per cooking form. A running number, the major and
    ''' minor class names come first, followed by one column per resident category that has a name
    ''' in pri_strColumn. Header, facility name and data all come from the same category slots, so
    ''' gaps are skipped the same way in each.
    ''' </summary>
    Private Sub subOutputSisetuChouriShokusuuList(ByVal prm_dt As DataTable)

        Try
            Dim intLeftRight As Integer = 1 '開始列
            Dim intNo As Integer = 0 'No

            '----- 初期化 -----
            pro_intRowCnt = 0

            Dim intCol As Integer = 0 '出力列

            Dim intRowI As Integer

            Dim intColJ As Integer

            For intRowI = 0 To prm_dt.Rows.Count - 1
                Dim intDaiBun As Integer = Integer.Parse(prm_dt.Rows(intRowI)("調理形態大分類"))
                Dim intShouBun As Integer = Integer.Parse(prm_dt.Rows(intRowI)("調理形態小分類"))
                Dim intDispNum As Integer = Integer.Parse(prm_dt.Rows(intRowI)("表示順"))

                '行に対して改ページ
                If pro_intRowCnt > 0 Then
                    ' Unlike most branches, the counter is reset to 0 here after the new page, and
                    ' the Mod test fires at each multiple of row_max.
                    If pro_intRowCnt Mod pri_srtList.row_max = 0 Then
                        subNewPage()
                        pro_intRowCnt = 0
                    End If
                End If

                ' Category headers start after the minor-class column, so the first named category
                ' goes to column 4 on row 4, one above the data. With categories 1 and 3 named,
                ' the headers land in columns 4 and 5. They are rewritten for every row.
                intCol = intLeftRight + 2
                '項目タイトル設定
                For intColJ = 1 To 5
                    '項目タイトル
                    If Not IsNothing(pri_strColumn(intColJ)) Then
                        intCol = intCol + 1
                        subDataItemSet(intCol, pri_srtList.row_start_item - 1, pri_strColumn(intColJ))
                    End If
                Next

                ' The facility name from subSetCondition is written at column 1, row 2, and this
                ' is repeated for every row, so every page carries it.
                subDataItemSet(1, 2, pri_srtCdtn.strSisetuNm)

                Dim intSetRow As Integer
                intSetRow = pro_intRowCnt + pri_srtList.row_start_item

                ' The running number continues across pages because intNo is not reset when the
                ' page breaks.
                intNo += 1
                ' 行データ設定
                subDataItemSet(intLeftRight, intSetRow, intNo.ToString)
                subDataItemSet(intLeftRight + 1, intSetRow, prm_dt.Rows(intRowI)("大分類名").ToString)
                subDataItemSet(intLeftRight + 2, intSetRow, prm_dt.Rows(intRowI)("小分類名").ToString)

                intCol = intLeftRight + 2
                Dim intMokuI As Integer
                '食種列目数は、変更なし
                For intMokuI = 1 To 5
                    If Not IsNothing(pri_strColumn(intMokuI)) Then
                        intCol = intCol + 1
                        ' Category n reads column 食数n. The skip rule matches the header loop, so
                        ' with categories 1 and 3 present, 食数1 and 食数3 go to columns 4 and 5 under
                        ' their headers.
                        subDataItemSet(intCol, intSetRow, prm_dt.Rows(intRowI)("食数" & intMokuI.ToString).ToString)
                    End If
                Next

                pro_intRowCnt += 1

                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If
            Next

        Catch ex As ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Conditions given by subSetCondition: the year used by the holiday filter and heading, plus
    ''' the facility number and name used by the standard-value, facility-resident and meal-count
    ''' queries and headings.
    ''' </summary>
    Private Structure srtCdtn
        Dim strYear As String
        Dim intSisetu As Integer
        Dim strSisetuNm As String
    End Structure

End Class
