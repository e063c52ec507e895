' Builds a nutrient listing report on a VBReport sheet. The nutrient columns come from the
' nutrient output master, the per-row amounts come from a food-composition view chosen by the
' selection kind, and the standard values come from pro_clsCom.fncGetKijun. subSetCondition stores
' the conditions first. fncOvrGetDataTable then fills the shared nutrient state (pro_eiyoka,
' pro_EiyokaCnt, pro_Kijun, pro_EiyoSelectSql) and returns the rows, so it must run before
' subOvrDataSet, which reads that state. subOvrDataSet folds consecutive rows with the same
' 食品構成コード into one detail line and keeps running totals. It builds three footer lines (total,
' standard value, fulfilment ratio), sizes the sheet with subPageFormat, and writes through
' subOutputDataHead, subOutputData and subOutputDataFooter, each of which puts nutrient i in sheet
' column 3 + i.
Imports AdvanceSoftware.VBReport7

Partial Public Class clsHPrintShnKsiList
    Inherits clsBasePrint


#Region "列挙体定義"

    ''' <summary>
    ''' Sheet column numbers for header items. title, shisetsu and shokushu all share column 1 and
    ''' are kept apart by the relative row passed in subOvrHeadItemSet. ouin_offx and ouin_offy are
    ''' passed as offsets together with the seal column 16.
    ''' </summary>
    Private Enum c_header_col

        title = 1
        shisetsu = 1
        shokushu = 1
        Eda = 2
        SelKbn = 5
        print_date = 20

        ouin = 16
        ouin_offx = -2
        ouin_offy = 0

    End Enum

    ''' <summary>
    ''' Layout constants. row_item_cnt_max (36 detail lines per page) drives every page-count
    ''' calculation in this class. row_max_m is used as the per-page row stride when
    ''' subOutputDataFooter places the footer.
    ''' </summary>
    Private Enum c_list

        row_start_header = 1
        col_start_header_m = 1

        ''' <summary>
        ''' Same value as the literal 8 passed to subSetRowStart in fncOvrInitBefore.
        ''' </summary>
        row_start_item = 8
        row_max = 47
        row_max_m = 36 'ミリひきたし後サイズ
        col_max = 20

        row_item_row_max = 36   '36行/1ページ
        row_item_cnt_max = 36   '36行/1ページ

    End Enum

    ''' <summary>
    ''' The implicit numbering gives eiyoukaKj = 2 and eiyouka1 = 3. This mirrors the output layout:
    ''' column 1 is the name, column 2 the 基準値 amount, and nutrients start at column 3.
    ''' </summary>
    Private Enum c_list_col

        syokukonnm = 1
        eiyoukaKj
        eiyouka1

    End Enum
#End Region


#Region "構造体"

    ''' <summary>
    ''' Filled only by subSetCondition. srtEda.intNo is used as 食品構成グループコード in the data query.
    ''' intSelKbn picks the view, the first nutrient column position, the amount formula and the
    ''' header label. printKind decides how the footer start row is computed.
    ''' </summary>
    Protected Structure srtCdtn             '条件指定内容
        Dim srtShisetsu As CdtnSub_No
        Dim srtShokushu As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim intSelKbn As Integer
        Dim printKind As clsEnum.e_print_kind
    End Structure

    ''' <summary>ヘッダー印刷内容</summary>
    Protected Structure srtPrintHead
        Dim strTitle As String                             '帳票タイトル
    End Structure


    ''' <summary>
    ''' One printed line, held as text that is already formatted. strEiyouKa is ReDim'd to
    ''' pro_EiyokaCnt before use, and element i pairs with pro_eiyoka(i) and sheet column 3 + i.
    ''' </summary>
    Protected Structure srtPrintMeisai      '印刷内容（１明細行）
        Dim strSyokuKonNm As String                        '食品名
        Dim strEiyouKaKj As String                         '栄養価（食品）
        Dim strEiyouKa() As String                         '栄養価（栄養価）
    End Structure

    ''' <summary>
    ''' Running numeric values for the current 食品構成コード, kept until they are formatted into a
    ''' srtPrintMeisai when the code changes or the data ends.
    ''' </summary>
    Protected Structure srtPrintSumMeisai      '印刷内容（１明細行）
        Dim strSyokuKonNm As String                        '食品名'
        Dim dblSumEiyouKaKj As Double                      '栄養価（食品）   
        Dim dblSumEiyouKa() As Double                      '栄養価（栄養価）
    End Structure

    ''' <summary>
    ''' Totals across all detail lines flushed so far. dblTotalHiritu(i) holds the total as a
    ''' percentage of pro_Kijun(i). dblTotalHirituKj is only ever set to 0.
    ''' </summary>
    Protected Structure srtPrintTotalMeisai      '印刷内容（１明細行）
        Dim dblTotalEiyouKaKj As Double                          '栄養価（食品）
        Dim dblTotalEiyouKa() As Double                          '栄養価（栄養価）
        Dim dblTotalHirituKj As Double                           '栄養価（食品）
        Dim dblTotalHiritu() As Double                           '栄養価（栄養価）
    End Structure


#End Region


#Region "プロパティ"
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' Number of nutrient master rows. It sizes every nutrient array in this class, so the arrays
    ''' stay index-aligned with pro_eiyoka.
    ''' </summary>
    Protected pro_EiyokaCnt As Integer = 0

    ''' <summary>
    ''' Starts empty and grows by one comma-led column fragment per nutrient on each call of
    ''' fncOvrGetDataTable.
    ''' </summary>
    Protected pro_EiyoSelectSql As String = ""

    ''' <summary>
    ''' pro_eiyoka and pro_Kijun are parallel: pro_Kijun(i) is the standard value for pro_eiyoka(i).
    ''' </summary>
    Protected pro_eiyoka() As clsShard.srtEiyoka
    Protected pro_Kijun() As Double

    Protected pro_srtCdtn As srtCdtn                       '条件指定内容

