' Prints master-table listings (suppliers, origins, cut styles, allergy items, holidays and
' similar code lists, as well as the system settings, standard values and facilities) into a
' report sheet. The path depends on pro_printNo. fncOvrInitBefore picks the data kind and column
' names. subOvrHeadItemSet fills pri_srtList with the layout for the report and writes the
' headings. fncOvrGetDataTable loads the rows, and subOvrDataSet writes them into cells. Simple
' lists go one record per row from the column names in pri_strColumn. The system, standard-value
' and facility prints query further tables and place values at fixed cells or named keys. The data
' path needs the state that the earlier steps leave in pri_datakind, pri_strColumn and
' pri_srtList.
Option Explicit On

Imports System.Data.SqlServerCe

''' <summary>
''' Every per-report decision in this class is keyed on pro_printNo. The layout enums at the end of
''' the class hold the row and column numbers that the cell writes depend on.
''' </summary>
Public Class clsPrintMasList
    Inherits clsBasePrint

    ''' <summary>
    ''' データ区分
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_datakind As clsEnum.e_data_kind

    ''' <summary>
    ''' 列名
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_strColumn() As String

    ''' <summary>
    ''' 文言
    ''' </summary>
    ''' <remarks></remarks>
    Private Const pri_GyunyuTrue_Mongon As String = "献立プラン／献立原案で牛乳を標準で付ける"
    ''' <summary>
    ''' The system print picks one of these two texts by sys_inf.milk_flg.
    ''' </summary>
    Private Const pri_GyunyuFalse_Mongon As String = "献立プラン／献立原案で牛乳を標準で付けない"
    ''' <summary>
    ''' The system print writes one of these size texts over the numeric paper-size value for A4, A3
    ''' or B4.
    ''' </summary>
    Private Const pri_SizuA4_Mongon As String = "A4"
    Private Const pri_SizuA3_Mongon As String = "A3"
    Private Const pri_SizuB4_Mongon As String = "B4"
    ''' <summary>
    ''' The system print picks one of these two texts by sys_inf.netu.
    ''' </summary>
    Private Const pri_NetuTrue_Mongon As String = "熱損耗を加味する"
    Private Const pri_NetuFalse_Mongon As String = "熱損耗を加味しない"
    ''' <summary>
    ''' Passed as both color arguments on every cell write in this class.
    ''' </summary>
    Private Const FORECOLOR_NOCHANGE As AdvanceSoftware.VBReport7.xlColor = AdvanceSoftware.VBReport7.xlColor.Automatic   '色変更なし
    ''' <summary>
    ''' Stays an empty string in the shown code, so the m_netu query in the system print passes an
    ''' empty filter.
    ''' </summary>
    Private pri_strWhere As String = ""
    Private Const pri_G_Mongon As String = "ｇ"
    Private Const pri_PFC_Mongon As String = "％"
    Private Const pri_Kanzan_shokuin_Mongon As String = "職員の換算率を使用"
    Private Const pri_Kanzan_gakunen_Mongon As String = "各学年の換算率を使用"
    ''' <summary>
    ''' Mark written into a flag column when the stored value is True. A False value leaves the cell
    ''' unwritten.
    ''' </summary>
    Private Const pri_ON_Mongon As String = "レ"

    Private Const pri_BunruiHeader As String = "分類項目名"

    ''' <summary>
    ''' 条件
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_srtCdtn As srtCdtn

    ''' <summary>
    ''' 印刷用構造体
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_srtList As srtList

    ''' <summary>
    ''' クラスのコンストラクタ
    ''' </summary>
    ''' <param name="prm_form">フォーム</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        ' All setup goes to the base print class. The data kind, column names and layout are
        ' filled in later by fncOvrInitBefore and subOvrHeadItemSet.
        MyBase.New(prm_form)
    End Sub

    ''' <summary>
    ''' 月コンボ選択項目セット
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal strYear As String)
        ' Stores the year used by the holiday print. The year feeds both the holiday filter in
        ' fncOvrGetDataTable and the year label in subOvrHeadItemSet, so it must be set before
        ' those run.
        Me.pri_srtCdtn.strYear = strYear
    End Sub

    ''' <summary>
    ''' オーバーロード  初期処理（スプレッド設定後動作する処理）
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        ' The override only calls subSetDataInfo, so pri_datakind and pri_strColumn are ready
        ' before the data table is fetched or written.
        Try

            subSetDataInfo()

            Return True

        Catch ex As clsShard.ThrowException
            ' Same error pattern as in every method of this class: a ThrowException gets this
            ' class and method appended to its path and is rethrown. Any other exception is
            ' wrapped in a new ThrowException that carries the original message, the inner
            ' exception and this method's location.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                           System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 対象データ種類、列数をセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetDataInfo()

        Try
            ' Chooses the data kind for the fetch. For list-style prints it also chooses the
            ' column names. These names serve as both the DataTable column names read in
            ' subOvrDataSet and the header text, so each one must match a column that
            ' fncGetTblData returns for that data kind.
            Select Case pro_printNo
                ' The system, facility and standard-value prints leave pri_strColumn unset,
                ' because subOvrDataSet writes those prints from their own queries and not by
                ' column name.
                Case clsEnum.e_gmn_prt_no.p_System                  ' Systemマスタ
                    pri_datakind = clsEnum.e_data_kind.m_system

                Case clsEnum.e_gmn_prt_no.p_Sisetu                  '施設マスタ
                    pri_datakind = clsEnum.e_data_kind.m_sisetsu

                Case clsEnum.e_gmn_prt_no.p_Kijun                   '基準値マスタ
                    pri_datakind = clsEnum.e_data_kind.m_kijunchi

                Case clsEnum.e_gmn_prt_no.p_Gyousha                 '業者マスタ
                    pri_datakind = clsEnum.e_data_kind.m_gyousha
                    ' ReDim with upper bound 17 gives 18 names. Each name at index i is written to
                    ' sheet column i + 1, so this list fills columns 1 to 18, which matches
                    ' c_list_gyousha.col_max.
                    ReDim pri_strColumn(17)
                    pri_strColumn(0) = "業者コード"
                    pri_strColumn(1) = "業者名"
                    pri_strColumn(2) = "業者略称"
                    ' The seven weekday columns and 休 are flag columns: subOvrDataSet writes a
                    ' mark for True and leaves the cell empty for False.
                    pri_strColumn(3) = "月"
                    pri_strColumn(4) = "火"
                    pri_strColumn(5) = "水"
                    pri_strColumn(6) = "木"
                    pri_strColumn(7) = "金"
                    pri_strColumn(8) = "土"
                    pri_strColumn(9) = "日"
                    pri_strColumn(10) = "休"
                    pri_strColumn(11) = "電話番号"
                    pri_strColumn(12) = "FAX番号"
                    pri_strColumn(13) = "郵便番号"
                    pri_strColumn(14) = "住所"
                    pri_strColumn(15) = "担当者名"
                    pri_strColumn(16) = "メールアドレス"
                    pri_strColumn(17) = "備考"

                Case clsEnum.e_gmn_prt_no.p_Sanchi                  '産地マスタ
                    pri_datakind = clsEnum.e_data_kind.m_sanchi
                    ' Three names, for columns 1 to 3. This matches c_list.col3_max, which
                    ' subSetDataList assigns to this print.
                    ReDim pri_strColumn(2)
                    pri_strColumn(0) = "産地コード"
                    pri_strColumn(1) = "産地名"
                    pri_strColumn(2) = "産地略称"

                Case clsEnum.e_gmn_prt_no.p_Kirikata                '切り方マスタ
                    pri_datakind = clsEnum.e_data_kind.m_kirikata
                    ReDim pri_strColumn(1)
                    pri_strColumn(0) = "切り方コード"
                    pri_strColumn(1) = "切り方名"

                Case clsEnum.e_gmn_prt_no.p_Allergy                 'アレルギー項目マスタ
                    pri_datakind = clsEnum.e_data_kind.m_arlkmk
                    ReDim pri_strColumn(2)
                    pri_strColumn(0) = "アレルギー項目コード"
                    pri_strColumn(1) = "アレルギー項目名"
                    ' The header for this flag column is later written over with "表示" in
                    ' subOvrHeadItemSet.
                    pri_strColumn(2) = "表示フラグ"

                Case clsEnum.e_gmn_prt_no.p_KozukeTani              '個付単位マスタ
                    pri_datakind = clsEnum.e_data_kind.m_kozuke
                    ReDim pri_strColumn(1)
                    pri_strColumn(0) = "個付単位コード"
                    pri_strColumn(1) = "個付単位名"

                Case clsEnum.e_gmn_prt_no.p_ShokuhinGun             '食品群マスタ
                    pri_datakind = clsEnum.e_data_kind.m_shokuhingun
                    ReDim pri_strColumn(1)
                    pri_strColumn(0) = "食品群"
                    pri_strColumn(1) = "食品群名"

                Case clsEnum.e_gmn_prt_no.p_Holiday                 '休日マスタ
                    pri_datakind = clsEnum.e_data_kind.m_holiday
                    ' The two date names get "/" separators in subOvrDataSet, so these columns
                    ' must hold at least 8 characters.
                    ReDim pri_strColumn(3)
                    pri_strColumn(0) = "休日コード"
                    pri_strColumn(1) = "休日名"
                    pri_strColumn(2) = "休日開始年月日"
                    pri_strColumn(3) = "休日終了年月日"

                Case clsEnum.e_gmn_prt_no.p_ShouBunrui         '週報分類
                    ' The two 基準値 columns are written as formatted numbers, and the two flag
                    ' columns are written as marks.
                    ReDim pri_strColumn(5)
                    pri_strColumn(0) = "週報分類コード"
                    pri_strColumn(1) = "週報分類名"
                    pri_strColumn(2) = "基準値1"
                    pri_strColumn(3) = "基準値2"
                    pri_strColumn(4) = "パン麺フラグ"
                    pri_strColumn(5) = "小麦粉製品フラグ"
                    pri_datakind = clsEnum.e_data_kind.m_shuuhouBun

                Case clsEnum.e_gmn_prt_no.p_KisoShnList    '食品構成一覧
                    ' Seven 基準値 columns follow the code and name, which gives 9 columns in all and
                    ' matches c_list_ShnKsi.col_max.
                    ReDim pri_strColumn(8)
                    pri_strColumn(0) = "食品構成コード"
                    pri_strColumn(1) = "食品構成名"
                    pri_strColumn(2) = "基準値1"
                    pri_strColumn(3) = "基準値2"
                    pri_strColumn(4) = "基準値3"
                    pri_strColumn(5) = "基準値4"
                    pri_strColumn(6) = "基準値5"
                    pri_strColumn(7) = "基準値6"
                    pri_strColumn(8) = "基準値7"
                    pri_datakind = clsEnum.e_data_kind.m_shnksi

                Case clsEnum.e_gmn_prt_no.p_ShiharaiBunrui '支払分類
                    ReDim pri_strColumn(1)
                    pri_strColumn(0) = "支払分類コード"
                    pri_strColumn(1) = "支払分類名"
                    pri_datakind = clsEnum.e_data_kind.m_shiharai

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                           System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' ページフォーマットイベント
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrPageFormat()
        Try
            ' Only the allergy print changes widths: subSetColumnWidth gets column 2 with width 35
            ' and column 3 with width 15.
            If pro_printNo = clsEnum.e_gmn_prt_no.p_Allergy Then    'アレルギー項目マスタ
                subSetColumnWidth(2, 35)
                subSetColumnWidth(3, 15)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                          System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' オーバーロード フォームのデータグリッドより表示・印刷するデータを取得しデータテーブルを返す
    ''' </summary><returns>フォームのデータグリッドの表示・印刷するデータをコピーしたデータテーブル</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Dim strWhere As String = ""
        Try
            ' Only the holiday print is filtered. Val reads the leading digits of the stored year,
            ' so "5" gives "休日年度=5", "12x" gives "休日年度=12" and an empty string gives "休日年度=0".
            If pro_printNo = clsEnum.e_gmn_prt_no.p_Holiday Then    '休日マスタ
                strWhere = "休日年度=" & CStr(Val(Me.pri_srtCdtn.strYear))
            End If
            ' The data kind comes from subSetDataInfo, so that method must have run first. Every
            ' other argument except the filter and the database kind is passed empty.
            Return pro_clsDb.fncGetTblData(pri_datakind, "", strWhere, "", "", "", clsEnum.e_db_kind.kihon)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                           System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' オーバーロード  与えられたデータテーブルを基にスプレッド設定をする
    ''' </summary>
    ''' <param name="prm_dt">データを設定するデータテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)
        Dim i_Row As Integer
        Dim i_Col As Integer
        Dim i_DtTblRow As Integer
        Dim wk_YYYYMMDD As String

        Dim keta As Integer()
        Dim dtKijun As System.Data.DataTable   '施設区分テーブル
        Dim K As Integer
        Dim L As Integer
        Dim K2 As Integer
        Dim a_kozuke As String              '設定個付
        Dim underUp As Integer
        Dim underDown As Integer
        Dim sisetu_name() As String            '施設区分名
        Dim sisetu_code() As Integer           '施設区分
        Dim SisCnt As Integer                  '施設区分数
        Dim dtSisetu As DataTable
        Dim dtGakunen As DataTable
        Dim gakunen_code As Integer
        Dim kozuke_set_where As String
        Dim dt_kozuke As DataTable
        Dim a_gakunen As String
        Dim under_code As Integer

        Dim dt As DataTable
        Dim dt2 As DataTable
        Dim dt3 As DataTable

        Dim db_Val As Double
        Dim dec_Val As Decimal

        Dim int_i As Integer
        Dim int_j As Integer
        Dim int_k As Integer

        Dim whereGakunen As String

        Try
            ' There are four paths. List prints write one record per row by column name. The
            ' system print fills named keys. The standard-value print builds a grid of facility
            ' categories against nutrient values. The facility print writes a six-row block per
            ' facility.
            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_KisoShnList, _
                    clsEnum.e_gmn_prt_no.p_ShouBunrui, _
                    clsEnum.e_gmn_prt_no.p_Allergy, _
                    clsEnum.e_gmn_prt_no.p_Sanchi, _
                    clsEnum.e_gmn_prt_no.p_Kirikata, _
                    clsEnum.e_gmn_prt_no.p_Gyousha, _
                    clsEnum.e_gmn_prt_no.p_KozukeTani, _
                    clsEnum.e_gmn_prt_no.p_ShokuhinGun, _
                    clsEnum.e_gmn_prt_no.p_Holiday, _
                    clsEnum.e_gmn_prt_no.p_KinmuBunrui, _
                    clsEnum.e_gmn_prt_no.p_BunruiKoumoku, _
                    clsEnum.e_gmn_prt_no.p_ShiharaiBunrui

                    ' Each row of the fetched table becomes one sheet row. The loop relies on
                    ' pri_strColumn from subSetDataInfo and on row_max and row_start_item from
                    ' subSetDataList.
                    For i_DtTblRow = 0 To prm_dt.Rows.Count - 1

                        '改ページ
                        If pro_intRowCnt = pri_srtList.row_max Then
                            subNewPage("Sheet1")
                        End If

                        ' Columns are taken in pri_strColumn order. Name index i goes to sheet
                        ' column i + 1, so the code column lands in column 1.
                        For i_Col = 0 To pri_strColumn.Length - 1
                            ' The sheet row is the list's first data row plus the running count.
                            ' For example, in the generic list with a count of 0, the row is 5 + 0
                            ' = 5, just under the headings on row 4.
                            i_Row = pri_srtList.row_start_item + pro_intRowCnt

                            ' The column name, not its position, decides the cell format. Renaming
                            ' an entry in pri_strColumn therefore changes both the column read and
                            ' how it is shown.
                            Select Case pri_strColumn(i_Col)
                                Case "月", "火", "水", "木", "金", "土", "日", "休", "パン麺フラグ", "小麦粉製品フラグ", "表示フラグ"
                                    ' The stored value is compared with True. Only True writes the
                                    ' mark, so False leaves the cell empty.
                                    If prm_dt.Rows(i_DtTblRow).Item(pri_strColumn(i_Col)) = True Then
                                        subDataItemSet(i_Col + 1, i_Row, pri_ON_Mongon, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                                    End If

                                ' These numeric columns get subCellFormat with argument 2 before
                                ' the value is written. The value goes through its string form so
                                ' that Double.Parse produces a Double for the numeric overload of
                                ' subDataItemSet.
                                Case "基準値1", "基準値2", "基準値3", "基準値4", "基準値5", "基準値6", "基準値7"
                                    subCellFormat(i_Col + 1, i_Row, i_Col + 1, i_Row, 2)
                                    subDataItemSet(i_Col + 1, i_Row, Double.Parse(CStr(prm_dt.Rows(i_DtTblRow).Item(pri_strColumn(i_Col)))), FORECOLOR_NOCHANGE)

                                Case "休日開始年月日", "休日終了年月日"
                                    ' Reads the stored value as text and joins characters 1 to 4,
                                    ' 5 to 6 and 7 to 8 with "/". For example, "12345678" becomes
                                    ' "1234/56/78". A value shorter than 8 characters makes
                                    ' Substring throw, and the error is wrapped by the handler
                                    ' below.
                                    wk_YYYYMMDD = prm_dt.Rows(i_DtTblRow).Item(pri_strColumn(i_Col)).ToString.Substring(0, 4) & "/" & _
                                                  prm_dt.Rows(i_DtTblRow).Item(pri_strColumn(i_Col)).ToString.Substring(4, 2) & "/" & _
                                                  prm_dt.Rows(i_DtTblRow).Item(pri_strColumn(i_Col)).ToString.Substring(6, 2)
                                    subDataItemSet(i_Col + 1, i_Row, wk_YYYYMMDD, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)

                                Case Else
                                    ' Every other column is written as its plain string form.
                                    subDataItemSet(i_Col + 1, i_Row, prm_dt.Rows(i_DtTblRow).Item(pri_strColumn(i_Col)).ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                            End Select
                        Next

                        ' The count goes up once per record, after all its columns are written, so
                        ' the page-break test and the row position stay in step.
                        pro_intRowCnt = pro_intRowCnt + 1

                        ' When the progress step returns False, output stops and the records after
                        ' it are not written.
                        If fncPrgrsBarCountUp() = False Then Exit Sub
                    Next

                ' This path first copies pro_srtPrmkey_Form into pro_srtPrmkey. subSetSystemInf
                ' then fills its sys_inf from that. Every value below is written to a named key
                ' such as "**栄養士名" and not to a row or column.
                Case clsEnum.e_gmn_prt_no.p_System                  ' Systemマスタ

                    '-----------------------------------------------------------
                    ' マスタメンテナンス画面の値を合わせるための処理
                    '-----------------------------------------------------------
                    pro_srtPrmkey = Me.pro_srtPrmkey_Form

                    '-----------------------------------------------------------
                    '   調理支給システム結果情報構造体にデータセット
                    '-----------------------------------------------------------
                    pro_clsCom.subSetSystemInf(pro_srtPrmkey)

                    '-----------------------------------------------------------
                    '   システムマスタ基本情報
                    '-----------------------------------------------------------
                    subDataItemSet("**シリアルNo", pro_srtPrmkey.sys_inf.serial_no)
                    subDataItemSet("**栄養士名", pro_srtPrmkey.sys_inf.eiyoushi)    'システム.栄養士名
                    subDataItemSet("**所有者名", pro_srtPrmkey.sys_inf.shoyusha)    'システム.所有者名

                    '** 都道府県マスタより対応する都道府県名取得 **
                    Dim action() As String = pro_clsCom.fncGetTodofukenList()
                    subDataItemSet("**都道府県名", action(pro_srtPrmkey.sys_inf.todofuken))     'システム.都道府県番号
                    subDataItemSet("**所在地", pro_srtPrmkey.sys_inf.shozaichi)           'システム.所在地


                    ' Each tax rate goes through fncHasuShori with mode kirisute and 0 digits. The
                    ' result is then formatted with "0", so the key gets a whole number.
                    Dim d_Percent As Decimal
                    '消費税
                    d_Percent = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, pro_srtPrmkey.sys_inf.tax_rate(1), 0)
                    '消費税を表示
                    subDataItemSet("**消費税", d_Percent.ToString("0"))

                    '消費税2
                    d_Percent = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, pro_srtPrmkey.sys_inf.tax_rate(2), 0)
                    '消費税を表示
                    subDataItemSet("**消費税2", d_Percent.ToString("0"))


                    '標準値
                    If pro_srtPrmkey.sys_inf.milk_flg = True Then
                        subDataItemSet("**牛乳標準チェック", pri_GyunyuTrue_Mongon)
                    Else
                        subDataItemSet("**牛乳標準チェック", pri_GyunyuFalse_Mongon)
                    End If


                    subDataItemSet("**牛乳番号", pro_srtPrmkey.sys_inf.milk_ryo_no)

                    ' The numeric size is written first. The Select below writes the text over it
                    ' for A4, A3 and B4, so any other size value stays as the number.
                    subDataItemSet("**サイズ", CStr(pro_srtPrmkey.sys_inf.paper_size))

                    Select Case pro_srtPrmkey.sys_inf.paper_size

                        Case clsEnum.e_paper_size.size_A4
                            subDataItemSet("**サイズ", pri_SizuA4_Mongon)

                        Case clsEnum.e_paper_size.size_A3
                            subDataItemSet("**サイズ", pri_SizuA3_Mongon)

                        Case clsEnum.e_paper_size.size_B4
                            subDataItemSet("**サイズ", pri_SizuB4_Mongon)
                    End Select

                    subDataItemSet("**倍率", pro_srtPrmkey.sys_inf.paper_ritsu)

                    subDataItemSet("**プリンター名", pro_srtPrmkey.sys_inf.printer_name)

                    If pro_srtPrmkey.sys_inf.netu = True Then
                        subDataItemSet("**熱損耗", pri_NetuTrue_Mongon)
                    Else
                        subDataItemSet("**熱損耗", pri_NetuFalse_Mongon)
                    End If
                    '----------------------------------------------------------------------------------------
                    ' 　献立区分状況保持情報　２）料理区分（Ｒ_ShkmKbnRyourKbn - Ins_ShkmKbnRyourKbnInf)
                    '   4件 (１_材料２_調味料３_その他４_添え物)
                    '----------------------------------------------------------------------------------------
                    Dim dtRyouKbn As DataTable                                  ' データセット用テーブル
                    Dim nRecCnt As Integer                       ' レコードカウンタ

                    ' Each row of m_ryokbn fills a key built from its code. For example, code 3
                    ' fills "**料理区分名3", so the print has a key for each code present in the table.
                    dtRyouKbn = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryokbn, "", "", "", "", "", clsEnum.e_db_kind.kihon)
                    Dim ryouCode As Integer
                    Try
                        For nRecCnt = 0 To dtRyouKbn.Rows.Count - 1
                            ryouCode = CInt(dtRyouKbn.Rows(nRecCnt).Item("料理区分"))
                            subDataItemSet("**料理区分名" & CStr(ryouCode), dtRyouKbn.Rows(nRecCnt).Item("料理区分名").ToString)
                        Next
                    Finally
                        ' The Finally disposes the table even if a write fails. The outer handler
                        ' still wraps or rethrows the error.
                        If dtRyouKbn Is Nothing = False Then dtRyouKbn.Dispose()
                    End Try

                    '----------------------------------------------------------------------------------------
                    ' 　献立区分状況保持情報　３）献立枝番（Ｒ_ShkmKbnEda - Ins_ShkmKbnEdaInf)
                    '
                    '----------------------------------------------------------------------------------------
                    Dim dtEda As DataTable                   ' データセット用テーブル

                    ' Same pattern as the 料理区分 loop: each m_eda row fills "**献立枝番名" followed by
                    ' its 献立枝番 value.
                    dtEda = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eda, "", "", "", "", "", clsEnum.e_db_kind.kihon)
                    Dim edaCode As Integer
                    Try
                        '   レコード取得(m_eda)
                        For nRecCnt = 0 To dtEda.Rows.Count - 1
                            edaCode = CInt(dtEda.Rows(nRecCnt).Item("献立枝番"))
                            subDataItemSet("**献立枝番名" & CStr(edaCode), dtEda.Rows(nRecCnt).Item("献立枝番名").ToString)
                        Next
                    Finally
                        If dtEda Is Nothing = False Then dtEda.Dispose()
                    End Try
                    Dim dtNetu As DataTable    ' データセット用テーブル
                    Dim netuBng As Integer
                    Dim netuRtu As Decimal

                    '   レコード取得(m_netu)
                    dtNetu = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_netu, "", pri_strWhere, "", "", "", clsEnum.e_db_kind.kihon)
                    ' Each m_netu row fills a name key and a rate key suffixed with its 熱損耗番号.
                    Try
                        For int_i = 0 To dtNetu.Rows.Count - 1
                            netuBng = CInt(dtNetu.Rows(int_i).Item("熱損耗番号"))
                            subDataItemSet("**熱損耗名" & CStr(netuBng), dtNetu.Rows(int_i).Item("熱損耗名").ToString)
                            ' With the netu flag on, the stored rate goes through fncHasuShori
                            ' with mode kirisute and 1 digit and is shown with "0.0". With the
                            ' flag off, every rate key shows "100.0" whatever the table holds.
                            If pro_srtPrmkey.sys_inf.netu = True Then
                                netuRtu = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kirisute, CDec(dtNetu.Rows(int_i).Item("熱損耗率")), 1)
                                subDataItemSet("**熱損耗率" & CStr(netuBng), netuRtu.ToString("0.0"))
                            Else
                                subDataItemSet("**熱損耗率" & CStr(netuBng), "100.0")
                            End If
                        Next
                    Finally
                        If dtNetu Is Nothing = False Then dtNetu.Dispose()
                    End Try

                    ' The system print counts one progress step for the whole sheet.
                    If fncPrgrsBarCountUp() = False Then Exit Sub

                Case clsEnum.e_gmn_prt_no.p_Kijun                   '基準値マスタ

                    ' The facility category count sets the grid width, and the nutrient count sets
                    ' the grid height. Category j uses value column 2 + 2j and unit column 3 + 2j,
                    ' and nutrient k uses row 9 + k, matching c_list_kijun.
                    Dim Scount2 As Integer = 0                '施設数やインデックス用
                    Dim Icount2 As Integer = 0                '栄養価数やインデックス用
                    Dim intCol() As Integer
                    Dim sisaCode() As Integer
                    Dim eiyoCode() As Integer

                    '施設区分データ取得
                    dt = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetu_kbn, "", "", "", "", "", clsEnum.e_db_kind.kihon)
                    Try
                        ' With zero categories, ReDim to -1 gives empty arrays. The 基準値 query
                        ' below is then skipped by the Scount2 > 0 check.
                        Scount2 = dt.Rows.Count
                        ReDim sisaCode(Scount2 - 1)
                        ReDim intCol(Scount2 - 1)

                        For int_i = 0 To dt.Rows.Count - 1

                            ' Category names go on row 4 (row_sisetu). For example, the third
                            ' category (int_i = 2) goes to column 6.
                            subDataItemSet(2 + int_i * 2, 4, dt.Rows(int_i).Item("施設区分名").ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)

                            sisaCode(int_i) = CInt(dt.Rows(int_i).Item("施設区分"))
                            ' Keeps the value column of each category so that the later match by
                            ' 施設区分 can find where that category's numbers go.
                            intCol(int_i) = 2 + int_i * 2

                        Next
                    Finally
                        If dt Is Nothing = False Then dt.Dispose()
                    End Try

                    '栄養価取得
                    dt2 = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, "", "", "", "", "", clsEnum.e_db_kind.kihon)
                    Try

                        ' Nutrient codes and digit counts are kept by row index. The 基準値 loop
                        ' reads them back in the same order, so both loops rely on fncGetTblData
                        ' returning m_eiyoka in a stable order.
                        Icount2 = dt2.Rows.Count

                        ReDim eiyoCode(Icount2 - 1)
                        ReDim keta(Icount2 - 1)

                        For int_i = 0 To dt2.Rows.Count - 1
                            eiyoCode(int_i) = CInt(dt2.Rows(int_i).Item("栄養価番号"))
                            keta(int_i) = CInt(dt2.Rows(int_i).Item("小数桁"))
                            ' Each nutrient name goes in column 1 at row 9 + k, and its display
                            ' unit is repeated in every category's unit column on that row.
                            subDataItemSet(1, int_i + 9, dt2.Rows(int_i).Item("名称").ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)

                            For int_j = 0 To Scount2 - 1
                                subDataItemSet(3 + int_j * 2, int_i + 9, dt2.Rows(int_i).Item("表示単位").ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                            Next

                        Next
                    Finally
                        If dt2 Is Nothing = False Then dt2.Dispose()
                    End Try

                    If Scount2 > 0 Then

                        ' Only standard values with 施設番号 0 and 食種区分 0 are read. Each returned row
                        ' is matched to a category by 施設区分.
                        dt3 = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_kijunchi, "", "施設番号 = 0 AND 食種区分 = 0", "", "", "", clsEnum.e_db_kind.kihon)
                        Try
                            For int_i = 0 To dt3.Rows.Count - 1

                                For int_j = 0 To Scount2 - 1

                                    ' A row whose 施設区分 matches no loaded category writes nothing.
                                    ' Rows 5 to 8 and the nutrient rows under that category then
                                    ' stay as they were.
                                    If sisaCode(int_j) = dt3.Rows(int_i).Item("施設区分") Then

                                        ' Rows 5 to 8 hold the per-person amount, with format
                                        ' argument 2 and the "ｇ" unit, and then P, F and C, each
                                        ' with format argument 0 and the "％" unit, all in the
                                        ' category's value column.
                                        subCellFormat(intCol(int_j), 5, intCol(int_j), 5, 2)
                                        db_Val = CDbl(dt3.Rows(int_i).Item("一人分量"))
                                        subDataItemSet(intCol(int_j), 5, db_Val, FORECOLOR_NOCHANGE)           ' 一人分量

                                        subDataItemSet(intCol(int_j) + 1, 5, pri_G_Mongon, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                                        ' pro_intRowCnt goes up once for each value written here.
                                        ' The cell rows themselves come from fixed numbers, not
                                        ' from this count.
                                        pro_intRowCnt = pro_intRowCnt + 1

                                        subCellFormat(intCol(int_j), 6, intCol(int_j), 6, 0)
                                        db_Val = CDbl(dt3.Rows(int_i).Item("P基準値"))
                                        subDataItemSet(intCol(int_j), 6, db_Val, FORECOLOR_NOCHANGE)           'P基準値

                                        subDataItemSet(intCol(int_j) + 1, 6, pri_PFC_Mongon, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                                        pro_intRowCnt = pro_intRowCnt + 1

                                        subCellFormat(intCol(int_j), 7, intCol(int_j), 7, 0)
                                        db_Val = CDbl(dt3.Rows(int_i).Item("F基準値"))
                                        subDataItemSet(intCol(int_j), 7, db_Val, FORECOLOR_NOCHANGE)          'F基準値

                                        subDataItemSet(intCol(int_j) + 1, 7, pri_PFC_Mongon, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                                        pro_intRowCnt = pro_intRowCnt + 1

                                        subCellFormat(intCol(int_j), 8, intCol(int_j), 8, 0)
                                        db_Val = CDbl(dt3.Rows(int_i).Item("C基準値"))
                                        subDataItemSet(intCol(int_j), 8, db_Val, FORECOLOR_NOCHANGE)          'C基準値

                                        subDataItemSet(intCol(int_j) + 1, 8, pri_PFC_Mongon, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                                        pro_intRowCnt = pro_intRowCnt + 1


                                        ' Each nutrient reads the column "栄養価" followed by its
                                        ' code. For example, code 7 reads "栄養価7". A missing column
                                        ' makes the row indexer throw.
                                        For int_k = 0 To Icount2 - 1

                                            If eiyoCode(int_k) > 0 Then
                                                ' For codes above 0, the value is rounded with mode
                                                ' sisyagonyu to that nutrient's digit count. The
                                                ' same digit count is passed to subCellFormat.
                                                dec_Val = pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, CDec(dt3.Rows(int_i).Item("栄養価" & CStr(eiyoCode(int_k)))), keta(int_k))
                                                subCellFormat(intCol(int_j), int_k + 9, intCol(int_j), int_k + 9, keta(int_k))
                                                subDataItemSet(intCol(int_j), int_k + 9, Convert.ToDouble(dec_Val), FORECOLOR_NOCHANGE)

                                            ElseIf eiyoCode(int_k) = 0 Then

                                                ' Code 0 has no column of its own. Its cell shows
                                                ' fncGetKj applied to the integer value of "栄養価1",
                                                ' with format argument 0. A negative code writes
                                                ' nothing, but the count and progress still advance.
                                                dec_Val = pro_clsCom.fncGetKj(CInt(dt3.Rows(int_i).Item("栄養価" & CStr(1))))
                                                subCellFormat(intCol(int_j), int_k + 9, intCol(int_j), int_k + 9, 0)
                                                subDataItemSet(intCol(int_j), int_k + 9, Convert.ToDouble(dec_Val), FORECOLOR_NOCHANGE)

                                            End If
                                            pro_intRowCnt = pro_intRowCnt + 1
                                            If fncPrgrsBarCountUp() = False Then Exit Sub

                                        Next
                                        ' Leaves the category loop after the first match, so each
                                        ' 基準値 row fills only one category column.
                                        GoTo GOTO_BREAK

                                    End If
                                Next

' Label that the jump above lands on, at the end of one 基準値 row.
GOTO_BREAK:

                            Next
                        Finally
                            If dt3 Is Nothing = False Then dt3.Dispose()
                        End Try
                    End If

                Case clsEnum.e_gmn_prt_no.p_Sisetu                  '施設マスタ
                    ' The facility category table is loaded into two parallel arrays first, so
                    ' each facility's category name can be found without a query per facility.
                    dtKijun = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetu_kbn, "", "", "", "", "", clsEnum.e_db_kind.kihon)
                    Try
                        ' For an empty table both arrays get upper bound -1, and the lookup loop
                        ' below then never runs.
                        ReDim sisetu_name(0 To dtKijun.Rows.Count - 1)
                        ReDim sisetu_code(0 To dtKijun.Rows.Count - 1)
                        SisCnt = dtKijun.Rows.Count

                        For K = 0 To dtKijun.Rows.Count - 1

                            sisetu_name(K) = dtKijun.Rows(K).Item("施設区分名").ToString

                            ' Category codes are parsed to Integer so they can be compared with
                            ' each facility's 施設区分.
                            sisetu_code(K) = Integer.Parse(CStr(dtKijun.Rows(K).Item("施設区分")))
                        Next


                    Finally
                        If dtKijun Is Nothing = False Then dtKijun.Dispose()
                    End Try
                    whereGakunen = ""
                        ' Each facility takes a block of 6 rows starting at row 6 + 6K, matching
                        ' c_list_sisetu.row_haba. For example, the second facility (K = 1) starts
                        ' at row 12.
                        dtSisetu = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, "", "", "", "", "", clsEnum.e_db_kind.kihon)

                        Try
                            For K = 0 To dtSisetu.Rows.Count - 1


                            ' Columns 1 to 3 on the block's first row hold the facility number,
                            ' name and short name, following c_list_sisetu.
                            subDataItemSet(1, 6 + K * 6, dtSisetu.Rows(K).Item("施設番号").ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)

                            subDataItemSet(2, 6 + K * 6, dtSisetu.Rows(K).Item("施設名").ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)

                            subDataItemSet(3, 6 + K * 6, dtSisetu.Rows(K).Item("施設略称").ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)

                            ' Linear search for the facility's category. The first match writes
                            ' its name to column 4, and no match leaves column 4 empty.
                            For L = 0 To SisCnt - 1

                                If sisetu_code(L) = dtSisetu.Rows(K).Item("施設区分") Then
                                    subDataItemSet(4, 6 + K * 6, sisetu_name(L), False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                                    Exit For
                                End If

                            Next


                            subDataItemSet(5, 6 + K * 6, dtSisetu.Rows(K).Item("施設長名").ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)

                            ' The facility's base grade number. The grade loop below uses it to
                            ' choose the label in column 6.
                            gakunen_code = Integer.Parse(CStr(dtSisetu.Rows(K).Item("基準学年")))

                            a_gakunen = ""
                            ' Each facility runs its own grade-conversion query. For example,
                            ' facility 12 gives "M_換算率.食種番号=0 AND M_学年クラス.施設番号=12".
                            whereGakunen = "M_換算率.食種番号=0 AND "
                            whereGakunen = whereGakunen & "M_学年クラス.施設番号=" & CInt(dtSisetu.Rows(K).Item("施設番号"))

                            ' m_gakunen_kanzanについて
                            dtGakunen = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gakunen_kanzan, "", whereGakunen, "", "", "", clsEnum.e_db_kind.kihon)

                            Try

                                ' Each grade row writes three cells: name, conversion rate and
                                ' individual-serving label, one above the other in the facility's
                                ' block.
                                For K2 = 0 To dtGakunen.Rows.Count - 1

                                    ' The zero-based grade index under_code decides the cell
                                    ' position.
                                    under_code = Integer.Parse(CStr(dtGakunen.Rows(K2).Item("学年番号"))) - 1

                                    ' When grades repeat, the last grade that matches 基準学年 gives
                                    ' the column 6 label. With no match, the label stays empty.
                                    If gakunen_code = Integer.Parse(CStr(dtGakunen.Rows(K2).Item("学年番号"))) Then
                                        a_gakunen = dtGakunen.Rows(K2).Item("学年名").ToString
                                    End If

                                    ' Indexes 0 to 5 use columns 8 to 13 on the block's top three
                                    ' rows. For example, grade 2 (index 1) with K = 0 goes to
                                    ' column 9, rows 6 to 8.
                                    If under_code >= 0 AndAlso under_code < 6 Then

                                        underUp = 8 + under_code
                                        underDown = K * 6 + 6

                                    ElseIf under_code >= 6 AndAlso under_code < 12 Then

                                        ' Indexes 6 to 11 reuse columns 8 to 13, shifted down 3
                                        ' rows. For example, grade 8 (index 7) with K = 1 goes to
                                        ' column 9, rows 15 to 17.
                                        underUp = 8 + under_code - 6
                                        underDown = K * 6 + 3 + 6

                                    ElseIf under_code = 12 Then

                                        ' Index 12 goes to column 14 (col_shokuin) on the block's
                                        ' top three rows.
                                        underUp = 8 + 6
                                        underDown = K * 6 + 6

                                    End If

                                    a_kozuke = ""
                                    ' The serving label is looked up by the facility's 施設区分 and
                                    ' this grade's 個付番号. For example, category 2 and number 5 give
                                    ' "施設区分=2 AND 個付番号=5".
                                    kozuke_set_where = "施設区分=" & CInt(dtSisetu.Rows(K).Item("施設区分"))
                                    kozuke_set_where = kozuke_set_where & " AND 個付番号=" & CInt(dtGakunen.Rows(K2).Item("個付番号"))

                                    dt_kozuke = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_set_base, "", kozuke_set_where, "", "", "", clsEnum.e_db_kind.kihon)

                                    Try

                                        ' Only the first matching row is used, with its 個付表示名
                                        ' trimmed. No match leaves the label empty.
                                        If dt_kozuke.Rows.Count > 0 Then

                                            a_kozuke = dt_kozuke.Rows(0).Item("個付表示名").ToString.Trim()
                                        End If

                                    Finally
                                        If dt_kozuke Is Nothing = False Then dt_kozuke.Dispose()
                                    End Try


                                    ' データの挿入
                                    subDataItemSet(underUp, underDown, dtGakunen.Rows(K2).Item("学年名").ToString, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)

                                    db_Val = CDbl(dtGakunen.Rows(K2).Item("換算率"))
                                    ' The rate goes through the Double overload of subDataItemSet,
                                    ' one row below the grade name. The serving label goes two
                                    ' rows below.
                                    subDataItemSet(underUp, underDown + 1, db_Val, FORECOLOR_NOCHANGE)

                                    subDataItemSet(underUp, underDown + 2, a_kozuke, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)
                                Next

                            Finally
                                If dtGakunen Is Nothing = False Then dtGakunen.Dispose()
                            End Try

                            ' Column 6 on the block's first row shows the base grade's name found
                            ' in the loop above.
                            subDataItemSet(6, 6 + K * 6, a_gakunen, False, FORECOLOR_NOCHANGE, FORECOLOR_NOCHANGE)  ' データの挿入(下段部のラベル)
                            pro_intRowCnt = pro_intRowCnt + 1

                            ' Progress is counted once per facility, so stopping here leaves the
                            ' remaining facilities unwritten.
                            If fncPrgrsBarCountUp() = False Then Exit Sub

                        Next

                        Finally
                            If dtSisetu Is Nothing = False Then dtSisetu.Dispose()
                        End Try

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                               System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                           System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' データリスト用スプレッドのセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetDataList()

        Try
            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_System                  ' Systemマスタ
                    ' The system and facility prints set only the header row and the last column.
                    ' Their data path uses fixed positions and named keys, not row_start_item or
                    ' row_max.
                    pri_srtList.row_start_header = c_list_system.row_start_header
                    pri_srtList.col_max = c_list_system.col_max


                Case clsEnum.e_gmn_prt_no.p_Sisetu                  '施設マスタ
                    pri_srtList.row_start_header = c_list_sisetu.row_start_header
                    pri_srtList.col_max = c_list_sisetu.col_max


                ' The row and column values come from the matching layout enum, cast to Integer.
                ' subOvrHeadItemSet places its headings from them, and subOvrDataSet pages and
                ' positions rows with them.
                Case clsEnum.e_gmn_prt_no.p_Kijun                   '基準値マスタ
                    pri_srtList.row_start_header = c_list_kijun.row_start_header
                    pri_srtList.row_start_item = c_list_kijun.row_start_item
                    pri_srtList.row_max = c_list_kijun.row_max
                    pri_srtList.row_del = c_list_kijun.row_del
                    pri_srtList.col_max = c_list_kijun.col_max

                Case clsEnum.e_gmn_prt_no.p_Gyousha                 '業者マスタ
                    pri_srtList.row_start_header = c_list_gyousha.row_start_header
                    pri_srtList.row_start_item = c_list_gyousha.row_start_item
                    pri_srtList.row_max = c_list_gyousha.row_max
                    pri_srtList.row_del = c_list_gyousha.row_del
                    pri_srtList.col_max = c_list_gyousha.col_max

                Case clsEnum.e_gmn_prt_no.p_ShouBunrui              '週報分類
                    pri_srtList.row_start_header = c_list_ShuuhouBun.row_start_header
                    pri_srtList.row_start_item = c_list_ShuuhouBun.row_start_item
                    pri_srtList.row_max = c_list_ShuuhouBun.row_max
                    pri_srtList.row_del = c_list_ShuuhouBun.row_del
                    pri_srtList.col_max = c_list_ShuuhouBun.col_max

                Case clsEnum.e_gmn_prt_no.p_KisoShnList             '食品構成一覧
                    pri_srtList.row_start_header = c_list_ShnKsi.row_start_header
                    pri_srtList.row_start_item = c_list_ShnKsi.row_start_item
                    pri_srtList.row_max = c_list_ShnKsi.row_max
                    pri_srtList.row_del = c_list_ShnKsi.row_del
                    pri_srtList.col_max = c_list_ShnKsi.col_max

                ' These prints share the generic layout: headings from row 1, data from row 5, and
                ' a new page every 60 rows. Only the last column differs, chosen below.
                Case clsEnum.e_gmn_prt_no.p_Sanchi, _
                    clsEnum.e_gmn_prt_no.p_Kirikata, _
                    clsEnum.e_gmn_prt_no.p_Allergy, _
                    clsEnum.e_gmn_prt_no.p_KozukeTani, _
                    clsEnum.e_gmn_prt_no.p_ShokuhinGun, _
                    clsEnum.e_gmn_prt_no.p_KinmuBunrui, _
                    clsEnum.e_gmn_prt_no.p_BunruiKoumoku, _
                    clsEnum.e_gmn_prt_no.p_ShiharaiBunrui, _
                    clsEnum.e_gmn_prt_no.p_Holiday                 '休日マスタ
                    pri_srtList.row_start_header = c_list.row_start_header
                    pri_srtList.row_start_item = c_list.row_start_item
                    pri_srtList.row_max = c_list.row_max
                    pri_srtList.row_del = c_list.row_del
                    ' col_max is chosen to match the column-name count. Cut style,
                    ' individual-serving unit, food group and payment category get 2 columns,
                    ' origin and allergy get 3, and holiday gets 4. The date heading uses this as
                    ' its column.
                    If pro_printNo = clsEnum.e_gmn_prt_no.p_Kirikata Or pro_printNo = clsEnum.e_gmn_prt_no.p_KozukeTani Or pro_printNo = clsEnum.e_gmn_prt_no.p_ShokuhinGun Or pro_printNo = clsEnum.e_gmn_prt_no.p_KisoShnList Or pro_printNo = clsEnum.e_gmn_prt_no.p_ShouBunrui Or pro_printNo = clsEnum.e_gmn_prt_no.p_ShiharaiBunrui Then
                        pri_srtList.col_max = c_list.col2_max
                    ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_Sanchi Or pro_printNo = clsEnum.e_gmn_prt_no.p_Allergy Then
                        pri_srtList.col_max = c_list.col3_max
                    ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_Holiday Then
                        pri_srtList.col_max = c_list.col4_max
                    End If

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                           System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' オーバーロード  ヘッダー出力設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Dim i_col As Integer       ' カラムカウンタ
        Dim i_Row As Integer       ' 行カウンタ
        Dim year_month As String    '年月作成用

        Try
            ' The layout is filled here. subOvrDataSet reads row_max and row_start_item from it,
            ' so this method must run before the data is written.
            subSetDataList()

            '中タイトルをセット(マスタタイトル)
            i_Row = pri_srtList.row_start_header
            ' The title goes in column 1 of the header row, with an empty string passed as its
            ' text argument.
            subHeadItemSetTitle(1, i_Row, "")

            '日付
            i_Row = pri_srtList.row_start_header + 1
            ' The print date goes in the last column, on the row below the title. For example, the
            ' supplier list puts it in column 18, row 2.
            i_col = pri_srtList.col_max
            subHeadItemSetPrintDate(i_col, i_Row)

            '//////////////////項目////////////////////////////////////

            Select Case pro_printNo
                Case clsEnum.e_gmn_prt_no.p_Allergy, _   '**************アレルギー項目マスタ**************
                     clsEnum.e_gmn_prt_no.p_Sanchi, _   '**************産地マスタ**************
                     clsEnum.e_gmn_prt_no.p_Kirikata, _   '**************切り方マスタ**************
                     clsEnum.e_gmn_prt_no.p_KozukeTani, _   '**************個付単位マスタ**************
                     clsEnum.e_gmn_prt_no.p_ShokuhinGun, _   '**************食品群マスタ**************
                     clsEnum.e_gmn_prt_no.p_Holiday, _  '**************休日マスタ**************
                     clsEnum.e_gmn_prt_no.p_BunruiKoumoku, _
                     clsEnum.e_gmn_prt_no.p_ShiharaiBunrui

                    '//////////////////////項目名設定///////////////////
                    i_Row = pri_srtList.row_start_header + 3
                    ' Headings go on header row + 3 (row 4 in the generic layout). The loop starts
                    ' at index 1, so the first name is not written by this loop. Name i goes to
                    ' column i + 1, the same column its data uses.
                    For i_col = 1 To pri_strColumn.Length - 1
                        subHeadItemSetItem(i_col + 1, i_Row, pri_strColumn(i_col).ToString, False)
                    Next

            End Select

            ' The holiday print adds the chosen year with "年度" in column 1 of row 2. For example,
            ' "5" gives "5年度".
            If pro_printNo = clsEnum.e_gmn_prt_no.p_Holiday Then        '休日マスタの時

                i_col = 1
                i_Row = pri_srtList.row_start_header + 1

                year_month = pri_srtCdtn.strYear & "年度"

                subHeadItemSetItem(i_col, i_Row, year_month, False)

            ElseIf pro_printNo = clsEnum.e_gmn_prt_no.p_Allergy Then    'アレルギー項目マスタの時

                ' For the allergy print, column 3's heading is written over with the shorter "表示",
                ' after the loop above has written "表示フラグ" there.
                i_Row = pri_srtList.row_start_header + 3
                i_col = c_list.col3_max
                subHeadItemSetItem(i_col, i_Row, "表示", False)

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As System.Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                           System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                       System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 汎用リストのレイアウト
    ''' </summary>
    Private Enum c_list As Integer
        ''' <summary>
        ''' Shared layout for the simple code lists. Headings sit on rows 1 to 4 and data starts on
        ''' row 5. The col*_max members give the last column for lists with 2, 3 or 4 columns.
        ''' </summary>
        row_start_header = 1
        row_start_item = 5
        row_max = 60
        row_del = 60
        col2_max = 2
        col3_max = 3
        col4_max = 4
    End Enum

    ''' <summary>
    ''' 食品構成一覧のレイアウト
    ''' </summary>
    Private Enum c_list_ShnKsi As Integer
        ''' <summary>
        ''' Food-composition layout: data from row 6, new page every 60 rows, and 9 columns to match
        ''' its nine column names.
        ''' </summary>
        row_start_header = 1
        row_start_item = 6
        row_max = 60
        row_del = 60
        col_max = 9
    End Enum

    ''' <summary>
    ''' 週報分類のレイアウト
    ''' </summary>
    Private Enum c_list_ShuuhouBun As Integer
        ''' <summary>
        ''' Weekly-category layout: data from row 6 and 6 columns to match its six column names.
        ''' </summary>
        row_start_header = 1
        row_start_item = 6
        row_max = 60
        row_del = 60
        col_max = 6
    End Enum

    ''' <summary>
    ''' 業者マスタのレイアウト
    ''' </summary>
    Private Enum c_list_gyousha As Integer
        ''' <summary>
        ''' Supplier layout: 40 rows per page and 18 columns to match the eighteen column names.
        ''' </summary>
        row_start_header = 1
        row_start_item = 6
        row_max = 40
        row_del = 40
        col_max = 18
    End Enum

    ''' <summary>
    ''' 基準値マスタのレイアウト
    ''' </summary>
    Private Enum c_list_kijun As Integer
        ''' <summary>
        ''' Rows 4 to 8 and column 2 with step 2 describe the standard-value grid. subOvrDataSet
        ''' uses the same numbers as literals, so a change here must also be made there.
        ''' </summary>
        row_start_header = 1
        row_sisetu = 4
        row_hitori = 5
        row_p = 6
        row_f = 7
        row_c = 8
        ''' <summary>
        ''' Nutrient rows begin here, so nutrient k sits on row 9 + k.
        ''' </summary>
        row_start_item = 9
        row_max = 62
        row_del = 62
        col_name = 1
        col_start_suu = 2
        col_start_tani = 3
        ''' <summary>
        ''' Step between facility-category columns: a value column followed by its unit column.
        ''' </summary>
        col_haba = 2
        col_max = 15
    End Enum

    ''' <summary>
    ''' 施設マスタのレイアウト
    ''' </summary>
    Private Enum c_list_sisetu As Integer
        ''' <summary>
        ''' Facility layout. Each facility takes row_haba rows starting at row_start_item, and the
        ''' literals 6 + 6K in subOvrDataSet follow these two values.
        ''' </summary>
        row_start_header = 1
        row_haba = 6
        row_start_item = 6
        col_no = 1
        col_sisetu = 2
        col_ryaku = 3
        col_kubun = 4
        col_chou = 5
        col_kijun = 6
        ''' <summary>
        ''' Grade indexes 0 to 5 and 6 to 11 both fill columns 8 to 13, starting here.
        ''' </summary>
        col_start_gakunen = 8
        ''' <summary>
        ''' Column for grade index 12. It is also the last column, so the print date goes here.
        ''' </summary>
        col_shokuin = 14
        col_max = 14
    End Enum

    ''' <summary>
    ''' システムマスタのレイアウト
    ''' </summary>
    Private Enum c_list_system As Integer
        ''' <summary>
        ''' The system print only needs the header row and the date column. Its values go to named
        ''' keys.
        ''' </summary>
        row_start_header = 1
        col_max = 54
    End Enum

    ''' <summary>
    ''' 条件構造体
    ''' </summary>
    Private Structure srtCdtn
        ''' <summary>
        ''' Year text as given to subSetCondition. It is read as a number for the holiday filter and
        ''' used as-is for the year label.
        ''' </summary>
        Public strYear As String
    End Structure

    ''' <summary>
    ''' 印刷用構造体
    ''' </summary>
    Private Structure srtList
        ''' <summary>
        ''' Filled per report by subSetDataList. Members not set for a report keep their earlier
        ''' values.
        ''' </summary>
        Public row_start_header As Integer
        Public row_start_item As Integer
        Public row_max As Integer
        Public row_del As Integer
        Public col_max As Integer
    End Structure

End Class
