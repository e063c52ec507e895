' Builds the printed dish-master list and writes it into report cells. The base class holds the
' extraction range, the page layout values and the per-person base number, and turns the range
' into a SQL WHERE clause. The derived class stores the range from the caller, adds the nutrient
' SELECT list, fetches the rows and writes one line per dish, with a nutrient column for each
' configured nutrient. subSetCondition must run before the fetch, because the WHERE clause reads
' pri_srtCdtn. The header step must also run before rows are written, because only subSetDataList,
' called from subOvrHeadItemSet, fills the row limits that subOvrDataSet uses.
Imports AdvanceSoftware.VBReport7

#Region "印刷－マスタ－その他３－料理マスタ一覧"

''' <summary>
''' 印刷－マスタ－その他３－料理マスタ一覧
''' </summary>
''' <remarks></remarks>
Public Class clsPrintRyoMasList : Inherits clsBasePrint

#Region "定数宣言"

    '＜該当する栄養価CD＞
    Protected Const pro_NETU As String = "*"

    '調理形態見出し・料理見出し
    Protected Const pro_MONGON_CHOURI As String = "調理形態 : "
    Protected Const pro_MONGON_RYOURI As String = "No = "

#End Region

#Region "変数宣言"

    '個付番号
    Protected pro_KozukeBase As Integer

    '抽出条件構造体
    Protected pri_srtCdtn As srtCdtn

    '帳票印刷データリスト
    Protected pri_ListPrintInfo As New ArrayList

    'リスト設定用定数構造体
    Protected pri_srtList As srtList

#End Region

#Region "列挙体"

    '構成マスタ種類
    Protected Enum c_data_kbn
        ''' <summary>
        ''' Numbering starts at 1, so the default value 0 of an unset field of this type matches no
        ''' member.
        ''' </summary>
        ryo = 1
        shn
        sum
    End Enum

#End Region

#Region "構造体"

    '抽出条件
    Protected Structure srtCdtn
        Dim intYousiki As Integer
        ''' <summary>
        ''' strRyoS is the lower bound of the range and strRyoE the upper bound; subSetSqlWhere
        ''' compares them one level at a time.
        ''' </summary>
        Dim strRyoS As srtRyoKey '料理番号Fr
        Dim strRyoE As srtRyoKey '料理番号To
    End Structure

    ''' <summary>
    ''' Every field stays 0 until subSetDataList copies the c_list_ryo values in, and that copy
    ''' happens only for the dish-list print number.
    ''' </summary>
    Protected Structure srtList
        Dim row_start_header As Integer '見出し開始行数
        Dim row_start_item As Integer   '項目開始行数
        Dim row_max As Integer          '最大行数
        Dim row_del As Integer          '罫線を引く行数
        Dim col_max As Integer          '最大列数
        Dim col_insatubi As Integer     '印刷日付列
    End Structure

    Protected Structure srtPrintInfo
        Dim intKbn As c_data_kbn '取得データ種類（料理,商品）
        Dim strKanri As String   '料理管理キー
        Dim srtShoku As srtShnKey '食品コード(料理の場合は連番にも設定
        Dim strChouriNm As String '調理形態表示名称
        Dim strRyouriNm As String '料理名称
        Dim strShokuNm As String '食品名称
        Dim dblHitoriBunG As Double '一人分量g
        Dim strShiyouTani As String '使用単位名
        Dim strKirikata As String   '切方名１
        Dim blnNetsuFlg As Boolean '熱損耗フラグ
        Dim strSiji As String     '指示名称（調味割合等）
        Dim dblEiyou() As Double   '栄養価
        Dim intRyoNo As Integer '料理番号
        Dim strHiragana As String 'ひらがな
        Dim strRyoKbn As String     '料理区分

        Dim strImgFile As String    '仕上り画像
    End Structure

    ''' <summary>
    ''' 料理管理キー
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtRyoKey

        ''' <summary>
        ''' The key has three levels, compared in order: major class, minor class, then dish number.
        ''' </summary>
        Dim intDai As Integer     '料理大分類
        Dim intSho As Integer     '料理小分類
        Dim intRyoNo As Integer     '料理番号
    End Structure

#End Region

#Region "プロパティ"

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">フォーム情報</param>
    ''' <remarks></remarks>
    Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

    End Sub

#End Region

