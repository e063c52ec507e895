''' <summary>
''' Panel with an intake radar chart and table and a PFC chart and table; call subSetInit once,
''' set values with the subSet..._All or _Sel calls, then call the matching Draw method to show them.
''' </summary>
Public Class uscPFCGraph
    Inherits uscBaseOrgPnl

    '**********************************
    '            定数宣言
    '**********************************
    Private Enum e_col_no_s As Integer
        ''' <summary>
        ''' Column indices of the intake table, in the same order as the subSetInfText calls in
        ''' subSetInit: 0 name, 1 unit, 2 base value, 3 intake, 4 ratio. subSetValue_Sesshu compares
        ''' against ration to pick one decimal digit and to apply the red check.
        ''' </summary>
        eiyo_nm = 0
        eiyo_tani
        base
        jisseki
        ration
    End Enum

    ''' <summary>
    ''' The PFC table has no unit column, so base is column 1 and jisseki is column 2, matching the
    ''' three columns built in subSetInit.
    ''' </summary>
    Private Enum e_col_no_p As Integer
        eiyo_nm = 0
        base
        jisseki
    End Enum

    ''' <summary>
    ''' Data for one table and its chart. Index i of every array describes row i of the table and
    ''' axis i of the chart, so all arrays must keep the same length and order.
    ''' </summary>
    Protected Structure srtListData
        Dim intCnt As Integer

        Dim strName() As String
        Dim strTani() As String
        ''' <summary>
        ''' Decimal digits for the base and intake columns of the intake table; the PFC table never
        ''' reads it, so its entries stay 0.
        ''' </summary>
        Dim intKeta() As Integer

        Dim dblBase() As Double                 '基準PFC

        ''' <summary>
        ''' Values in the _B arrays are set only by the _All setters and are drawn as the Data1
        ''' series; the _D arrays are set by both the _All and _Sel setters and are drawn as Data2.
        ''' </summary>
        Dim dblJisseki_B() As Double            '基本摂取PFC
        Dim dblJisseki_D() As Double            '現在の摂取PFC

        Dim decRation_B() As Decimal            '基本摂取エネルギー比（それぞれにどれぐらい割合を占めているか）
        Dim decRation_D() As Decimal            '現在のエネルギー比（それぞれにどれぐらい割合を占めているか）

        ''' <summary>
        ''' Never assigned in this class, so it keeps the default 0, which is the name column
        ''' (eiyo_nm) in both column enums.
        ''' </summary>
        Dim intCol_EiyoNm As Integer
        ''' <summary>
        ''' -1 means the table has no unit column, and subSetInitGraph then skips writing units.
        ''' </summary>
        Dim intCol_EiyoTani As Integer

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal prm_intCnt As Integer)
            ' ReDim x(n - 1) gives n elements with numeric entries set to 0; with n = 0 it gives
            ' empty arrays, and later loops over intCnt do not run.
            Me.intCnt = prm_intCnt

            ReDim Me.strName(Me.intCnt - 1)
            ReDim Me.strTani(Me.intCnt - 1)
            ReDim Me.intKeta(Me.intCnt - 1)
            ReDim Me.dblBase(Me.intCnt - 1)
            ReDim Me.dblJisseki_B(Me.intCnt - 1)
            ReDim Me.dblJisseki_D(Me.intCnt - 1)
            ReDim Me.decRation_B(Me.intCnt - 1)
            ReDim Me.decRation_D(Me.intCnt - 1)
        End Sub
    End Structure

    '**********************************
    '            変数宣言
    '**********************************
    Private pri_SesshuData As srtListData
    ''' <summary>
    ''' Always three rows after subSetInit: protein, fat, carbohydrate.
    ''' </summary>
    Private pri_PFCData As srtListData

    ''' <summary>
    ''' Holds the last value passed to subSetExecFlg.
    ''' </summary>
    Private pri_blnExecFlg As Boolean = False


    'エネルギー比がこの値以上だと赤文字にする
    Private pri_intSesshuRed As Integer

    ''' <summary>
    ''' Builds only the designer controls; the data arrays stay Nothing until subSetInit runs, so
    ''' call subSetInit before any setter or Draw method.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' 初期設定（摂取量の項目を栄養価マスタから読み、ＰＦＣと合わせて表とグラフを作る）
    ''' </summary>
    ''' <param name="prm_Key">主キー情報</param>
    ''' <param name="prm_intEiyoNoList">摂取量に出す栄養価番号（表示順）</param>
    ''' <remarks></remarks>
    Public Sub subSetInit(ByVal prm_Key As clsShard.srtPrmKey, ByVal prm_intEiyoNoList() As Integer)

        Try
            ' Suspends graph layout and flags both lists while the tables and charts are rebuilt;
            ' the Finally block turns this off even when a step throws.
            Me.subSetExecFlg(True)

            '摂取量の項目（名称・単位・小数桁）
            Me.pri_SesshuData = New srtListData(prm_intEiyoNoList.Length)
            ' The unit column exists only in the intake table; the name column index keeps its
            ' default 0.
            Me.pri_SesshuData.intCol_EiyoTani = e_col_no_s.eiyo_tani
            ' Using disposes the master table once names, units and digits have been copied into
            ' the arrays.
            Using tbl As DataTable = New clsDbMain().fncGetTblData(clsEnum.e_data_kind.m_eiyoka)
                For Idx As Integer = 0 To Me.pri_SesshuData.intCnt - 1
                    ' Takes the first matching row, so table and chart order follow
                    ' prm_intEiyoNoList. A number with no master row makes (0) throw
                    ' IndexOutOfRangeException, which is wrapped below.
                    Dim row As DataRow = tbl.Select("栄養価番号 = " & prm_intEiyoNoList(Idx))(0)
                    ' Half-width spaces are removed before widening, e.g. "ビタミン A" becomes
                    ' "ビタミンＡ".
                    Me.pri_SesshuData.strName(Idx) = StrConv(row("名称").ToString.Replace(" ", ""), VbStrConv.Wide)
                    Me.pri_SesshuData.strTani(Idx) = row("表示単位").ToString
                    ' A DBNull in 小数桁 makes CInt throw, which ends initialization through the
                    ' Catch.
                    Me.pri_SesshuData.intKeta(Idx) = CInt(row("小数桁"))
                Next
            End Using

            'ＰＦＣ（単位の列は無い）
            Me.pri_PFCData = New srtListData(3)
            ' Replaces the array built by New(3). This order fixes rows 0 to 2, so arrays passed
            ' to the PFC setters must list values in the same order.
            Me.pri_PFCData.strName = New String() {"たんぱく質", "脂質", "炭水化物"}
            ' Tells subSetInitGraph that this table has no unit column.
            Me.pri_PFCData.intCol_EiyoTani = -1

            '充足率の赤表示基準はグラフの最大値
            Me.pri_intSesshuRed = Me.uscGraph_Sesshu.fncGetGraphMax()

            ' 表示だけの一覧：ロック列でも文字は黒
            With Me.spdList_Sesshu
                ' The row count comes from the item list, so each item gets one row.
                .subSetInit(clsEnum.e_spd_op_mode.read_only, prm_row_cnt:=Me.pri_SesshuData.intCnt, prm_row_height:=18, prm_cur_row_color:=False, prm_hzn_scroll:=False, prm_focus_line:=False)
                .subSetInfText(prm_strHead:="栄養価", prm_width:=100, prm_fore_color:=Color.Black)
                .subSetInfText(prm_strHead:="単位", prm_width:=44, prm_fore_color:=Color.Black)
                .subSetInfText(prm_strHead:="基準値", prm_width:=64, prm_hzn:=clsEnum.e_alm_hzn.right)
                .subSetInfText(prm_strHead:="摂取量", prm_width:=64, prm_hzn:=clsEnum.e_alm_hzn.right)
                .subSetInfText(prm_strHead:="充足率", prm_width:=52, prm_hzn:=clsEnum.e_alm_hzn.right)
            End With
            With Me.spdList_PFC
                ' Vertical scrolling is turned off because the PFC table always has exactly three
                ' rows.
                .subSetInit(clsEnum.e_spd_op_mode.read_only, prm_row_cnt:=Me.pri_PFCData.intCnt, prm_row_height:=18, prm_cur_row_color:=False, prm_hzn_scroll:=False, prm_vcl_scroll:=False, prm_focus_line:=False)
                .subSetInfText(prm_strHead:="", prm_width:=100, prm_fore_color:=Color.Black)
                .subSetInfText(prm_strHead:="基準", prm_width:=80, prm_hzn:=clsEnum.e_alm_hzn.right, prm_fore_color:=Color.Black)
                .subSetInfText(prm_strHead:="摂取", prm_width:=80, prm_hzn:=clsEnum.e_alm_hzn.right, prm_fore_color:=Color.Black)
            End With

            ' Runs after the columns are defined, since subSetInitGraph writes names and units
            ' into them. The kind numbers are passed through unchanged to the chart control.
            Me.subSetInitGraph(2, Me.pri_SesshuData, Me.uscGraph_Sesshu, Me.spdList_Sesshu)
            Me.subSetInitGraph(1, Me.pri_PFCData, Me.uscGraph_PFC, Me.spdList_PFC)

        Catch ec As clsShard.ThrowException
            ' A ThrowException from deeper code gets this method added to its route, and Throw
            ' rethrows it with its stack kept.
            ec.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped in a ThrowException that records this class and
            ' method as its origin.
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            ' Runs on success and on failure, so graph layout is always resumed.
            Me.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' グラフの初期設定をする
    ''' </summary>
    ''' <param name="prm_graphKind">グラフの種類（定数を指定）</param>
    ''' <param name="prm_uscGraph">イメージグラフ</param>
    ''' <param name="prm_spdList">対応する数値リスト</param>
    ''' <remarks></remarks>
    Private Sub subSetInitGraph(ByVal prm_graphKind As Integer, ByVal prm_srtListData As srtListData, ByRef prm_uscGraph As uscGraphImgRadar, ByRef prm_spdList As uscComList)

        Try
            With prm_uscGraph
                '初期表示のグラフをつくる
                .subSetInit(prm_srtListData.strName, _
                            prm_srtListData.decRation_B, "", _
                            prm_graphKind)
                ' Two data series: Data1 gets the _B ratios and Data2 gets the _D ratios in the
                ' Draw methods.
                .subSetDataCnt(2)
                .subSetChartSize(.Size.Width, .Size.Height)
                .subSetLabelFontSize(9, 9)
                ' The base line is black with width 1, Data1 red with width 2, and Data2 green
                ' with width 1.
                .subSetLineInfo_Base(Drawing.Color.Black, 1)
                .subSetLineInfo_Data1(Drawing.Color.Red, 2)
                .subSetLineInfo_Data2(Drawing.Color.Green, 1)
                .fncCreateImg()

                ' The chart only displays values and takes no input.
                .Enabled = False
            End With

            'グラフに表示している数値群
            For Idx As Integer = 0 To prm_srtListData.intCnt - 1

                '栄養名
                prm_spdList.subSetText(Idx, prm_srtListData.intCol_EiyoNm, prm_srtListData.strName(Idx))

                '栄養単位
                If prm_srtListData.intCol_EiyoTani <> -1 Then
                    ' Skipped for the PFC table, whose intCol_EiyoTani is -1.
                    prm_spdList.subSetText(Idx, prm_srtListData.intCol_EiyoTani, prm_srtListData.strTani(Idx))
                End If
            Next
        Catch ec As clsShard.ThrowException
            '内部で例外が発生していれば
            ec.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As Exception     '例外が発生した場合
            '内部でそのものが発生した場合（今回の場合、発生してはいけない箇所）
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 一人あたり平均栄養摂取量
    ''' </summary>
    ''' <param name="prm_decDataList">栄養素を割合に直した（それぞれが何％を占めているか）</param>
    ''' <param name="prm_dblBaseList">一人あたりの基本摂取量</param>
    ''' <param name="prm_dblJissekiList">一人あたりの摂取した量</param>
    ''' <remarks></remarks>
    Public Sub subSetSesshuValue_All(ByVal prm_decDataList() As Decimal, _
                                     ByVal prm_dblBaseList() As Double, _
                                     ByVal prm_dblJissekiList() As Double)
        ' Arrays are reference types, so the fields share the caller's arrays; changing them after
        ' this call changes what the next Draw shows.
        Me.pri_SesshuData.decRation_B = prm_decDataList

        Me.pri_SesshuData.dblBase = prm_dblBaseList
        Me.pri_SesshuData.dblJisseki_B = prm_dblJissekiList
        ' The _D fields point at the same arrays as _B, so until subSetSesshuValue_Sel runs, Data2
        ' matches Data1 and the selected values equal the full ones.
        Me.pri_SesshuData.decRation_D = Me.pri_SesshuData.decRation_B
        Me.pri_SesshuData.dblJisseki_D = Me.pri_SesshuData.dblJisseki_B

    End Sub

    ''' <summary>
    ''' 一人あたり平均栄養摂取量（選択した分のみ変更）
    ''' </summary>
    ''' <param name="prm_decDataList">栄養素を割合に直した（それぞれが何％を占めているか）</param>
    ''' <param name="prm_dblJissekiList">一人あたりの摂取した量</param>
    ''' <remarks></remarks>
    Public Sub subSetSesshuValue_Sel(ByVal prm_decDataList() As Decimal, _
                                     ByVal prm_dblJissekiList() As Double)

        ' Only the selected values are replaced; base values and the _B arrays keep what the last
        ' _All call set.
        Me.pri_SesshuData.decRation_D = prm_decDataList
        Me.pri_SesshuData.dblJisseki_D = prm_dblJissekiList

    End Sub

    ''' <summary>
    ''' ＰＦＣ
    ''' </summary>
    ''' <param name="prm_decDataList">栄養素を割合に直した（それぞれが何％を占めているか）</param>
    ''' <param name="prm_dblBaseList">一人あたりの基本摂取量</param>
    ''' <param name="prm_dblJissekiList">一人あたりの摂取した量</param>
    ''' <remarks></remarks>
    Public Sub subSetPFCValue_All(ByVal prm_decDataList() As Decimal, _
                                  ByVal prm_dblBaseList() As Double, _
                                  ByVal prm_dblJissekiList() As Double)
        ' Each array must hold at least three values in the protein, fat, carbohydrate order; a
        ' shorter array makes the Draw loop throw IndexOutOfRangeException.
        Me.pri_PFCData.decRation_B = prm_decDataList
        Me.pri_PFCData.dblBase = prm_dblBaseList
        Me.pri_PFCData.dblJisseki_B = prm_dblJissekiList
        ' As in the intake setter, _D shares the _B arrays until subSetPFCValue_Sel replaces them.
        Me.pri_PFCData.decRation_D = Me.pri_PFCData.decRation_B
        Me.pri_PFCData.dblJisseki_D = Me.pri_PFCData.dblJisseki_B
    End Sub

    ''' <summary>
    ''' ＰＦＣ（選択した分だけ変更）
    ''' </summary>
    ''' <param name="prm_decDataList">栄養素を割合に直した（それぞれが何％を占めているか）</param>
    ''' <param name="prm_dblJissekiList">一人あたりの摂取した量</param>
    ''' <remarks></remarks>
    Public Sub subSetPFCValue_Sel(ByVal prm_decDataList() As Decimal, _
                                  ByVal prm_dblJissekiList() As Double)
        ' Only the values drawn by subPFCDraw_Sel change; the base column and Data1 stay as they
        ' were.
        Me.pri_PFCData.decRation_D = prm_decDataList
        Me.pri_PFCData.dblJisseki_D = prm_dblJissekiList
    End Sub


    ''' <summary>
    ''' 値を画面に反映させる
    ''' </summary>
    ''' <param name="prm_inRowIdx">行</param>
    ''' <param name="prm_intColIdx">列</param>
    ''' <param name="prm_decVal">値</param>
    ''' <remarks></remarks>
    Private Sub subSetValue_Sesshu(ByVal prm_inRowIdx As Integer, _
                                   ByVal prm_intColIdx As Integer, _
                                   ByVal prm_decVal As Decimal)

        Try

            ' Ratios are always shown with one decimal digit; other columns use the row's own
            ' digit count.
            Dim intketa As Integer = 1
            Dim objFontColor As Color = Drawing.Color.Black

            If prm_intColIdx <> e_col_no_s.ration Then
                intketa = Me.pri_SesshuData.intKeta(prm_inRowIdx)
            End If

            ' The format string comes from the shared helper, so rounding of shown values follows
            ' it.
            Dim strFormat As String = pro_clsCom.fncGetFormatStr(intketa)
            Dim strVal As String = prm_decVal.ToString(strFormat)

            '赤くする基準値以上なら赤くする
            If prm_intColIdx = e_col_no_s.ration Then
                ' Inclusive check: with a chart maximum of 150, a ratio of 150 turns red and 149.9
                ' stays black.
                If prm_decVal >= Me.pri_intSesshuRed Then
                    objFontColor = Drawing.Color.Red
                End If
            End If

            ' Every write also sets the font color, so a cell that drops below the limit goes back
            ' to black.
            Me.spdList_Sesshu.subSetCellText(prm_inRowIdx, prm_intColIdx, strVal, objFontColor, 0, 99, 99, Nothing, Nothing, "", False, clsEnum.e_alm_hzn.none)

        Catch ec As clsShard.ThrowException
            '内部で例外が発生していれば
            ec.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As System.Exception     '例外が発生した場合
            '内部でそのものが発生した場合（今回の場合、発生してはいけない箇所）
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 値を画面に反映させる
    ''' </summary>
    ''' <param name="prm_inRowIdx">行</param>
    ''' <param name="prm_intColIdx">列</param>
    ''' <param name="prm_decVal">値</param>
    ''' <remarks></remarks>
    Private Sub subSetValue_PFC(ByVal prm_inRowIdx As Integer, _
                               ByVal prm_intColIdx As Integer, _
                               ByVal prm_decVal As Decimal)
        Try
            ' Written with the Decimal's default text and no fixed digits, e.g. 25.5 gives "25.5 %
            ' " and 30 gives "30 % ".
            Dim strVal As String = prm_decVal & " % "

            ' Nothing is passed for the color, so these cells keep the black text set for the
            ' columns.
            Me.spdList_PFC.subSetCellText(prm_inRowIdx, prm_intColIdx, strVal, Nothing, 0, 99, 99, Nothing, Nothing, "", False, clsEnum.e_alm_hzn.none)

        Catch ec As clsShard.ThrowException
            '内部で例外が発生していれば
            ec.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As Exception     '例外が発生した場合
            '内部でそのものが発生した場合（今回の場合、発生してはいけない箇所）
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 一人あたり平均栄養摂取量（すべて表示）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSesshuDraw_All()

        Try

            ' Writes base, intake and ratio for every row and then sets both chart series, so the
            ' table and chart show the full values together.
            For Idx As Integer = 0 To Me.pri_SesshuData.intCnt - 1
                '基本
                Me.subSetValue_Sesshu(Idx, e_col_no_s.base, Decimal.Parse(CStr(Me.pri_SesshuData.dblBase(Idx))))

                '摂取
                Me.subSetValue_Sesshu(Idx, e_col_no_s.jisseki, Decimal.Parse(CStr(Me.pri_SesshuData.dblJisseki_B(Idx))))

                'エネルギー比を変更
                Me.subSetValue_Sesshu(Idx, e_col_no_s.ration, Me.pri_SesshuData.decRation_B(Idx))
            Next

            '3角形を描く
            Me.uscGraph_Sesshu.subSetData_Data1(Me.pri_SesshuData.decRation_B)
            ' Data1 is drawn from _B and Data2 from _D; after an _All setter alone, both use the
            ' same array.
            Me.uscGraph_Sesshu.subSetData_Data2(Me.pri_SesshuData.decRation_D)

        Catch ec As clsShard.ThrowException
            '内部で例外が発生していれば
            ec.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As Exception     '例外が発生した場合
            '内部でそのものが発生した場合（今回の場合、発生してはいけない箇所）
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' ＰＦＣ（すべて表示）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subPFCDraw_All()

        Try
            ' Both PFC columns show values with " % " added.
            For Idx As Integer = 0 To Me.pri_PFCData.intCnt - 1
                '基本
                Me.subSetValue_PFC(Idx, e_col_no_p.base, Decimal.Parse(CStr(Me.pri_PFCData.dblBase(Idx))))

                '摂取
                Me.subSetValue_PFC(Idx, e_col_no_p.jisseki, Decimal.Parse(CStr(Me.pri_PFCData.dblJisseki_B(Idx))))

            Next

            '3角形を描く
            Me.uscGraph_PFC.subSetData_Data1(Me.pri_PFCData.decRation_B)
            ' Same pairing as the intake chart: _B as Data1 and _D as Data2.
            Me.uscGraph_PFC.subSetData_Data2(Me.pri_PFCData.decRation_D)

        Catch ec As clsShard.ThrowException
            '内部で例外が発生していれば
            ec.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As Exception     '例外が発生した場合
            '内部でそのものが発生した場合（今回の場合、発生してはいけない箇所）
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 一人あたり平均栄養摂取量（選択されたものだけ）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSesshuDraw_Sel()

        Try

            ' Rewrites only the intake and ratio columns; the base column keeps what
            ' subSesshuDraw_All wrote.
            For Idx As Integer = 0 To Me.pri_SesshuData.intCnt - 1
                '摂取
                subSetValue_Sesshu(Idx, e_col_no_s.jisseki, Decimal.Parse(CStr(Me.pri_SesshuData.dblJisseki_D(Idx))))

                'エネルギー比を変更
                subSetValue_Sesshu(Idx, e_col_no_s.ration, Me.pri_SesshuData.decRation_D(Idx))

                '3角形を描く
                Me.uscGraph_Sesshu.subSetData_Data2(Me.pri_SesshuData.decRation_D)
            Next

        Catch ec As clsShard.ThrowException
            '内部で例外が発生していれば
            ec.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As Exception     '例外が発生した場合
            '内部でそのものが発生した場合（今回の場合、発生してはいけない箇所）
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' ＰＦＣ（選択されたものだけ）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subPFCDraw_Sel()

        Try

            ' Only the intake column and the Data2 series are redrawn; the base column and Data1
            ' stay from the last subPFCDraw_All.
            For Idx As Integer = 0 To Me.pri_PFCData.intCnt - 1
                '摂取
                Me.subSetValue_PFC(Idx, e_col_no_p.jisseki, Decimal.Parse(CStr(Me.pri_PFCData.dblJisseki_D(Idx))))
            Next

            '3角形を描く
            Me.uscGraph_PFC.subSetData_Data2(Me.pri_PFCData.decRation_D)

        Catch ec As clsShard.ThrowException
            '内部で例外が発生していれば
            ec.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                          Reflection.MethodBase.GetCurrentMethod.Name)

            Throw
        Catch ex As Exception     '例外が発生した場合
            '内部でそのものが発生した場合（今回の場合、発生してはいけない箇所）
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                              Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                              Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 実行フラグをセットする
    ''' </summary>
    ''' <param name="blnExecFlg">状態を引き渡す</param>
    ''' <remarks></remarks>
    Public Sub subSetExecFlg(ByVal blnExecFlg As Boolean)
        ' Called with True and then False around subSetInit; the True and False calls must come in
        ' pairs so graph layout is resumed.
        Try
            ' Both lists get the same flag so they stay in the same state.
            Me.spdList_Sesshu.subSetExecFlg(blnExecFlg)
            Me.spdList_PFC.subSetExecFlg(blnExecFlg)

            'スレッドからのアクセスだと画面が固まる。
            If blnExecFlg Then
                '開始
                Me.uscGraph_Sesshu.SuspendLayout()
                ' SuspendLayout and ResumeLayout are counted by WinForms, so each True call needs
                ' one False call before layout runs again.
                Me.uscGraph_PFC.SuspendLayout()
            Else
                '終了
                Me.uscGraph_Sesshu.ResumeLayout(True)
                ' ResumeLayout(True) also runs any layout that was put off while suspended.
                Me.uscGraph_PFC.ResumeLayout(True)
            End If
            ' Stored only after the controls are updated; if an earlier call throws, the field
            ' keeps its old value.
            pri_blnExecFlg = blnExecFlg

        Catch ex As Exception
            ' Every exception is dropped here, so callers, including the Finally in subSetInit,
            ' never get an error from this method.
            Exit Sub
        End Try

    End Sub

End Class