#End Region


#Region "コンストラクタ"
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        ' The helper is given this instance, so it is created after the base constructor has run.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub
#End Region


#Region "Publicメソッド"


    ''' <summary>
    ''' Must be called before the data fetch, because the facility, food-type and group numbers
    ''' stored here go into the SQL and into the standard-value lookup.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                           ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                           ByVal prm_intSelNo As Integer, ByVal prm_strSelNm As String, _
                           ByVal prm_intSelKbn As Integer, ByVal prm_printkind As clsEnum.e_print_kind)

        Me.pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo                        '施設番号
        Me.pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm                        '施設名称
        Me.pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo                        '食種
        Me.pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm                        '食種名称
        Me.pro_srtCdtn.srtEda.intNo = prm_intSelNo                                  '選択事項番号
        Me.pro_srtCdtn.srtEda.strNm = prm_strSelNm                                  '選択事項名称
        Me.pro_srtCdtn.intSelKbn = prm_intSelKbn                                    '選択事項区分
        Me.pro_srtCdtn.printKind = prm_printkind
    End Sub
#End Region


#Region "オーバーライド関数"

    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            'オーバーライド関数（初期処理前）
            '条件指定フォームの項目を印刷クラスのメンバーに移し変える
            subSetRowStart(8)
            '戻り
            Return True
        Catch ex As clsShard.ThrowException
            ' A ThrowException that is already wrapped gets this type and method appended to its
            ' route and is rethrown unchanged.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped once into a ThrowException that records where it was
            ' caught. The same pattern repeats in every method below.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Reads the nutrient master, fills pro_eiyoka and pro_EiyokaCnt, and appends one SELECT column
    ''' per nutrient to pro_EiyoSelectSql. It then copies the standard values into pro_Kijun and
    ''' returns the rows of the view chosen by intSelKbn, filtered on the group code.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim strSqlwhere As String
            Dim dtEiyoka As DataTable
            Dim intScrNo As Integer
            Dim strSqlJyoken As String                                                 'SQL条件文字列
            Dim strSqlSort As String                                                   'SQLソート文字列

            'SQL作成
            strSqlwhere = "画面帳票番号 IN ({0}) AND デフォルト区分 = {1} "
            ' Both enum values are formatted as plain integers into the IN list and the
            ' default-kind comparison.
            strSqlwhere = String.Format(strSqlwhere, Integer.Parse(clsEnum.e_data_kind.f_shokuji_keisiki_m).ToString, Integer.Parse(clsEnum.e_default_kahi_kbn.kahi).ToString)

            '-----------------------------------------------------------------------------------------------------------

            '栄養価マスタよりデータ作成
            '-----------------------------------------------------------------------------------------------------------
            '栄養価マスタよりデータ作成
            dtEiyoka = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_out_eiyoka, "", strSqlwhere, "", "", "", clsEnum.e_db_kind.base)

            ' The master table is disposed at End Using; pro_eiyoka keeps the copied values.
            Using dtEiyoka
                Dim inteiyouka() As Integer                                 '栄養価の並び順を格納
                Dim intKeta() As Integer                                    '栄養価桁数
                Dim decNetuRiTu() As Decimal                                '栄養価の熱損耗率

                Dim intknsuu As Integer = 0
                Dim strSpantag As String = ""
                Dim intTitleRowCnt As Integer = 0

                Dim strKjEiyoka As String = ""

                ' Template for nutrient number 0: a NULL 栄養価1 counts as 0, it is multiplied by the
                ' {0} factor, and the result is rounded to 0 decimals.
                Dim cnvKjSuuDefault As String = "ROUND(CASE WHEN M_食品構成荷重平均基本マスタ.栄養価1 IS NULL THEN 0 ELSE M_食品構成荷重平均基本マスタ.栄養価1 END * {0} ,0) "
                ' {0} is the nutrient number and {1} the number of decimals. A NULL column counts
                ' as 0 before rounding.
                Dim cnvEiyokaSuuDefault As String = "ROUND(CASE WHEN M_食品構成荷重平均基本マスタ.栄養価{0} IS NULL THEN 0 ELSE M_食品構成荷重平均基本マスタ.栄養価{0} END ,{1}) "


                '前行作成
                Dim strKjEiyokaAs As String = "," & cnvKjSuuDefault & "AS [栄養価0]" & Environment.NewLine
                ' Each fragment starts with a comma so it can follow existing select columns. For
                ' example, nutrient 5 with 1 decimal gives ",ROUND(CASE WHEN …栄養価5 IS NULL THEN 0
                ' ELSE …栄養価5 END ,1) AS [栄養価5]".
                Dim strEiyokaAs As String = "," & cnvEiyokaSuuDefault & "AS [栄養価{0}]" & Environment.NewLine

                Dim strhyojiblank As String
                Dim strAdd As String

                strhyojiblank = ""
                strAdd = ""

                '栄養価数集計
                pro_EiyokaCnt = dtEiyoka.Rows.Count
                ' With no master rows, ReDim to -1 yields empty arrays, so every nutrient loop in
                ' this class runs zero times.
                ReDim pro_eiyoka(dtEiyoka.Rows.Count - 1)
                ReDim inteiyouka(pro_EiyokaCnt - 1)
                ReDim intKeta(pro_EiyokaCnt - 1)
                ReDim decNetuRiTu(pro_EiyokaCnt - 1)

                For intknsuu = 0 To pro_EiyokaCnt - 1
                    pro_eiyoka(intknsuu).no = CType(dtEiyoka.Rows(intknsuu).Item("栄養価番号"), Integer)
                    pro_eiyoka(intknsuu).name = CType(dtEiyoka.Rows(intknsuu).Item("略称"), String)
                    pro_eiyoka(intknsuu).tani = dtEiyoka.Rows(intknsuu).Item("表示単位").ToString
                    pro_eiyoka(intknsuu).deci_keta = CType(dtEiyoka.Rows(intknsuu).Item("小数桁"), Integer)
                    pro_eiyoka(intknsuu).netu_ritu = CType(dtEiyoka.Rows(intknsuu).Item("熱損耗率"), Decimal)
                    '小数点桁数取得
                    strhyojiblank = pro_eiyoka(intknsuu).deci_keta.ToString

                    ' Nutrient number 0 always uses the multiplied 栄養価1 form and is aliased 栄養価0.
                    ' Every other number reads its own 栄養価n column.
                    If pro_eiyoka(intknsuu).no = 0 Then
                        strAdd = String.Format(strKjEiyokaAs, clsShard.pub_strKj)
                    Else
                        strAdd = String.Format(strEiyokaAs, pro_eiyoka(intknsuu).no.ToString, strhyojiblank)
                    End If
                    '栄養素文字列追加
                    pro_EiyoSelectSql = pro_EiyoSelectSql & strAdd
                Next

            End Using

            ReDim pro_Kijun(pro_EiyokaCnt - 1)

            Dim kijun() As Double
            ' The returned array is copied element by element into pro_Kijun, so pro_Kijun keeps
            ' exactly pro_EiyokaCnt entries aligned with pro_eiyoka.
            kijun = pro_clsCom.fncGetKijun(pro_eiyoka, pro_srtCdtn.srtShisetsu.intNo, Nothing, 0, pro_srtCdtn.srtShokushu.intNo)

            For i As Integer = 0 To pro_EiyokaCnt - 1
                pro_Kijun(i) = kijun(i)
            Next


            '画面IDの設定
            If pro_srtCdtn.intSelKbn = 0 Then
                intScrNo = clsEnum.e_data_kind.v_shokuji_keisiki_m
            Else
                intScrNo = clsEnum.e_data_kind.v_shokuji_keisiki_s
            End If

            strSqlJyoken = ""

            'データ取得
            strSqlwhere = String.Format("WHERE M_食品構成.食品構成グループコード={0}", pro_srtCdtn.srtEda.intNo)

            'SQL作成
            strSqlSort = ""
            ' Three pieces joined by vbTab in a fixed order: the nutrient column fragments, an AND
            ' condition on facility and food type, and a WHERE clause adding the group code for
            ' the standard-value table.
            strSqlSort = String.Format("{0}", pro_EiyoSelectSql) & vbTab & _
                         String.Format("AND M_食品構成基準値.施設番号={0} AND M_食品構成基準値.食種区分={1}", _
                                       pro_srtCdtn.srtShisetsu.intNo, _
                                       pro_srtCdtn.srtShokushu.intNo) & vbTab & _
                         String.Format("WHERE M_食品構成基準値.施設番号={0} AND M_食品構成基準値.食種区分={1} AND M_食品構成基準値.食品構成グループコード={2}", _
                                       pro_srtCdtn.srtShisetsu.intNo, _
                                       pro_srtCdtn.srtShokushu.intNo, _
                                       pro_srtCdtn.srtEda.intNo)

            ' The view number stored in an Integer is cast back to the data-kind enum for the
            ' query.
            Return pro_clsDb.fncGetTblData(CType(intScrNo, clsEnum.e_data_kind), "", strSqlwhere, "", strSqlSort, "", clsEnum.e_db_kind.base)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Writes the header block: relative row 1 holds the title and seal, row 2 the facility name,
    ''' and row 3 the food type, group name, kind label and print date.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim strInput As String
            Dim intItemRelRow As Integer = 0
            Dim strSelectKbn As String = ""

            intItemRelRow = 1

            'タイトル設定
            subHeadItemSetTitle(CInt(c_header_col.title), intItemRelRow, "")
            '押印
            subHeadItemSetOuin(CInt(c_header_col.ouin), intItemRelRow, CInt(c_header_col.ouin_offx), CInt(c_header_col.ouin_offy))

            '施設名(相対行)
            intItemRelRow += 1
            subHeadItemSetItem(CInt(c_header_col.shisetsu), intItemRelRow, pro_srtCdtn.srtShisetsu.strNm, False)

            '食種名(相対行)
            intItemRelRow += 1
            ' The food type (column 1) and the group name (column 2) share relative row 3, so
            ' intItemRelRow is not advanced again after this.
            subHeadItemSetItem(CInt(c_header_col.shokushu), intItemRelRow, pro_srtCdtn.srtShokushu.strNm, False)

            '枝名(相対行)
            subHeadItemSetItem(CInt(c_header_col.Eda), intItemRelRow, pro_srtCdtn.srtEda.strNm, False)

            '選択区分
            If pro_srtCdtn.intSelKbn = 0 Then
                ' The label follows the same intSelKbn split as the view choice: 0 prints 献立,
                ' anything else prints 構成食品.
                strSelectKbn = "献立"
            Else
                strSelectKbn = "構成食品"
            End If
            '種類
            subHeadItemSetItem(CInt(c_header_col.SelKbn), intItemRelRow, strSelectKbn, False)

            '作成年月日(相対行)
            subHeadItemSetPrintDate(CInt(c_header_col.print_date), intItemRelRow)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the sheet for prm_RowCnt detail lines. It works out the number of pages of 36 lines,
    ''' repeats subRowInsertCopied 36 times for each page after the first, then 3 more times for the
    ''' footer lines.
    ''' </summary>
    Private Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Dim intFullPage As Double = 0
        Dim intSyouPage As Double = 0
        Dim i As Long

        Try
            ' Integer division and remainder give a ceiling. For example, 80 lines gives 80 \ 36 =
            ' 2 with remainder 8, so there are 3 pages; 72 lines gives exactly 2 pages.
            intFullPage = prm_RowCnt \ CInt(c_list.row_item_cnt_max)
            intSyouPage = prm_RowCnt Mod CInt(c_list.row_item_cnt_max)

            '端数有の場合
            If intSyouPage > 0 Then
                intFullPage = intFullPage + 1

            End If

            ''ページフォーマット

            If intFullPage > 1 Then
                ' For 3 pages this runs 36 * 2 = 72 times. For 0 or 1 pages nothing is inserted
                ' here.
                For i = 1 To (CInt(c_list.row_item_row_max) * (intFullPage - 1))
                    Me.subRowInsertCopied(fncGetRowStart + 1, fncGetRowStart + 2)
                Next
            End If

            'ひきたし後の最終行（フッタ部分）作成
            For i = 1 To 3
                ' Three insertions match the three footer lines (合計, 栄養価基準値, 充足率). This step runs
                ' even when prm_RowCnt is 0.
                Me.subRowInsertCopied(fncGetRowStart + 1, fncGetRowStart + 2)
            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the rows in order, comparing each row with the previous one. When 食品構成コード changes, the
    ''' pending sums become a detail line and are added to the totals. After the loop, the last
    ''' pending line and the three footer lines are built and written. The rows must arrive grouped
    ''' by code for this folding to work.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Dim intPage As Integer = 0
        Dim intTotalCnt As Integer

        Dim intSekkeiNo As Integer = -1
        Dim intSingouNo As Integer = -1




        Dim oPrintHead As New srtPrintHead
        Dim oPrintMeisai As New srtPrintMeisai
        Dim oPrintSumMeisai As New srtPrintSumMeisai
        Dim oPrintTotalMeisai As New srtPrintTotalMeisai


        Dim arrPrintInfo As New ArrayList
        Dim arrPrintTotalInfo As New ArrayList

        Dim strTantou As String = ""

        Dim row As DataRow

        Dim dblkingaku As Double = 0
        Dim intKyushokuKaisuu As Integer = 0

        Dim intEiyoukaCnt As Integer = 0
        Dim intKyuusyokuKaisuu As Integer = 0
        Dim intSuryoU As Integer = 0
        Dim intSuryoH As Integer = 0
        Dim intkingakuU As Integer = 0
        Dim intkingakuH As Integer = 0

        Dim arrstrKyushokuKaisuu() As Integer



        Dim intSigm As Integer

        Dim dtmDataRow As DataRow
        Dim arrDataRow As ArrayList
        Dim drData As DataRow()
        Dim intEiyoukaNum() As Integer
        Dim intFuyoCnt As Integer
        Dim intKaisuu As Integer
        Dim intAddRowCount As Integer



        Dim i As Integer
        Dim j As Integer
        Dim intndex As Integer

        Dim intSPos As Integer
        Dim intDays As Integer
        Dim intSyouPage As Double = 0
        Dim intFullPage As Double = 0
        Dim intRowNum As Integer
        Dim dtmPrevDate As Date
        Dim dblsuu As Double = 0
        Dim decKyuSyoKaiHai As Decimal = 0
        Dim strSyokuKonNm As String = ""

        Dim intSekkeiGroup As Integer
        Dim intSingouNum As Integer

        Try

            '栄養素合計
            oPrintSumMeisai = New srtPrintSumMeisai
            ' The pending sums and the totals start at zero for every nutrient index.
            ReDim oPrintSumMeisai.dblSumEiyouKa(pro_EiyokaCnt - 1)
            oPrintSumMeisai.dblSumEiyouKaKj = 0


            For i = 0 To pro_EiyokaCnt - 1
                oPrintSumMeisai.dblSumEiyouKa(i) = 0
            Next


            '栄養素合計
            oPrintTotalMeisai = New srtPrintTotalMeisai
            ReDim oPrintTotalMeisai.dblTotalEiyouKa(pro_EiyokaCnt - 1)
            ReDim oPrintTotalMeisai.dblTotalHiritu(pro_EiyokaCnt - 1)

            oPrintTotalMeisai.dblTotalEiyouKaKj = 0
            oPrintTotalMeisai.dblTotalHirituKj = 0

            For i = 0 To pro_EiyokaCnt - 1
                oPrintTotalMeisai.dblTotalEiyouKa(i) = 0
                oPrintTotalMeisai.dblTotalHiritu(i) = 0
            Next

            For intRowNum = 0 To prm_dt.Rows.Count - 1
                row = prm_dt.Rows(intRowNum)
                ' Both codes are parsed from text. intSekkeiNo and intSingouNo hold the previous
                ' row's values, and -1 means there is no previous value.
                intSekkeiGroup = Integer.Parse(CType(row.Item("食品構成グループコード"), String))
                intSingouNum = Integer.Parse(CType(row.Item("食品構成コード"), String))
                '食品構成グループコードが前と異なる場合
                If intSekkeiGroup <> intSekkeiNo Then

                    '2件以前実施の場合
                    If intSekkeiNo <> -1 Then
                        '前同様の献立コードの栄養素合計を格納
                        oPrintMeisai = New srtPrintMeisai
                        ' The block below, when reached, closes out the previous group. It flushes
                        ' the pending line, builds the footer lines, writes the page and starts a
                        ' new sheet page with all state reset.
                        ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)

                        oPrintMeisai.strSyokuKonNm = oPrintSumMeisai.strSyokuKonNm
                        dblsuu = oPrintSumMeisai.dblSumEiyouKaKj
                        ' This flush formats with a thousands separator ("#,###0.00"), while the
                        ' other flushes use "###0.00". For example, 1234.5 prints as 1,234.50 here
                        ' and 1234.50 elsewhere.
                        oPrintMeisai.strEiyouKaKj = Format(dblsuu, "#,###0.00")
                        '前同様の栄養素合計（全体）を加算格納
                        oPrintTotalMeisai.dblTotalEiyouKaKj += dblsuu

                        For i = 0 To pro_EiyokaCnt - 1
                            dblsuu = oPrintSumMeisai.dblSumEiyouKa(i)

                            '表示小数点数に合わせ末尾０処理
                            Select Case pro_eiyoka(i).deci_keta
                                Case 0
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0")
                                Case 1
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
                                Case 2
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.00")
                                Case 3
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.000")
                            End Select
                            ' Only deci_keta 0 to 3 produce text. Any other value leaves the cell
                            ' string Nothing, but the value is still added to the total.
                            oPrintTotalMeisai.dblTotalEiyouKa(i) += dblsuu
                        Next

                        arrPrintInfo.Add(oPrintMeisai)
                        intTotalCnt += 1
                        oPrintMeisai = New srtPrintMeisai
                        ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)
                        ' The label text must match exactly, full-width spaces included, because
                        ' subOutputData and subOutputDataFooter compare it to centre the label and
                        ' blank column 2.
                        oPrintMeisai.strSyokuKonNm = "合　　　計"

                        dblsuu = oPrintTotalMeisai.dblTotalEiyouKaKj
                        oPrintMeisai.strEiyouKaKj = Format(dblsuu, "###0.00")
                        For i = 0 To pro_EiyokaCnt - 1
                            dblsuu = oPrintTotalMeisai.dblTotalEiyouKa(i)

                            Select Case pro_eiyoka(i).deci_keta
                                Case 0
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0")
                                Case 1
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
                                Case 2
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.00")
                                Case 3
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.000")
                            End Select
                        Next

                        arrPrintTotalInfo.Add(oPrintMeisai)
                        oPrintMeisai = New srtPrintMeisai
                        ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)
                        ' The standard-value line prints 0.00 in the 基準値 column and pro_Kijun(i)
                        ' for each nutrient.
                        oPrintMeisai.strSyokuKonNm = "栄養価基準値"
                        dblsuu = 0
                        oPrintMeisai.strEiyouKaKj = Format(dblsuu, "###0.00")

                        For i = 0 To pro_EiyokaCnt - 1
                            dblsuu = pro_Kijun(i)
                            Select Case pro_eiyoka(i).deci_keta
                                Case 0
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0")
                                Case 1
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
                                Case 2
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.00")
                                Case 3
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.000")
                            End Select
                        Next

                        arrPrintTotalInfo.Add(oPrintMeisai)

                        '充足率
                        dblsuu = 0
                        oPrintTotalMeisai.dblTotalHirituKj = dblsuu

                        For i = 0 To pro_EiyokaCnt - 1
                            If (pro_Kijun(i) = 0) Then
                                dblsuu = 0
                            Else
                                ' The ratio is the total divided by the standard, times 100,
                                ' passed to fncHasuShori with 1. For example, a total of 1800
                                ' against a standard of 2000 gives 90. A standard of 0 is skipped
                                ' and prints 0.0, so there is no division by zero.
                                dblsuu = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, CDec(oPrintTotalMeisai.dblTotalEiyouKa(i) / pro_Kijun(i) * 100), 1))
                            End If
                            oPrintTotalMeisai.dblTotalHiritu(i) = dblsuu
                        Next

                        oPrintMeisai = New srtPrintMeisai
                        ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)
                        oPrintMeisai.strSyokuKonNm = "充　足　率"
                        dblsuu = oPrintTotalMeisai.dblTotalHirituKj
                        oPrintMeisai.strEiyouKaKj = Format(dblsuu, "###0.0")

                        For i = 0 To pro_EiyokaCnt - 1
                            dblsuu = oPrintTotalMeisai.dblTotalHiritu(i)
                            oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
                        Next

                        arrPrintTotalInfo.Add(oPrintMeisai)


                        ''ページ行作成
                        subPageFormat(intTotalCnt)

                        '帳票作成
                        subOutputDataHead(oPrintHead)
                        ' The header labels are written before the detail lines; the footer
                        ' follows only after the page count has been adjusted.
                        subOutputData(arrPrintInfo)
                        ' The variable names are swapped relative to subPageFormat: intSyouPage
                        ' holds the quotient and intFullPage holds the remainder here.
                        intSyouPage = intTotalCnt \ CInt(c_list.row_item_cnt_max)
                        intFullPage = intTotalCnt Mod CInt(c_list.row_item_cnt_max)

                        '全ページに作成している最終行のフッダー部を改ページ時に下記の行数移動している

                        If intFullPage = 0 Then
                            ' On an exact multiple of 36 the count passed on drops by one. The
                            ' footer page count is unchanged (72 → 71: 71 \ 36 = 1, remainder 35,
                            ' so 2 pages, the same as for 72), so the difference reaches
                            ' subNewPageLine.
                            intTotalCnt = intTotalCnt - 1
                        End If


                        subNewPageLine(7, 20, CInt(c_list.row_item_row_max), intTotalCnt, 0, False)



                        subOutputDataFooter(arrPrintTotalInfo, intTotalCnt)
                        subNewPage("Sheet1")


                        ' Resetting intSingouNo to -1 stops the code-change check below from
                        ' flushing again for the first row of the next group.
                        intSekkeiNo = -1
                        intSingouNo = -1

                        'セット情報クリア
                        intTotalCnt = 0
                        arrPrintInfo.Clear()
                        arrPrintTotalInfo.Clear()
                        '栄養素合計
                        oPrintSumMeisai = New srtPrintSumMeisai
                        ReDim oPrintSumMeisai.dblSumEiyouKa(pro_EiyokaCnt - 1)
                        oPrintSumMeisai.dblSumEiyouKaKj = 0


                        For i = 0 To pro_EiyokaCnt - 1
                            oPrintSumMeisai.dblSumEiyouKa(i) = 0
                        Next


                        '栄養素合計
                        oPrintTotalMeisai = New srtPrintTotalMeisai
                        ReDim oPrintTotalMeisai.dblTotalEiyouKa(pro_EiyokaCnt - 1)
                        ReDim oPrintTotalMeisai.dblTotalHiritu(pro_EiyokaCnt - 1)

                        oPrintTotalMeisai.dblTotalEiyouKaKj = 0
                        oPrintTotalMeisai.dblTotalHirituKj = 0

                        For i = 0 To pro_EiyokaCnt - 1
                            oPrintTotalMeisai.dblTotalEiyouKa(i) = 0
                            oPrintTotalMeisai.dblTotalHiritu(i) = 0
                        Next

                    End If
                End If

                '食品構成コード変わりをチェック
                If intSingouNum <> intSingouNo Then
                    '２件以降の場合
                    If intSingouNo <> -1 Then

                        '前同様の食品構成コード行の栄養素合計を格納
                        oPrintMeisai = New srtPrintMeisai
                        ' The 食品構成コード changed: the pending sums become a detail line and are added
                        ' into the running totals before this row's values are taken.
                        ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)

                        oPrintMeisai.strSyokuKonNm = oPrintSumMeisai.strSyokuKonNm
                        dblsuu = oPrintSumMeisai.dblSumEiyouKaKj
                        oPrintMeisai.strEiyouKaKj = Format(dblsuu, "###0.00")
                        '前同様の栄養素合計（全体）を加算格納
                        oPrintTotalMeisai.dblTotalEiyouKaKj += dblsuu

                        For i = 0 To pro_EiyokaCnt - 1
                            dblsuu = oPrintSumMeisai.dblSumEiyouKa(i)

                            '表示小数点数に合わせ末尾０処理
                            Select Case pro_eiyoka(i).deci_keta
                                Case 0
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0")
                                Case 1
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
                                Case 2
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.00")
                                Case 3
                                    oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.000")
                            End Select
                            oPrintTotalMeisai.dblTotalEiyouKa(i) += dblsuu
                        Next

                        arrPrintInfo.Add(oPrintMeisai)
                        intTotalCnt += 1

                        '当読込データの食品コード行の栄養素のみ格納
                        oPrintSumMeisai = New srtPrintSumMeisai
                        ' Fresh zeroed sums so that the current row starts its own code.
                        ReDim oPrintSumMeisai.dblSumEiyouKa(pro_EiyokaCnt - 1)
                        oPrintSumMeisai.dblSumEiyouKaKj = 0

                        For i = 0 To pro_EiyokaCnt - 1
                            oPrintSumMeisai.dblSumEiyouKa(i) = 0
                        Next
                    End If
                End If

                ' Position of the first nutrient column in the returned row: 4 for the _m view and
                ' 9 for the _s view. Nutrient i is read from column intSigm + i, so the query must
                ' return the nutrient columns in pro_eiyoka order starting at that position.
                If pro_srtCdtn.intSelKbn = 0 Then
                    intSigm = 4
                Else
                    intSigm = 9
                End If


                intSuryoU = 0

                '列名追加
                oPrintSumMeisai.strSyokuKonNm = CType(row.Item("食品構成名"), String)
                ' The name and 基準値 are overwritten on every row, so a line folded from several
                ' rows shows the last row's name and 基準値.
                dblsuu = CType(row.Item("基準値"), Double)                                                                              '基準値

                oPrintSumMeisai.dblSumEiyouKaKj = dblsuu


                '栄養素ごとの計算・格納
                For i = intSigm To intSigm + pro_EiyokaCnt - 1
                    ' With intSelKbn 0 the value is assigned, not added, so among rows with the
                    ' same code the last one wins. For example, a coefficient of 20 with a 基準値 of
                    ' 150 gives 20 * 150 * 0.01 = 30.
                    If pro_srtCdtn.intSelKbn = 0 Then
                        '栄養素合計=栄養素計数*基準値*0.01
                        dblsuu = CDbl((row.Item(i) * row.Item("基準値")) * 0.01)
                        oPrintSumMeisai.dblSumEiyouKa(intSuryoU) = dblsuu
                    Else
                        '栄養素合計=栄養素計数*基準値*可食量比率*0.01
                        dblsuu = CDbl((row.Item(i) * row.Item("基準値") * 0.01 * row.Item("可食量比率")) * 0.01)
                        ' The other kind accumulates across rows with the same code and also
                        ' scales by 可食量比率 percent. For example, 20 * 150 * 0.01 * 90 * 0.01 = 27.
                        oPrintSumMeisai.dblSumEiyouKa(intSuryoU) += dblsuu
                    End If
                    intSuryoU += 1
                Next
                '前回のコード値更新
                intSingouNo = intSingouNum
                'プログレスバー更新
                If fncPrgrsBarCountUp() = False Then
                    ' Leaving here skips the final flush and the footer below, so nothing more is
                    ' written for this run.
                    Exit Sub
                End If
            Next intRowNum

            '前同様の食品構成コード行の栄養素合計を格納
            oPrintMeisai = New srtPrintMeisai
            ' Flushes the last pending code. With an empty table this still adds one line with a
            ' Nothing name and zero values.
            ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)

            oPrintMeisai.strSyokuKonNm = oPrintSumMeisai.strSyokuKonNm
            dblsuu = oPrintSumMeisai.dblSumEiyouKaKj

            oPrintMeisai.strEiyouKaKj = Format(dblsuu, "###0.00")
            '前同様の栄養素合計（全体）を加算格納
            oPrintTotalMeisai.dblTotalEiyouKaKj += dblsuu

            For i = 0 To pro_EiyokaCnt - 1
                dblsuu = oPrintSumMeisai.dblSumEiyouKa(i)

                '表示小数点数に合わせ末尾０処理
                Select Case pro_eiyoka(i).deci_keta
                    Case 0
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0")
                    Case 1
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
                    Case 2
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.00")
                    Case 3
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.000")
                End Select
                oPrintTotalMeisai.dblTotalEiyouKa(i) += dblsuu
            Next

            arrPrintInfo.Add(oPrintMeisai)
            intTotalCnt += 1
            oPrintMeisai = New srtPrintMeisai
            ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)
            oPrintMeisai.strSyokuKonNm = "合　　　計"
            dblsuu = oPrintTotalMeisai.dblTotalEiyouKaKj

            oPrintMeisai.strEiyouKaKj = Format(dblsuu, "###0.00")
            For i = 0 To pro_EiyokaCnt - 1
                dblsuu = oPrintTotalMeisai.dblTotalEiyouKa(i)


                ' The grand total uses the same deci_keta formatting as the detail lines, so
                ' columns line up in width.
                Select Case pro_eiyoka(i).deci_keta
                    Case 0
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0")
                    Case 1
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
                    Case 2
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.00")
                    Case 3
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.000")
                End Select
            Next

            arrPrintTotalInfo.Add(oPrintMeisai)
            oPrintMeisai = New srtPrintMeisai
            ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)
            oPrintMeisai.strSyokuKonNm = "栄養価基準値"
            dblsuu = 0
            oPrintMeisai.strEiyouKaKj = Format(dblsuu, "###0.00")
            For i = 0 To pro_EiyokaCnt - 1
                dblsuu = pro_Kijun(i)
                Select Case pro_eiyoka(i).deci_keta
                    Case 0
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0")
                    Case 1
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
                    Case 2
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.00")
                    Case 3
                        oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.000")
                End Select

            Next
            arrPrintTotalInfo.Add(oPrintMeisai)
            '充足率
            dblsuu = 0
            oPrintTotalMeisai.dblTotalHirituKj = dblsuu

            For i = 0 To pro_EiyokaCnt - 1
                If (pro_Kijun(i) = 0) Then
                    dblsuu = 0
                Else
                    ' The same ratio rule as in the group-close block: the total over the standard
                    ' times 100, with a standard of 0 printing 0.0.
                    dblsuu = CDbl(pro_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, CDec(oPrintTotalMeisai.dblTotalEiyouKa(i) / pro_Kijun(i) * 100), 1))
                End If
                oPrintTotalMeisai.dblTotalHiritu(i) = dblsuu
            Next

            oPrintMeisai = New srtPrintMeisai
            ReDim oPrintMeisai.strEiyouKa(pro_EiyokaCnt - 1)
            oPrintMeisai.strSyokuKonNm = "充　足　率"
            dblsuu = oPrintTotalMeisai.dblTotalHirituKj
            oPrintMeisai.strEiyouKaKj = Format(dblsuu, "###0.0")
            For i = 0 To pro_EiyokaCnt - 1
                dblsuu = oPrintTotalMeisai.dblTotalHiritu(i)
                oPrintMeisai.strEiyouKa(i) = Format(dblsuu, "###0.0")
            Next

            arrPrintTotalInfo.Add(oPrintMeisai)



            ''ページ行作成
            subPageFormat(intTotalCnt)

            '帳票作成
            subOutputDataHead(oPrintHead)
            subOutputData(arrPrintInfo)
            intSyouPage = intTotalCnt \ CInt(c_list.row_item_cnt_max)
            intFullPage = intTotalCnt Mod CInt(c_list.row_item_cnt_max)

            '全ページに作成している最終行のフッダー部を改ページ時に下記の行数移動している

            If intFullPage = 0 Then
                ' Same adjustment as in the group-close block: an exact multiple of 36 passes one
                ' less to subNewPageLine and to the footer.
                intTotalCnt = intTotalCnt - 1
            End If


            subNewPageLine(7, 20, CInt(c_list.row_item_row_max), intTotalCnt, 0, False)

            ' The footer row is computed from the (possibly reduced) detail count, so it lands
            ' after the last page of detail lines.
            subOutputDataFooter(arrPrintTotalInfo, intTotalCnt)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
        End Try
    End Sub