#Region "オーバーライドメソッド"

    ''' <summary>
    ''' 個数の初期値処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try
            ' Only the first row is read, so an empty table makes Rows(0) throw; the general catch
            ' then wraps that error. The value is later passed as a parameter to the p_Print20
            ' fetch.
            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, , , , , , clsEnum.e_db_kind.mine)
                pro_KozukeBase = dt.Rows(0)("個付番号")
            End Using
            Return True
        Catch ex As clsShard.ThrowException
            ' Every method uses this pattern: a ThrowException gets the current class and method
            ' added to its path and is rethrown, and any other exception is wrapped in a new
            ' ThrowException that carries the same location.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Only the first level at which the two bounds differ narrows the filter, and the lower levels
    ''' are then ignored. With equal major classes 2 and minor classes 3 to 5, the result is 表示順
    ''' Between 3 And 5.
    ''' </summary>
    Protected Function subSetSqlWhere() As String

        Dim strWhere As String
        Dim strRet As String = ""
        Dim intStartYoushikiNo As Integer
        Dim intEndYoushikiNo As Integer

        Try

            If pri_srtCdtn.strRyoS.intDai <> pri_srtCdtn.strRyoE.intDai Then
                intStartYoushikiNo = pri_srtCdtn.strRyoS.intDai
                ' The end bound is the end major class plus 99, so major classes 1 to 3 give 表示順
                ' Between 1 And 102.
                intEndYoushikiNo = pri_srtCdtn.strRyoE.intDai + 99
                strWhere = "(M_調理形態.表示順 Between " & intStartYoushikiNo.ToString & " And " & intEndYoushikiNo.ToString & ")"
            Else
                If pri_srtCdtn.strRyoS.intSho <> pri_srtCdtn.strRyoE.intSho Then
                    strWhere = "(M_調理形態.表示順 Between " & pri_srtCdtn.strRyoS.intSho & " And " & pri_srtCdtn.strRyoE.intSho & ")"
                Else
                    ' When both the major and minor classes are equal, the minor class is matched
                    ' exactly and the dish number range is added. For example, minor class 4 with
                    ' dishes 10 to 20 gives 表示順 = 4 and 料理番号 Between 10 And 20.
                    strWhere = "(M_調理形態.表示順 = " & pri_srtCdtn.strRyoS.intSho & ")"
                    strWhere = strWhere & " and "
                    strWhere = strWhere & "(M_料理明細.料理番号 Between " & pri_srtCdtn.strRyoS.intRyoNo & " And " & pri_srtCdtn.strRyoE.intRyoNo & ")"
                End If
            End If

            strRet = strWhere

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return strRet

    End Function

#End Region

End Class

''' <summary>
''' 印刷－マスタ－その他３－料理マスタ一覧
''' </summary>
''' <remarks></remarks>
Public Class clsPrintRyoMasList1 : Inherits clsPrintRyoMasList

    'リスト設定用定数構造体
    Private Enum c_list_ryo
        ''' <summary>
        ''' Only the row and column limits are copied into pri_srtList. col_start, eiyo_start and
        ''' eiyo_interval are not read by the shown code.
        ''' </summary>
        row_start_header = 1      '見出し開始行数
        row_start_item = 7        '項目開始行数
        row_max = 45    '料理一覧（最大行数）
        row_del = 45    '料理一覧（罫線を引く行数）
        col_start = 1               '開始列
        col_max = 11                '最大列数
        col_insatubi = 11           '印刷日付列

        ''' <summary>
        ''' The nutrient start column 6 is also written as a literal in subOvrDataSet and
        ''' subOvrHeadItemSet, so changing this value alone moves no column.
        ''' </summary>
        eiyo_start = 6              '栄養価開始列
        eiyo_interval = 1           '栄養価表示間隔
    End Enum

#Region "変数"

#End Region

#Region "プロパティ"

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form">フォーム情報</param>
    ''' <remarks></remarks>
    Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New(prm_form)

    End Sub

#End Region

