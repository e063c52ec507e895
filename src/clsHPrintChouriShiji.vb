' Collects and lays out the data for a usage-amount print that lists each dish, its foods and its
' cooking instructions. subSetCondition must run first, because every query and header item reads
' the conditions it stores in pro_srtCdtn. fncOvrGetDataTable then builds the work tables, loads
' headcounts per resident class and cooking form, fills the usage calculation table, and returns
' the joined rows sorted for printing. subOvrHeadItemSet writes the header from the same
' conditions, and fncGetChouriShijiInfo collects wrapped instruction lines per dish in
' pro_ListPrintInfo_Chouri. subMakeWkTbl_RyoNoInfo creates the two temporary tables that
' fncOvrGetDataTable drops in its Finally block.
Imports System.Data.SqlServerCe


''' <summary>
''' 使用量（料理仕じ）クラス
''' </summary>
''' <remarks></remarks>
Public Class clsHPrintChouriShiji
    Inherits clsBasePrint

    ''' <summary>
    ''' 表示対象種別
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_data_kbn
        ''' <summary>
        ''' Row kinds stored in srtPrintInfo.intKbn, so the layout can tell instruction lines,
        ''' dishes, foods and spacer rows apart.
        ''' </summary>
        tmk = 1 '行項目（料理仕じ）
        ryo = 2 '料理
        shn = 3 '使用食品
        spc = 4 'スペース
    End Enum

    '条件
    Protected pro_srtCdtn As srtCdtn
    ''' <summary>
    ''' Print conditions filled by subSetCondition and read by every query, so fncOvrGetDataTable
    ''' and subOvrHeadItemSet depend on it being set first.
    ''' </summary>
    Protected Structure srtCdtn
        Public srtShisetsu As CdtnSub_No                            '施設 
        Public srtDate As CdtnSub_RangeDt                           '献立日（範囲指定）
        Public srtShokushu As CdtnSub_No                            '食種
        Public srtEda As CdtnSub_No                                 '献立枝番
        ''' <summary>
        ''' Holds several selected time classes at once and is passed whole to the shared WHERE
        ''' builder.
        ''' </summary>
        Public intTimeKbn() As Integer                              '時間区分（複数選択）
        Public blnAlrMark As Boolean                                'アレルギー食品表示フラグ
        ''' <summary>
        ''' Filled from the facility number in subSetCondition, not by the caller.
        ''' </summary>
        Public kijun_shokusuu As clsEnum.e_kijun_shokusuu
    End Structure

    '項目名（タイトル）を格納
    Protected pro_intCol_title As Integer

    '項目名（施設）を格納
    Protected pro_intCol_shisetsu As Integer

    '項目名（枝番）を格納
    Protected pro_intCol_sel As Integer

    '項目名（印刷日）を格納
    Protected pro_intCol_print_date As Integer

    '項目名（表示位置）を格納
    Protected pro_intCol_ouin As Integer
    '濃淡の列をいくつ分ずらす？
    Protected pro_intCol_ouin_offx As Integer

    '食事種別から時間区分に紐づく料理情報クラス格納配列
    Protected pro_dv_ytissu As DataView
    '印字設定クラス格納配列
    Protected pro_ListPrintInfo As New ArrayList
    '料理仕じ格納配列
    Protected pro_ListPrintInfo_Chouri As New Hashtable

    '人数格納
    Protected pro_dt_Ninzuu As DataTable

    ''' <summary>入所者区分情報（アレ編集で必要）</summary>
    ''' <remarks>戻り配列にのみ配列追加している為＋1が必要</remarks>
    Protected Structure strNyusyoshaKbnInfo
        ''' <summary>入所者区分</summary>
        Public intKbn As Integer
        ''' <summary>名称</summary>
        Public strNm As String
        ''' <summary>調理形状</summary>
        Public intChouriKeijyoNo() As Integer
        ''' <summary>調理形状</summary>
        Public strChouriKeijyoRyaku() As String
        ''' <summary>人数</summary>
        Public intNinzuu() As Integer
    End Structure
    ''' <summary>
    ''' Code and name pair used for the resident class and cooking form masters loaded in
    ''' fncGetDateNinzuu.
    ''' </summary>
    Protected Structure strMstItem
        Public intNo As Integer
        Public strName As String
    End Structure

    ''' <summary>
    ''' Slot 0 is left empty and rows start at index 1, so a loop over these arrays should start at
    ''' 1.
    ''' </summary>
    Protected pro_NyusyoshaInfo() As strMstItem
    Protected pro_ChokeiInfo() As strMstItem

    ''' <summary>
    ''' Maps a master code to its slot in the matching array, so a code can be looked up without
    ''' scanning.
    ''' </summary>
    Protected pro_NyusyoshaInfo_Idx As New Hashtable
    Protected pro_ChokeiInfo_Idx As New Hashtable

    ''' <summary>一時テーブル名(最大料理番号)</summary>
    ''' <remarks></remarks>
    Protected pro_strWTblName1 As String = clsShard.pub_strWkPlace & "W_TEMP_最大料理番号"

    ''' <summary>一時テーブル名(最大料理内表示番号)</summary>
    ''' <remarks></remarks>
    Protected pro_strWTblName2 As String = clsShard.pub_strWkPlace & "W_TEMP_最大料理内表示番号"

    ''' <summary>
    ''' 料理クラスを保持
    ''' </summary>
    ''' <remarks></remarks>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' 料理仕じフォーマット（共通）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Const pro_conShijiRyoShokuComment As String = "※使用量は料理毎に設定された食数を加味した値となります"

    ''' <summary>
    ''' 構造体（印字設定）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtPrintInfo
        '料理仕秒・料理・食品の区分を格納
        Public intKbn As c_data_kbn
        '料理名
        Public strKonNm As String
        'アレルギーフラグ
        Public blnAlrFlg As Boolean
        'ひとり分量
        Public dblHitoriBunG As Double
        Public dblHitoriBun As Double
        Public strHitoriTaniNm As String
        Public intHitoriTaniCd As Integer
        '使用量情報
        Public dblShiyouryo As Double
        Public strShiyouTani As String
        '食品名
        Public strKirikata As String

        ''' <summary>
        ''' Food key, time class and dish number let a printed row be matched back to its source
        ''' data row.
        ''' </summary>
        Public shnKey As srtShnKey
        Public intTimeKbn As Integer

        Public intRyoNo As Integer
        Public dblKanzan As Double
    End Structure

    ''' <summary>食数(T_献立予定食品)</summary>
    ''' <remarks></remarks>
    Protected Structure strNinzuuKey
        '施設
        Public intShisetsu As Integer       'PK
        '時間区分
        Public intTimeKbn As Integer        'PK
        '食種区分
        Public intShokushuKbn As Integer    'PK
        '献立枝番
        Public intKonEda As Integer         'PK
        '献立日
        Public strKonDate As String         'PK
    End Structure

    ''' <summary>
    ''' The helper is built after the base constructor and receives this object, so it can read this
    ''' print's state.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary>
    ''' Stores the print conditions; this must be called before fncOvrGetDataTable, which reads
    ''' nothing else to build its SQL.
    ''' </summary>
    Public Sub subSetCondition(
            ByVal prm_intShisetsuNo As Integer, _
            ByVal prm_strShisetsuNm As String, _
                                                                                                    ByVal prm_strDateS As String, _
                                                                                                    ByVal prm_strDateE As String, _
                                                                                                    ByVal prm_intShokushuNo As Integer, _
                                                                                                    ByVal prm_strShokushuNm As String, _
                                                                                                    ByVal prm_intSelNo As Integer, _
                                                                                                    ByVal prm_strSelNm As String, _
                                                                                                    ByVal prm_intTimeKbn() As Integer, _
                                                                                                    ByVal prm_blnAlrMark As Boolean)
        '-----------------------------------------------------------
        ' 機能      : 印刷条件を設定
        ' 返り値    :　
        ' 機能説明  :
        ' 備考      : 
        '-----------------------------------------------------------
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pro_srtCdtn.srtEda.intNo = prm_intSelNo
        pro_srtCdtn.srtEda.strNm = prm_strSelNm
        ' The array is kept by reference, not copied, so later changes to the caller's array are
        ' seen here.
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn
        ' The base meal count looked up next uses the facility number stored above, so that
        ' assignment must stay first.
        pro_srtCdtn.blnAlrMark = prm_blnAlrMark
        '基準食数
        pro_srtCdtn.kijun_shokusuu = pro_clsCom.fncGetSisetuKijunSsu(pro_srtCdtn.srtShisetsu.intNo)
    End Sub

    ''' <summary>
    ''' Builds the data source for the print; several steps create or fill work tables and must run
    ''' in the order shown.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        '-----------------------------------------------------------
        ' 機能      : データ取得
        ' 返り値    : フォームパラメータに設定されたデータソース
        ' 機能説明  : 
        ' 備考      : フォームをデザインモードで開けなくなるためコンストラクタでは呼ばないでください
        '-----------------------------------------------------------
        fncOvrGetDataTable = Nothing
        Const subNm As String = "fncOvrGetDataTable"

        'Common関数
        Dim clsCom As New clsCommon

        ' W_個人献立 must exist before fncGetDateNinzuu, which counts rows in it. W_使用量計算 must be
        ' filled before the main query, which reads it as UC.
        Try
            'W_個人献立，W_料理調理日作成
            pro_clsCom.subSetDayWkKojinTbl(pro_clsCom.fncGetSisetuNoHattyuGrp(pro_srtCdtn.srtShisetsu.intNo), _
                                           pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, False, True, False)
            ' Also reloads the resident class and cooking form arrays and their index tables as a
            ' side effect.
            pro_dt_Ninzuu = fncGetDateNinzuu()

            '使用量一時テーブルへの追加実行
            pro_clsCom.subInsUseRyoCalc(pro_srtCdtn.srtShisetsu.intNo, _
                                        pro_srtCdtn.srtDate.strS, _
                                        pro_srtCdtn.srtDate.strE, , , , , True)

            ' The shared WHERE builder gets alias "UC", so its conditions apply to W_使用量計算. A meal
            ' kind of 0 or less is passed as -1.
            Dim sqlDv As DataView
            Dim sqlWhere As String = ""             'Where句

            '条件を設定
            sqlWhere = pro_clsHPrintFunc.fncGetSqlWhereUseDate("UC", _
                                                               pro_srtCdtn.srtDate.strS, _
                                                               pro_srtCdtn.srtDate.strE, _
                                                       pro_srtCdtn.srtShisetsu.intNo, _
                                                       IIf(pro_srtCdtn.srtShokushu.intNo > 0, pro_srtCdtn.srtShokushu.intNo, -1), _
                                                       pro_srtCdtn.srtEda.intNo, _
                                                               pro_srtCdtn.intTimeKbn)

            'すべているデータを取得する
            Dim sqlText As String = ""

            sqlText = ""
            sqlText = sqlText & "SELECT UC.施設番号 " & vbCrLf
            sqlText = sqlText & ", UC.使用時間区分 [時間区分] " & vbCrLf
            sqlText = sqlText & ", UC.食種区分 " & vbCrLf
            sqlText = sqlText & ", SS.表示順 " & vbCrLf
            sqlText = sqlText & ", UC.献立枝番 " & vbCrLf
            sqlText = sqlText & ", UC.使用日 [献立日] " & vbCrLf
            sqlText = sqlText & ", KR.調理日内料理番号 [料理番号] " & vbCrLf
            sqlText = sqlText & ", KR.料理名 " & vbCrLf
            sqlText = sqlText & ", KR.料理名かな " & vbCrLf
            sqlText = sqlText & ", KR.調理形態大分類 " & vbCrLf
            sqlText = sqlText & ", KR.調理指示" & vbCrLf
            sqlText = sqlText & ", KR.明細数 " & vbCrLf
            sqlText = sqlText & ", UC.料理内表示番号" & vbCrLf
            sqlText = sqlText & ", UC.連番 " & vbCrLf
            sqlText = sqlText & ", UC.食品群 " & vbCrLf
            sqlText = sqlText & ", UC.食品コード " & vbCrLf
            sqlText = sqlText & ", UC.食品枝番 " & vbCrLf
            sqlText = sqlText & ", UC.熱損耗フラグ " & vbCrLf
            sqlText = sqlText & ", UC.一人分量単位 " & vbCrLf
            sqlText = sqlText & ", UC.一人分量 " & vbCrLf
            sqlText = sqlText & ", UC.一人分量g " & vbCrLf
            ' The CASE wrappers turn missing master rows into empty strings, so the display
            ' columns never hold DBNull.
            sqlText = sqlText & ", CASE WHEN SKS.食種名 IS NULL THEN '' ELSE SKS.食種名 END [食種名]" & vbCrLf
            sqlText = sqlText & ", CASE WHEN JKN.時間区分名正式 IS NULL THEN '' ELSE JKN.時間区分名正式 END [時間区分名正式]" & vbCrLf
            sqlText = sqlText & ", CASE WHEN JKN.時間区分略称 IS NULL THEN '' ELSE JKN.時間区分略称 END [時間区分略称]" & vbCrLf
            sqlText = sqlText & ", CASE WHEN KM.切り方名 IS NULL THEN '' ELSE KM.切り方名 END [切り方名]" & vbCrLf
            sqlText = sqlText & ", CASE WHEN SM.呼び名 IS NULL THEN '' ELSE SM.呼び名 END [呼び名]" & vbCrLf
            sqlText = sqlText & ", CASE WHEN SM.ひらがな IS NULL THEN '' ELSE SM.ひらがな END [ひらがな]" & vbCrLf
            ' The per-person unit number picks the matching unit name from M_食品. For example,
            ' 一人分量単位=2 gives SM.単位2, and numbers outside 1 to 4 give ''.
            sqlText = sqlText & ", CASE WHEN UC.一人分量単位=1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.一人分量単位=2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.一人分量単位=3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.一人分量単位=4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" & vbCrLf
            sqlText = sqlText & "  ELSE '' END [一人分量単位名] " & vbCrLf
            ' Gives the text '1' when the food itself appears in M_アレルギー食品 under an allergy item
            ' whose 表示フラグ is 1, and '0' otherwise.
            sqlText = sqlText & ", CASE WHEN EXISTS( " & vbCrLf
            sqlText = sqlText & "     SELECT MA.アレルギー項目コード FROM M_アレルギー食品 MA " & vbCrLf
            ' This piece has no vbCrLf; its trailing space and the next piece's leading spaces
            ' keep the SQL tokens apart, so keep them when editing.
            sqlText = sqlText & "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
            sqlText = sqlText & "     WHERE UC.食品群 = MA.食品群 AND UC.食品コード = MA.食品コード AND UC.食品枝番 = MA.食品枝番) " & vbCrLf
            sqlText = sqlText & "     THEN '1' ELSE '0' END [アレルギーフラグ] " & vbCrLf
            ' Same test for composite foods, checked through their component foods in M_複合食品.
            sqlText = sqlText & ", CASE WHEN EXISTS( " & vbCrLf
            sqlText = sqlText & "     SELECT MA.アレルギー項目コード FROM M_複合食品 FS " & vbCrLf
            sqlText = sqlText & "     INNER JOIN M_アレルギー食品 MA ON MA.食品群=FS.構成食品群 AND MA.食品コード=FS.構成食品コード AND MA.食品枝番=FS.構成食品枝番 " & vbCrLf
            sqlText = sqlText & "     INNER JOIN M_アレルギー項目 AK ON AK.アレルギー項目コード=MA.アレルギー項目コード AND AK.表示フラグ=1 "
            sqlText = sqlText & "     WHERE  UC.食品群 = FS.食品群 AND UC.食品コード = FS.食品コード AND UC.食品枝番 = FS.食品枝番) " & vbCrLf
            sqlText = sqlText & "     THEN '1' ELSE '0' END [複合食品アレルギーフラグ] " & vbCrLf
            sqlText = sqlText & ", CASE WHEN UC.使用量単位=1 THEN (CASE WHEN SM.単位1 IS NULL THEN '' ELSE SM.単位1 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.使用量単位=2 THEN (CASE WHEN SM.単位2 IS NULL THEN '' ELSE SM.単位2 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.使用量単位=3 THEN (CASE WHEN SM.単位3 IS NULL THEN '' ELSE SM.単位3 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.使用量単位=4 THEN (CASE WHEN SM.単位4 IS NULL THEN '' ELSE SM.単位4 END)" & vbCrLf
            sqlText = sqlText & "  ELSE '' END [使用量単位名] " & vbCrLf
            sqlText = sqlText & ", UC.使用量g1 " & vbCrLf
            sqlText = sqlText & ", UC.使用量g2 " & vbCrLf
            sqlText = sqlText & ", UC.使用量g3 " & vbCrLf
            sqlText = sqlText & ", UC.使用量g4 " & vbCrLf
            sqlText = sqlText & ", UC.使用量g5 " & vbCrLf
            ' When the conversion factor is NULL or the unit number is not 1 to 4, the factor is
            ' 1, so multiplying by it leaves the amount unchanged.
            sqlText = sqlText & ", CASE WHEN UC.使用量単位=1 THEN (CASE WHEN SM.換算1 IS NULL THEN 1 ELSE SM.換算1 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.使用量単位=2 THEN (CASE WHEN SM.換算2 IS NULL THEN 1 ELSE SM.換算2 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.使用量単位=3 THEN (CASE WHEN SM.換算3 IS NULL THEN 1 ELSE SM.換算3 END)" & vbCrLf
            sqlText = sqlText & "       WHEN UC.使用量単位=4 THEN (CASE WHEN SM.換算4 IS NULL THEN 1 ELSE SM.換算4 END)" & vbCrLf
            sqlText = sqlText & "  ELSE 1 END [使用量換算] " & vbCrLf
            ' {0} is the work-table prefix, filled in by String.Format after the WHERE clause is
            ' appended.
            sqlText = sqlText & " FROM [{0}W_使用量計算] UC " & vbCrLf
            sqlText = sqlText & " INNER JOIN [{0}W_料理調理日] KR " & vbCrLf
            sqlText = sqlText & "       ON UC.施設番号 = KR.施設番号" & vbCrLf
            sqlText = sqlText & "       AND UC.時間区分 = KR.時間区分" & vbCrLf
            sqlText = sqlText & "       AND UC.食種区分 = KR.食種区分" & vbCrLf
            sqlText = sqlText & "       AND UC.献立枝番 = KR.献立枝番" & vbCrLf
            sqlText = sqlText & "       AND UC.献立日   = KR.献立日" & vbCrLf
            ' UC.料理番号 is matched to the per-cooking-day dish number, which the SELECT returns
            ' under the name 料理番号.
            sqlText = sqlText & "       AND UC.料理番号 = KR.調理日内料理番号" & vbCrLf
            ' The INNER JOIN drops rows whose meal kind is not registered for the facility, and it
            ' supplies 表示順, the first sort key.
            sqlText = sqlText & " INNER JOIN M_施設食種 SS ON UC.施設番号 = SS.施設番号 AND UC.食種区分 = SS.食種区分" & vbCrLf
            ' LEFT JOINs keep usage rows that have no master row, which is why the name and unit
            ' columns fall back to ''.
            sqlText = sqlText & " LEFT JOIN M_食品 SM " & vbCrLf
            sqlText = sqlText & "       ON UC.食品群 = SM.食品群" & vbCrLf
            sqlText = sqlText & "       AND UC.食品コード = SM.食品コード" & vbCrLf
            sqlText = sqlText & "       AND UC.食品枝番 = SM.食品枝番" & vbCrLf
            sqlText = sqlText & " LEFT JOIN M_食種 SKS ON KR.食種区分 = SKS.食種区分" & vbCrLf
            ' The time master is joined on 使用時間区分, the same column returned as 時間区分.
            sqlText = sqlText & " LEFT JOIN M_時間区分 JKN  ON UC.使用時間区分 = JKN.時間区分" & vbCrLf
            sqlText = sqlText & " LEFT JOIN M_切り方 KM ON UC.切り方コード = KM.切り方コード" & vbCrLf
            ' The WHERE text is added before String.Format, so any curly brace in it would be read
            ' as a format placeholder.
            sqlText = sqlText & "WHERE " & sqlWhere

            sqlText = String.Format(sqlText, clsShard.pub_strWkPlace)

            ''項目を選択項目順に並び替え
            sqlDv = New DataView
            ' The rows are then sorted by meal kind display order, date, branch, time class, dish
            ' number and in-dish display number. This keeps each dish's foods together and in
            ' order, and ToTable copies them out in that order.
            sqlDv = pro_clsDb.fncGetQueryDataView(sqlText)

            '**料理、食品の順に並び替え**
            sqlDv.Sort = "表示順, 献立日, 献立枝番, 時間区分, 料理番号, 料理内表示番号"
            '予定献立食品，自由献立食品，料理詳細
            fncOvrGetDataTable = sqlDv.ToTable

            '使用量 W_料理調理日を作成
            pro_dv_ytissu = pro_clsCom.fncGetSsuDvEx(pro_srtCdtn.srtShisetsu.intNo, _
                                                     pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE, 0, 0, pro_srtCdtn.srtEda.intNo)

        Catch ue As clsShard.ThrowException
            ' Adds this class and method to the exception's call route and rethrows it, so the
            ' original error is kept.
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Wraps any other exception in the shared exception type and records where it
            ' occurred.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            '全ての一時テーブルを削除する
            Call clsCom.subDropWkTable(pro_strWTblName1)
            ' Both temporary tables are dropped whether the method succeeds or fails. They are not
            ' created here but by subMakeWkTbl_RyoNoInfo.
            Call clsCom.subDropWkTable(pro_strWTblName2)
        End Try
    End Function

    ''' <summary>
    ''' Writes header rows 1 to 3 at the columns held in the pro_intCol_* fields, using the names
    ''' stored by subSetCondition.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        '-----------------------------------------------------------
        ' 機能      : 印刷ヘッダー項目設定
        ' 返り値    : 
        ' 機能説明  :
        ' 備考      :
        '-----------------------------------------------------------
        Const subNm As String = "subOvrHeadItemSet"

        Try
            Dim row As Integer = 0
            '1行目
            row = 1

            ' Row 1 holds the title and the shading item.
            subHeadItemSetTitle(pro_intCol_title, row)

            '濃淡有
            If pro_GmnInfo.sgGmnNo = 25231 Then
                ' Screen number 25231 uses the _S variant of the shading header, and every other
                ' screen uses the plain one.
                Call subHeadItemSetOuin_S(pro_intCol_ouin, row, pro_intCol_ouin_offx)
            Else
                Call subHeadItemSetOuin(pro_intCol_ouin, row, pro_intCol_ouin_offx)
            End If

            '2行目
            row += 1
            subHeadItemSetItem(pro_intCol_shisetsu, row, pro_srtCdtn.srtShisetsu.strNm)

            ' Row 3 shares a row between the print date and the menu branch name.
            row += 1
            subHeadItemSetPrintDate(pro_intCol_print_date, row)
            subHeadItemSetItem(pro_intCol_sel, row, pro_srtCdtn.srtEda.strNm)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a print-setting entry with only its kind and dish name set.
    ''' </summary>
    Protected Function fncCreatePrintInfo(ByVal prm_strKonNm As String, _
                                          ByVal prm_intKbn As c_data_kbn) _
                                            As srtPrintInfo
        '-----------------------------------------------------------
        ' 機能      : 印字設定格納Listメソッド
        ' 返り値    : 
        ' 機能説明  : 
        ' 備考      : 
        '-----------------------------------------------------------
        Const subNm As String = "fncCreatePrintInfo"

        Try
            ' All other fields keep their default values (0, Nothing or False) until the caller
            ' fills them.
            Dim srt As srtPrintInfo
            With srt
                .intKbn = prm_intKbn
                '料理名
                .strKonNm = prm_strKonNm
            End With
            Return srt

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Splits a dish's cooking instructions into lines, stores them under the dish number and
    ''' returns the line count for page counting.
    ''' </summary>
    Protected Function fncGetChouriShijiInfo(ByVal prm_strChouriShiji As String, _
                                             ByVal prm_intRyoNo As Integer) _
                                             As Object
        '-----------------------------------------------------------
        ' 機能      : 料理仕じデータ格納(Collection)
        ' 返り値    : 
        ' 機能説明  : 
        ' 備考      : フォームの行オーバーフローも考慮する必要あり
        '-----------------------------------------------------------
        Const subNm As String = "fncGetChouriShijiInfo"

        Try
            ' Empty instructions return 0 and store nothing, so dishes without instructions add no
            ' lines to the page count.
            Dim intRet As Integer = 0
            '空白は格納しない→頁数のカウント時に必要なため
            If prm_strChouriShiji = "" Then Return intRet

            '取得した仕じを格納：料理毎
            Dim colChouriShiji As New ArrayList
            '料理指示を重複なく格納 
            Dim chouri_shiji() = pro_clsCom.fncGetNewLineText(prm_strChouriShiji, 32)
            '行オーバー分含めて格納
            For rCnt As Integer = 0 To chouri_shiji.Length - 1
                ' Every line returned by the split is kept, including lines that spill past the
                ' row limit.
                colChouriShiji.Add(chouri_shiji(rCnt))
            Next

            ' Hashtable.Add throws on a key it already holds, so each dish number can be stored
            ' only once while the table keeps its entries.
            pro_ListPrintInfo_Chouri.Add(prm_intRyoNo, colChouriShiji)

            ' For example, instructions split into three lines store three entries and return 3.
            intRet = colChouriShiji.Count

            ' The count comes back as an Integer boxed in the Object return type.
            Return intRet

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try

    End Function

    ''' <summary>
    ''' Reloads the resident class and cooking form masters, then counts W_個人献立 rows per facility,
    ''' time class, meal kind, branch, date, resident class and cooking form.
    ''' </summary>
    Private Function fncGetDateNinzuu() As DataTable
        Dim dtResult As DataTable = Nothing

        Try
            Dim clsDb As New clsDbMain

            '=============================================
            '入所者区分
            '-----
            pro_NyusyoshaInfo = Nothing
            Using dt As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_nyusyosya)
                ' ReDim with Count creates Count+1 slots. For example, 3 master rows give slots 0
                ' to 3, with data in slots 1 to 3.
                ReDim pro_NyusyoshaInfo(dt.Rows.Count)
                For rCnt As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(rCnt)
                    pro_NyusyoshaInfo(rCnt + 1).intNo = dt.Rows(rCnt).Item("入所者区分")
                    pro_NyusyoshaInfo(rCnt + 1).strName = dt.Rows(rCnt).Item("入所者区分名")
                    ' The index table is not cleared first, so codes from an earlier load stay
                    ' mapped unless the same code overwrites them.
                    pro_NyusyoshaInfo_Idx(pro_NyusyoshaInfo(rCnt + 1).intNo) = rCnt + 1
                    dr = Nothing
                Next
            End Using
            '-----

            '=============================================
            '調理形状
            '-----
            pro_ChokeiInfo = Nothing
            Using dt As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_chokei)
                ' The cooking form array is sized and filled the same way, with slot 0 left empty.
                ReDim pro_ChokeiInfo(dt.Rows.Count)
                For rCnt As Integer = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(rCnt)
                    pro_ChokeiInfo(rCnt + 1).intNo = dt.Rows(rCnt).Item("調理形状番号")
                    pro_ChokeiInfo(rCnt + 1).strName = dt.Rows(rCnt).Item("調理形状略称")
                    pro_ChokeiInfo_Idx(pro_ChokeiInfo(rCnt + 1).intNo) = rCnt + 1
                    dr = Nothing
                Next
            End Using
            '-----
            '=============================================

            Dim sqlSel As String = ""
            sqlSel = sqlSel & "SELECT" & vbCrLf
            sqlSel = sqlSel & "  WKK.施設番号" & vbCrLf
            sqlSel = sqlSel & ", WKK.時間区分" & vbCrLf
            sqlSel = sqlSel & ", WKK.食種区分" & vbCrLf
            sqlSel = sqlSel & ", WKK.献立枝番" & vbCrLf
            sqlSel = sqlSel & ", WKK.献立日" & vbCrLf
            sqlSel = sqlSel & ", WKK.入所者区分" & vbCrLf
            sqlSel = sqlSel & ", WKK.調理形状番号" & vbCrLf
            ' Counting cooking form numbers within each group gives the number of personal menu
            ' rows, which serves as the headcount for that combination.
            sqlSel = sqlSel & ", COUNT(WKK.調理形状番号) [件数]" & vbCrLf
            sqlSel = sqlSel & " FROM [{0}W_個人献立] AS WKK" & vbCrLf

            ' Only the work-table prefix is substituted here; the conditions are formatted
            ' separately.
            sqlSel = String.Format(sqlSel, clsShard.pub_strWkPlace)

            Dim sqlWhere As String = ""
            sqlWhere = sqlWhere & " WHERE" & vbCrLf
            sqlWhere = sqlWhere & " WKK.施設番号 = {0}" & vbCrLf
            ' A meal kind below 1 switches to a greater-than test. For example, 0 gives 食種区分 > 0,
            ' which selects every meal kind above 0; any other value selects only that kind.
            If pro_srtCdtn.srtShokushu.intNo < 1 Then
                sqlWhere = sqlWhere & " AND WKK.食種区分 > {1}" & vbCrLf
            Else
                sqlWhere = sqlWhere & " AND WKK.食種区分 = {1}" & vbCrLf
            End If
            sqlWhere = sqlWhere & " AND WKK.献立枝番 = {2}" & vbCrLf
            sqlWhere = sqlWhere & " AND WKK.献立日 BETWEEN '{3}' AND '{4}'"

            ' The date strings have single quotes doubled before they go inside quotes; the
            ' numbers are inserted as they are.
            sqlWhere = String.Format(sqlWhere, pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.srtEda.intNo, Replace(pro_srtCdtn.srtDate.strS, "'", "''"), Replace(pro_srtCdtn.srtDate.strE, "'", "''"))

            Dim sqlGroupBy As String = ""
            ' The GROUP BY lists every column that is not aggregated, which COUNT requires.
            sqlGroupBy = sqlGroupBy & " GROUP BY" & vbCrLf
            sqlGroupBy = sqlGroupBy & " WKK.[施設番号]" & vbCrLf
            sqlGroupBy = sqlGroupBy & ",WKK.[時間区分]" & vbCrLf
            sqlGroupBy = sqlGroupBy & ",WKK.[食種区分]" & vbCrLf
            sqlGroupBy = sqlGroupBy & ",WKK.[献立枝番]" & vbCrLf
            sqlGroupBy = sqlGroupBy & ",WKK.[献立日]" & vbCrLf
            sqlGroupBy = sqlGroupBy & ",WKK.[入所者区分]" & vbCrLf
            sqlGroupBy = sqlGroupBy & ",WKK.[調理形状番号]" & vbCrLf

            Dim sqlOrderBy As String = ""
            sqlOrderBy = sqlOrderBy & " ORDER BY" & vbCrLf
            sqlOrderBy = sqlOrderBy & " WKK.[施設番号]" & vbCrLf
            sqlOrderBy = sqlOrderBy & ",WKK.[時間区分]" & vbCrLf
            sqlOrderBy = sqlOrderBy & ",WKK.[食種区分]" & vbCrLf
            sqlOrderBy = sqlOrderBy & ",WKK.[献立枝番]" & vbCrLf
            sqlOrderBy = sqlOrderBy & ",WKK.[献立日]" & vbCrLf
            sqlOrderBy = sqlOrderBy & ",WKK.[入所者区分]" & vbCrLf
            sqlOrderBy = sqlOrderBy & ",WKK.[調理形状番号]" & vbCrLf

            '食種→時間区分→料理番号順
            Using dt As DataTable = clsDb.fncGetQueryData(sqlSel & sqlWhere & sqlGroupBy & sqlOrderBy)
                ' The result becomes pro_dt_Ninzuu in fncOvrGetDataTable.
                Return dt
            End Using


        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function
    ''' <summary>
    ''' Creates two keyed temporary tables holding the highest dish number per menu slot and the
    ''' highest in-dish display number per dish, from T_献立予定食品 filtered by the caller's condition.
    ''' </summary>
    Protected Sub subMakeWkTbl_RyoNoInfo(ByVal prm_strWhere As String)
        Const subNm As String = "subMakeWkTbl_RyoNoInfo"

        Try
            Dim clsCom As New clsCommon
            Dim clsDb As New clsDbMain

            ' Each statement is added by increasing the counter and resizing the array. The
            ' counter starts at -1, so the first statement lands at index 0.
            Dim intCtr As Integer = -1 'ｶｳﾝﾀｰ

            '一時テーブルを削除する
            clsCom.subDropWkTable(pro_strWTblName1)
            ' Both tables are dropped first, so CREATE does not fail when a previous run left them
            ' behind.
            clsCom.subDropWkTable(pro_strWTblName2)

            '作成Sql
            Dim mSql() As String = Nothing
            intCtr = -1

            'W_TEMP_最大料理番号
            intCtr += 1
            ReDim Preserve mSql(intCtr)
            ' The column sizes and NOT NULL rules must fit the values the INSERTs copy from
            ' T_献立予定食品.
            mSql(intCtr) = "CREATE TABLE [{0}]( "
            '枝番・時間区分・料理内表示番号は不要
            mSql(intCtr) &= vbTab & "[施設番号] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[献立日] [nvarchar](8) NOT NULL, "
            mSql(intCtr) &= vbTab & "[食種区分] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[献立枝番] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[時間区分] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[最大料理番号] [smallint] NOT NULL "
            mSql(intCtr) &= ") "
            mSql(intCtr) = String.Format(mSql(intCtr), pro_strWTblName1)

            'ALTER TABLE ...
            intCtr += 1
            ReDim Preserve mSql(intCtr)
            ' The key uses the same columns as the INSERT's GROUP BY, so each group gives exactly
            ' one row and no key clash.
            mSql(intCtr) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
            mSql(intCtr) &= "PRIMARY KEY(施設番号, 献立日, 食種区分, 献立枝番, 時間区分)"
            mSql(intCtr) = String.Format(mSql(intCtr), pro_strWTblName1)

            'W_TEMP_最大料理内表示番号
            intCtr += 1
            ReDim Preserve mSql(intCtr)
            mSql(intCtr) = "CREATE TABLE [{0}]( "
            mSql(intCtr) &= vbTab & "[施設番号] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[献立日] [nvarchar](8) NOT NULL, "
            mSql(intCtr) &= vbTab & "[食種区分] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[献立枝番] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[時間区分] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[料理番号] [smallint] NOT NULL, "
            mSql(intCtr) &= vbTab & "[最大料理内表示番号] [smallint] NOT NULL "
            mSql(intCtr) &= ") "
            mSql(intCtr) = String.Format(mSql(intCtr), pro_strWTblName2)

            'ALTER TABLE ...
            intCtr += 1
            ReDim Preserve mSql(intCtr)
            mSql(intCtr) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] "
            mSql(intCtr) &= "PRIMARY KEY(施設番号, 献立日, 食種区分, 献立枝番, 時間区分, 料理番号)"
            mSql(intCtr) = String.Format(mSql(intCtr), pro_strWTblName2)

            intCtr += 1
            ReDim Preserve mSql(intCtr)
            ' Stores the largest 料理番号 for each facility, date, meal kind, branch and time class.
            mSql(intCtr) = "INSERT INTO [{0}] " & vbCrLf
            mSql(intCtr) &= "SELECT 施設番号, 献立日, 食種区分, 献立枝番, 時間区分, MAX(料理番号) [最大料理番号] " & vbCrLf
            mSql(intCtr) &= "      FROM T_献立予定食品 " & vbCrLf
            ' The caller's condition is spliced in before String.Format, so it must not contain
            ' curly braces and must use column names of T_献立予定食品.
            mSql(intCtr) &= "      WHERE " & prm_strWhere & vbCrLf
            mSql(intCtr) &= "         GROUP BY 施設番号, 献立日, 食種区分, 献立枝番, 時間区分 " & vbCrLf
            mSql(intCtr) = String.Format(mSql(intCtr), pro_strWTblName1)

            intCtr += 1
            ReDim Preserve mSql(intCtr)
            ' Stores the largest 料理内表示番号 for each dish within the same menu slot.
            mSql(intCtr) = "INSERT INTO [{0}] " & vbCrLf
            mSql(intCtr) &= "SELECT 施設番号,  献立日, 食種区分,  献立枝番, 時間区分, 料理番号 , MAX(料理内表示番号) [最大料理内表示番号] " & vbCrLf
            mSql(intCtr) &= "      FROM T_献立予定食品 " & vbCrLf
            mSql(intCtr) &= "      WHERE " & prm_strWhere & vbCrLf
            mSql(intCtr) &= "         GROUP BY 施設番号, 献立日, 食種区分, 献立枝番, 時間区分, 料理番号 " & vbCrLf
            ' The statements run in array order: create, add key, then insert. Each INSERT needs
            ' its table and key already in place.
            mSql(intCtr) = String.Format(mSql(intCtr), pro_strWTblName2)

            'SQLを実行する
            Call clsDb.fncDbExec(mSql, "", Nothing, 1, 10)

        Catch ue As clsShard.ThrowException
            ue.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

End Class