#End Region


#Region "Protectedメソッド"

    ''' <summary>
    ''' Writes the column captions: 基準値 and ｇ in column 2, and each nutrient's short name and unit
    ''' in column 3 + i, on relative rows 5 and 7. The passed header structure is not read.
    ''' </summary>
    Protected Sub subOutputDataHead(ByVal prm_srtPrintHead As srtPrintHead)

        Dim strItem As String = ""
        Dim intItemAbsCol As Integer = 0
        Dim intItemRelRow As Integer = 0
        Dim i As Integer

        Try
            intItemRelRow = 1
            intItemAbsCol = 2
            strItem = "基準値"
            ' Row offsets +4 and +6 from relative row 1 put the captions on rows 5 and 7.
            subDataItemSet(intItemAbsCol, intItemRelRow + 4, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
            intItemAbsCol = 2
            strItem = "ｇ"
            subDataItemSet(intItemAbsCol, intItemRelRow + 6, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))


            ' Caption order follows pro_eiyoka, which keeps it in step with the value columns
            ' written by subOutputData.
            For i = 0 To pro_EiyokaCnt - 1
                With pro_eiyoka(i)
                    intItemAbsCol = 3 + i
                    strItem = .name
                    subDataItemSet(intItemAbsCol, intItemRelRow + 4, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                    intItemAbsCol = 3 + i
                    strItem = .tani
                    subDataItemSet(intItemAbsCol, intItemRelRow + 6, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                End With
            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each line on consecutive sheet rows starting at fncGetRowStart. Column 1 gets the
    ''' name, column 2 the 基準値 text and columns 3 + i the nutrients; no page breaks are computed
    ''' here.
    ''' </summary>
    Protected Sub subOutputData(ByVal prm_arrPrintInfo As ArrayList)
        Dim strItem As String = ""
        Dim intItemAbsCol As Integer = 0
        Dim intItemRelRow As Integer = 0
        Dim i As Integer
        Dim intRowStart As Integer = 0
        Dim intCnt As Integer = 0
        Dim oPrintMeisai As New srtPrintMeisai
        Dim prm_intMeisaiCnt As Integer
        Dim intStartNextPage As Integer = 0
        Dim intRowSt2 As Integer = 0

        Try

            intRowStart = fncGetRowStart()
            prm_intMeisaiCnt = prm_arrPrintInfo.Count

            For intCnt = 1 To prm_intMeisaiCnt

                oPrintMeisai = CType(prm_arrPrintInfo(intCnt - 1), srtPrintMeisai)
                intItemAbsCol = 1
                strItem = oPrintMeisai.strSyokuKonNm
                subDataItemSet(intItemAbsCol, intRowStart, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                ' Summary labels are centred and column 2 is blanked, so the 基準値 column stays
                ' empty on those lines.
                If strItem = "合　　　計" Or strItem = "栄養価基準値" Or strItem = "充　足　率" Then
                    subCellAlignHzn(intItemAbsCol, intRowStart, intItemAbsCol, intRowStart, clsEnum.e_alm_hzn.center)
                    intItemAbsCol = 2
                    strItem = ""
                    subDataItemSet(intItemAbsCol, intRowStart, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                Else

                    intItemAbsCol = 2
                    strItem = oPrintMeisai.strEiyouKaKj
                    subDataItemSet(intItemAbsCol, intRowStart, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                End If

                For i = 0 To pro_EiyokaCnt - 1
                    intItemAbsCol = 3 + i
                    strItem = oPrintMeisai.strEiyouKa(i)
                    subDataItemSet(intItemAbsCol, intRowStart, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                Next
                intRowStart += 1

            Next intCnt
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the footer lines on consecutive rows below the last page of detail lines. The start
    ''' row depends on the page count and the print kind.
    ''' </summary>
    Protected Sub subOutputDataFooter(ByVal prm_arrPrintFooter As ArrayList, ByVal prm_intMeisaiCnt As Integer)
        Dim strItem As String = ""
        Dim intItemAbsCol As Integer = 0
        Dim intRowStart As Integer = 0
        Dim i As Integer
        Dim intCnt As Integer = 0
        Dim intItemRelRowSt As Integer = 0

        Dim oPrintMeisai As New srtPrintMeisai
        Dim intSyouPage As Double = 0
        Dim intFullPage As Double = 0
        Dim intStartRowCnt As Integer = 0

        Try

            ' Ceiling of prm_intMeisaiCnt / 36 with a floor of 1. For example, 40 gives 2 pages
            ' and 0 gives 1 page.
            intSyouPage = prm_intMeisaiCnt \ CInt(c_list.row_item_cnt_max)
            intFullPage = prm_intMeisaiCnt Mod CInt(c_list.row_item_cnt_max)

            If intFullPage > 0 Then
                intSyouPage = intSyouPage + 1
            End If

            If intSyouPage = 0 Then
                intSyouPage = 1
            End If
            If pro_srtCdtn.printKind = clsEnum.e_print_kind.preview Then
                ' For preview, each page also skips fncGetRowStart - 1 rows. With a start row of 8
                ' and 2 pages this gives 2 * 36 + 2 * 7 + 1 = 87.
                intStartRowCnt = (CInt(intSyouPage) * CInt(c_list.row_max_m) + (intSyouPage * (fncGetRowStart - 1) + 1))
            Else
                ' For other print kinds the start row is added once. With 2 pages this gives 72 +
                ' 8 = 80; for 1 page both kinds give 44.
                intStartRowCnt = (CInt(intSyouPage) * CInt(c_list.row_max_m)) + fncGetRowStart
            End If

            intRowStart = intStartRowCnt
            intCnt = prm_arrPrintFooter.Count

            For intI As Integer = 1 To intCnt

                oPrintMeisai = CType(prm_arrPrintFooter(intI - 1), srtPrintMeisai)

                intItemAbsCol = 1
                strItem = oPrintMeisai.strSyokuKonNm
                subDataItemSet(intItemAbsCol, intRowStart, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                ' The same exact-label check as subOutputData: the three summary lines are centred
                ' with column 2 left blank.
                If strItem = "合　　　計" Or strItem = "栄養価基準値" Or strItem = "充　足　率" Then
                    subCellAlignHzn(intItemAbsCol, intRowStart, intItemAbsCol, intRowStart, clsEnum.e_alm_hzn.center)
                    intItemAbsCol = 2
                    strItem = ""
                    subDataItemSet(intItemAbsCol, intRowStart, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                Else

                    intItemAbsCol = 2
                    strItem = oPrintMeisai.strEiyouKaKj
                    subDataItemSet(intItemAbsCol, intRowStart, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                End If


                For i = 0 To pro_EiyokaCnt - 1
                    intItemAbsCol = 3 + i
                    strItem = oPrintMeisai.strEiyouKa(i)
                    subDataItemSet(intItemAbsCol, intRowStart, strItem, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                Next

                intRowStart = intRowStart + 1

            Next intI
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


#End Region

End Class