#Region "オーバーライドメソッド"

    ''' <summary>
    ''' 抽出条件を設定する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intYousiki As Integer, ByVal prm_intDaiS As Integer, ByVal prm_intDaiE As Integer, _
                               ByVal prm_intShoS As Integer, ByVal prm_intShoE As Integer, _
                               ByVal prm_intRyoS As Integer, ByVal prm_intRyoE As Integer)


        ' If this is never called, every bound is 0, and the WHERE clause becomes 表示順 = 0 and 料理番号
        ' Between 0 And 0.
        With pri_srtCdtn
            .intYousiki = prm_intYousiki
            .strRyoS.intDai = prm_intDaiS
            .strRyoS.intSho = prm_intShoS
            .strRyoS.intRyoNo = prm_intRyoS

            .strRyoE.intDai = prm_intDaiE
            .strRyoE.intSho = prm_intShoE
            .strRyoE.intRyoNo = prm_intRyoE
        End With

    End Sub

    ''' <summary>
    ''' 帳票ごとのデータを取得し、データテーブルを返す
    ''' </summary>
    ''' <returns>データテーブル</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Try

            '抽出条件
            Dim strWhere As String = subSetSqlWhere()
            ' The field list is an empty string when no nutrients are configured.
            Dim strFields As String = subSetSqlSelect()

            ' The fetch uses the p_Print20 data kind with the built fields and WHERE clause, an
            ' empty fourth argument, and the per-person base number read in fncOvrInitBefore.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print20, strFields, strWhere, "", pro_KozukeBase, , clsEnum.e_db_kind.mine)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' データテーブルの情報をDataItemにセットする
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        ' The major class starts at 0, so the name lookup runs for the first row unless that row's
        ' major class is itself 0. The name is then kept across rows until the major class
        ' changes.
        Dim intYoushikiDaiBunrui As Integer = 0
        Dim intYoushikiShoBunrui As Integer = 0
        Dim strYoushikiShoBunrui As String = ""

        Try

            ' Only the dish-list print number writes rows; any other print number leaves the
            ' report without items.
            Select Case Me.pro_printNo

                Case clsEnum.e_gmn_prt_no.p_RyoList

                    For intLoopCnt As Integer = 0 To prm_dt.Rows.Count - 1

                        '最大行データを出力していれば、改ページ
                        If Me.pro_intRowCnt = Me.pri_srtList.row_max Then
                            Me.subNewPage("Sheet1")
                        End If

                        Dim intCol As Integer = 1 '出力列

                        Dim intLine As Integer = pri_srtList.row_start_item + pro_intRowCnt

                        '前行と調理形態大分類が違えば、調理形態大分類名を取得
                        If intYoushikiDaiBunrui <> prm_dt.Rows(intLoopCnt)("調理形態大分類") Then
                            '調理形態大分類名を取得
                            Dim strWhereChouri As String = "調理形態大分類 =" & prm_dt.Rows(intLoopCnt)("調理形態大分類") & " and " & "調理形態小分類 =0"
                            Using _dtMChouMei As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chouri, , strWhereChouri, , , , clsEnum.e_db_kind.mine)
                                If _dtMChouMei.Rows.Count > 0 Then
                                    strYoushikiShoBunrui = _dtMChouMei.Rows(0)("調理形態名")
                                End If
                            End Using
                            intYoushikiDaiBunrui = prm_dt.Rows(intLoopCnt)("調理形態大分類")
                        End If

                        '連続印刷項目
                        Dim strData As String = strYoushikiShoBunrui & "-" & prm_dt.Rows(intLoopCnt)("調理形態表示名")

                        subDataItemSet(intCol, intLine, strData)
                        intCol += 1
                        subDataItemSet(intCol, intLine, prm_dt.Rows(intLoopCnt).Item("料理区分名").ToString)
                        intCol += 1
                        ' The dish number is parsed from the field's text, so a null or
                        ' non-numeric value throws and is then wrapped by the general catch.
                        subDataItemSet(intCol, intLine, Integer.Parse(prm_dt.Rows(intLoopCnt).Item("料理番号")))
                        intCol += 1
                        'アレルギーフラグ取得
                        Dim strWhere As String = "調理形態大分類 =" & prm_dt.Rows(intLoopCnt)("調理形態大分類") & " and " & _
                                                 "調理形態小分類 =" & prm_dt.Rows(intLoopCnt)("調理形態小分類") & " and " & _
                                                 "料理番号 =" & prm_dt.Rows(intLoopCnt)("料理番号")
                        Dim strAryFlg As String = ""
                        ' The detail rows of this one dish are scanned. The loop stops at the
                        ' first row with either allergy flag equal to 1 and uses the shared mark;
                        ' if no row matches, or there are no rows, the cell gets an empty string.
                        Using _dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_ryo_mei, , strWhere, , , , clsEnum.e_db_kind.mine)
                            For intLoopCnt2 As Integer = 0 To _dt.Rows.Count - 1
                                'アレルギー存在チェック
                                If _dt.Rows(intLoopCnt2).Item("アレルギーフラグ") = 1 OrElse _dt.Rows(intLoopCnt2).Item("複合食品アレルギーフラグ") = 1 Then
                                    strAryFlg = clsShard.pub_strAryMark
                                Else
                                    strAryFlg = ""
                                End If

                                If strAryFlg = clsShard.pub_strAryMark Then
                                    Exit For
                                End If
                            Next

                        End Using
                        subDataItemSet(intCol, intLine, strAryFlg)
                        intCol += 1
                        subDataItemSet(intCol, intLine, prm_dt.Rows(intLoopCnt).Item("料理名").ToString)
                        intCol += 1

                        '栄養価
                        If pro_intEiyoMax > 0 Then

                            Dim intDeciKeta As Integer
                            Dim intKbn As Integer
                            For intLoopCntEiyo As Integer = 0 To pro_intEiyoMax - 1
                                '栄養価小数桁数を設定
                                intDeciKeta = pro_srtEiyoInfo(intLoopCntEiyo).deci_keta
                                Call subCellFormat(6 + intLoopCntEiyo, intLine, 6 + intLoopCntEiyo, intLine, intDeciKeta)

                                intKbn = pro_srtEiyoInfo(intLoopCntEiyo).no
                                Call subDataItemSet(6 + intLoopCntEiyo, intLine, Double.Parse(prm_dt.Rows(intLoopCnt)("栄養価" & intKbn)))
                            Next

                        End If

                        ' The row counter is advanced only after every cell of the line is set,
                        ' and it drives both the line position and the page break.
                        pro_intRowCnt += 1

                        ' When the progress count returns False, the method returns without error,
                        ' and the remaining rows are not written.
                        If fncPrgrsBarCountUp() = False Then
                            Exit Sub
                        End If
                    Next

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' リスト設定用定数セット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetDataList()

        Try
            ' The Select copies values only for the dish-list print number; other numbers leave
            ' the layout at 0.
            Select Case Me.pro_printNo
                Case clsEnum.e_gmn_prt_no.p_RyoList

                    Me.pri_srtList.row_start_header = c_list_ryo.row_start_header
                    Me.pri_srtList.row_start_item = c_list_ryo.row_start_item
                    Me.pri_srtList.row_max = c_list_ryo.row_max
                    Me.pri_srtList.row_del = c_list_ryo.row_del
                    Me.pri_srtList.col_max = c_list_ryo.col_max
                    Me.pri_srtList.col_insatubi = c_list_ryo.col_insatubi

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' ヘッダーDataItemにデータをセットする
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        Dim col As Integer
        Dim row As Integer

        Try

            ' This call must come first, because the row and column values read below come from
            ' pri_srtList.
            Call subSetDataList()

            '帳票タイトル
            row = Me.pri_srtList.row_start_header
            ' The title goes on row 1 and the print date on row 2, in column 11.
            subHeadItemSetTitle(1, row)

            '印刷日付
            row = Me.pri_srtList.row_start_header + 1
            col = Me.pri_srtList.col_insatubi

            subHeadItemSetPrintDate(col, row)

            Select Case Me.pro_printNo

                Case clsEnum.e_gmn_prt_no.p_RyoList
                    '栄養価
                    row = row + 3

                    subHeadItemSetEiyoNm(row, 6)
                    row = row + 1

                    subHeadItemSetEiyoTani(row, 6)

            End Select

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 帳票に応じた抽出項目を設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function subSetSqlSelect() As String

        Dim strSelect As String
        Dim strRet As String

        Try

            strRet = ""

            ' The nutrient SELECT is built only when nutrients are configured. The quantity
            ' expression takes the per-person grams from M_料理明細2 when 個付フラグ is 1 and from M_料理明細
            ' otherwise, and turns a null into 0. The heat-loss flag column and pro_sys_inf.netu
            ' are also passed to the builder.
            If pro_intEiyoMax > 0 Then

                strSelect = pro_clsDb.fncGetEiyokaSelectSql(pro_srtEiyoInfo, _
                                            "(CASE WHEN (CASE WHEN M_料理明細.個付フラグ=1 THEN M_料理明細2.一人分量g1 ELSE M_料理明細.一人分量g1 END) IS NULL THEN 0 ELSE (CASE WHEN M_料理明細.個付フラグ=1 THEN M_料理明細2.一人分量g1 ELSE M_料理明細.一人分量g1 END) END)", _
                                            "M_料理明細.熱損耗フラグ", pro_sys_inf.netu, True)

                strRet = strSelect

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

        Return strRet

    End Function

#End Region

End Class

#End Region
