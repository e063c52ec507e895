' Shows the items of one 食品構成 group as two bar graphs, each with two rows of value labels above
' its bars. subSetInit reads the item names from the m_shnksi master and computes pri_intBarCnt.
' It splits the items into two halves of that many bars, places the labels and builds each graph
' with zero values. Callers then hand value arrays to subSetValue_All or subSetValue_Sel and
' redraw with subDraw_All or subDraw_Sel. All of these work on the shared pri_ShnKsiData and on
' the bar count stored by subSetInit.
Imports System.Reflection

Public Class uscShnKsiGraph
    Inherits ComCalLib.uscBaseOrgPnl

    '------------------------------------------------------------------------------------------------------------------------------
    ' 定数定義
    '------------------------------------------------------------------------------------------------------------------------------
    Private Const pri_conLblSFmtStr As String = "0.00"                                      ' データラベルの書式文字列
    ''' <summary>
    ''' Format for the base labels' text (decBase); it is a separate constant from the sesshu
    ''' format, so either can change alone.
    ''' </summary>
    Private Const pri_conLblBFmtStr As String = "0.00"                                      ' データラベルの書式文字列

    ''' <summary>
    ''' max_bar caps the bars per graph and sizes the label arrays; cnt is both the number of graphs
    ''' and the number of parts the item list is split into.
    ''' </summary>
    Private Enum c_graph                                                                    ' グラフに関係する定数
        max_bar = 16                                                                        ' 最大棒数
        cnt = 2                                                                             ' グラフ個数
    End Enum
    ''' <summary>
    ''' Per-bar label arrays filled by subSetLabel: index i is the label over bar i, the 1 arrays
    ''' belong to the first graph and the 2 arrays to the second, and subGetTargetLabelObj picks
    ''' between them.
    ''' </summary>
    Private pri_lblSesshu1() As lblLabel                                                          ' ラベル（設定値１）
    Private pri_lblSesshu2() As lblLabel                                                          ' ラベル（設定値２）

    ''' <summary>
    ''' Base label arrays use the same indexing; all four arrays stay Nothing if subSetInit found no
    ''' items.
    ''' </summary>
    Private pri_lblBase1() As lblLabel                                                            ' ラベル（基準値１）
    Private pri_lblBase2() As lblLabel                                                            ' ラベル（基準値２）


    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Sub New()
        ' Field initializers, including the two-slot pri_uscGraph array, run right after this
        ' call, so that array exists when it is filled below.
        MyBase.New()

        'この呼び出しはデザイナで必要です。
        InitializeComponent()

        'ラベルを取得       
        pri_uscGraph(0) = uscGraph_1
        ' The pri_uscGraph index matches the graph index used by fncGetTargetData and
        ' subGetTargetLabelObj: 0 holds the first part of the items, 1 the second.
        pri_uscGraph(1) = uscGraph_2

    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 初期設定（主キー情報の食品構成グループの項目を食品構成マスタから読み、ラベルと２つのグラフを作る）
    ''' </summary>
    ''' <param name="prm_Key">主キー情報（shnksi_grp：食品構成グループコード、無ければ 0）</param>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub subSetInit(ByVal prm_Key As clsShard.srtPrmKey)
        Try
            ' Suspends layout of both graphs while they are rebuilt; the Finally block resumes it,
            ' also after the early Exit Sub or an exception.
            Me.subSetExecFlg(True)

            '食品構成の名称（コード順）
            Using tbl As DataTable = New clsDbMain().fncGetTblData(clsEnum.e_data_kind.m_shnksi, , "食品構成グループコード = " & CInt(Val(prm_Key.shnksi_grp)))
                ' intCnt becomes the row count and only names are filled here, so every value
                ' array is all zeros until subSetValue_All replaces it. Val turns a non-numeric
                ' group code into 0 before CInt.
                pri_ShnKsiData = New srtListData(tbl.Rows.Count)
                For Idx As Integer = 0 To pri_ShnKsiData.intCnt - 1
                    pri_ShnKsiData.strName(Idx) = tbl.Rows(Idx)("食品構成名").ToString
                Next
            End Using

            'バーの数、ラベル、グラフ（項目が無ければ何も描かない）
            pri_intBarCnt = fncGetBarCnt()
            ' With no items nothing is placed or drawn, and the label arrays stay Nothing.
            If pri_intBarCnt = 0 Then Exit Sub
            ' pri_intBarCnt has to be set before both calls, since label placement and the data
            ' slices depend on it.
            subSetLabel()
            For intGraph As Integer = 0 To c_graph.cnt - 1
                subSetInitGraph(fncGetTargetData(intGraph), pri_uscGraph(intGraph))
            Next

        Catch exTrns As clsShard.ThrowException
            ' Error pattern used in every method here: a ThrowException from a called method only
            ' gets this method added to its route and is rethrown as is. Any other exception is
            ' wrapped once, so the innermost method records the original error.
            exTrns.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, "")
        Finally
            Me.subSetExecFlg(False)
        End Try
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ラベルの位置調整
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Private Sub subSetLabel()
        ' Binds the designer labels into the four arrays and hides all of them. It then spreads
        ' the first pri_intBarCnt labels of each row evenly over 762 units, starting at x 60.
        ' Labels past pri_intBarCnt stay hidden, because subDraw_All and subDraw_Sel only touch
        ' indices 0 to pri_intBarCnt-1.
        Dim I As Integer
        Dim decLblSW As Decimal
        Dim decBGap As Decimal
        Dim decLblStPos As Decimal
        Dim intLblStPos As Integer
        Try
            'ラベルオブジェクトを配列にセット
            ReDim pri_lblBase1(c_graph.max_bar - 1)
            ReDim pri_lblBase2(c_graph.max_bar - 1)
            ReDim pri_lblSesshu1(c_graph.max_bar - 1)
            ReDim pri_lblSesshu2(c_graph.max_bar - 1)
            pri_lblBase1(0) = lblBase1_1
            pri_lblBase1(1) = lblBase1_2
            pri_lblBase1(2) = lblBase1_3
            pri_lblBase1(3) = lblBase1_4
            pri_lblBase1(4) = lblBase1_5
            pri_lblBase1(5) = lblBase1_6
            pri_lblBase1(6) = lblBase1_7
            pri_lblBase1(7) = lblBase1_8
            pri_lblBase1(8) = lblBase1_9
            pri_lblBase1(9) = lblBase1_10
            pri_lblBase1(10) = lblBase1_11
            pri_lblBase1(11) = lblBase1_12
            pri_lblBase1(12) = lblBase1_13
            pri_lblBase1(13) = lblBase1_14
            pri_lblBase1(14) = lblBase1_15
            pri_lblBase1(15) = lblBase1_16

            pri_lblBase2(0) = lblBase2_1
            pri_lblBase2(1) = lblBase2_2
            pri_lblBase2(2) = lblBase2_3
            pri_lblBase2(3) = lblBase2_4
            pri_lblBase2(4) = lblBase2_5
            pri_lblBase2(5) = lblBase2_6
            pri_lblBase2(6) = lblBase2_7
            pri_lblBase2(7) = lblBase2_8
            pri_lblBase2(8) = lblBase2_9
            pri_lblBase2(9) = lblBase2_10
            pri_lblBase2(10) = lblBase2_11
            pri_lblBase2(11) = lblBase2_12
            pri_lblBase2(12) = lblBase2_13
            pri_lblBase2(13) = lblBase2_14
            pri_lblBase2(14) = lblBase2_15
            pri_lblBase2(15) = lblBase2_16

            pri_lblSesshu1(0) = lblSesshu1_1
            pri_lblSesshu1(1) = lblSesshu1_2
            pri_lblSesshu1(2) = lblSesshu1_3
            pri_lblSesshu1(3) = lblSesshu1_4
            pri_lblSesshu1(4) = lblSesshu1_5
            pri_lblSesshu1(5) = lblSesshu1_6
            pri_lblSesshu1(6) = lblSesshu1_7
            pri_lblSesshu1(7) = lblSesshu1_8
            pri_lblSesshu1(8) = lblSesshu1_9
            pri_lblSesshu1(9) = lblSesshu1_10
            pri_lblSesshu1(10) = lblSesshu1_11
            pri_lblSesshu1(11) = lblSesshu1_12
            pri_lblSesshu1(12) = lblSesshu1_13
            pri_lblSesshu1(13) = lblSesshu1_14
            pri_lblSesshu1(14) = lblSesshu1_15
            pri_lblSesshu1(15) = lblSesshu1_16

            pri_lblSesshu2(0) = lblSesshu2_1
            pri_lblSesshu2(1) = lblSesshu2_2
            pri_lblSesshu2(2) = lblSesshu2_3
            pri_lblSesshu2(3) = lblSesshu2_4
            pri_lblSesshu2(4) = lblSesshu2_5
            pri_lblSesshu2(5) = lblSesshu2_6
            pri_lblSesshu2(6) = lblSesshu2_7
            pri_lblSesshu2(7) = lblSesshu2_8
            pri_lblSesshu2(8) = lblSesshu2_9
            pri_lblSesshu2(9) = lblSesshu2_10
            pri_lblSesshu2(10) = lblSesshu2_11
            pri_lblSesshu2(11) = lblSesshu2_12
            pri_lblSesshu2(12) = lblSesshu2_13
            pri_lblSesshu2(13) = lblSesshu2_14
            pri_lblSesshu2(14) = lblSesshu2_15
            pri_lblSesshu2(15) = lblSesshu2_16

            '非表示
            For I = 0 To 15
                ' Hiding all 16 clears labels that an earlier, larger bar count had made visible.
                pri_lblSesshu1(I).Visible = False
                pri_lblBase1(I).Visible = False

                pri_lblSesshu2(I).Visible = False
                pri_lblBase2(I).Visible = False
            Next

            'ラベルを配置
            decLblSW = 762 / pri_intBarCnt                      ' ラベル幅
            ' Half of what remains of the slot after subtracting 54. With 16 bars the slot is
            ' 47.625 and this offset is negative, -3.1875.
            decBGap = (decLblSW - 54) / 2                       ' 棒とラベル位置のズレ
            For I = 0 To pri_intBarCnt - 1
                ' Example with 8 bars: the slot is 95.25 and the offset 20.625, so bar 0 sits at
                ' 80.625 (81 after CInt) and bar 1 at 175.875 (176).
                decLblStPos = (I * decLblSW) + 60 + decBGap
                intLblStPos = CInt(decLblStPos)
                ' Both rows of a graph share the same x; the first graph's rows are at y 3 and 16,
                ' the second graph's at 303 and 316.
                pri_lblSesshu1(I).Location = New Point(intLblStPos, 3)
                pri_lblBase1(I).Location = New Point(intLblStPos, 16)
                pri_lblSesshu2(I).Location = New Point(intLblStPos, 303)
                pri_lblBase2(I).Location = New Point(intLblStPos, 316)

            Next

        Catch exTrns As clsShard.ThrowException
            exTrns.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' １ページあたりのバーの数
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Private Function fncGetBarCnt() As Object
        ' Divides the item count by the graph count with /, which yields a Double (13 items give
        ' 6.5). fncHasuShori in kiriage mode with 0 digits makes that a whole number, which is
        ' then capped at 16. The result is returned as Object and converted to Integer when
        ' subSetInit stores it.
        Dim intBarCnt As Integer

        'グラフあたりのバーの数
        intBarCnt = CInt(pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.kiriage, pri_ShnKsiData.intCnt / c_graph.cnt, 0))
        ' Under the cap, graph 1 ends at index 31, so items from index 32 on appear in neither
        ' graph.
        If intBarCnt > c_graph.max_bar Then intBarCnt = c_graph.max_bar

        '返り値
        Return intBarCnt

    End Function

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' データの切り出し
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Private Function fncGetTargetData(ByVal prm_intGraphIdx As Integer) As srtListData
        ' Copies one graph's slice of pri_ShnKsiData into a new srtListData of exactly
        ' pri_intBarCnt slots, so callers can always index 0 to pri_intBarCnt-1. intCnt is the
        ' first source index and intLast the last, clipped to the final item. Slots past the
        ' copied items keep their defaults: Nothing for the name, zero for the values. Example: 13
        ' items with 7 bars give graph 1 source indices 7 to 12 in slots 0 to 5, leaving slot 6
        ' empty.
        Dim intIdx As Integer
        Dim intLast As Integer
        Dim intCnt As Integer
        Dim ReturnData As srtListData
        Dim intWkIdx As Integer
        Try
            'インデックスのセット
            intCnt = prm_intGraphIdx * pri_intBarCnt
            intLast = ((prm_intGraphIdx + 1) * pri_intBarCnt) - 1
            If intLast > pri_ShnKsiData.intCnt - 1 Then intLast = pri_ShnKsiData.intCnt - 1

            '処理
            ReturnData = New srtListData(pri_intBarCnt)
            intIdx = 0
            For intWkIdx = intCnt To intLast
                ReturnData.strName(intIdx) = pri_ShnKsiData.strName(intWkIdx)
                ' Every value array is read at the source index, so an array given to
                ' subSetValue_All or subSetValue_Sel with fewer entries than the item count makes
                ' this copy throw.
                ReturnData.decBase(intIdx) = pri_ShnKsiData.decBase(intWkIdx)
                ReturnData.decRation_B(intIdx) = pri_ShnKsiData.decRation_B(intWkIdx)
                ReturnData.decRation_D(intIdx) = pri_ShnKsiData.decRation_D(intWkIdx)
                ReturnData.decJisseki_B(intIdx) = pri_ShnKsiData.decJisseki_B(intWkIdx)
                ReturnData.decJisseki_D(intIdx) = pri_ShnKsiData.decJisseki_D(intWkIdx)

                intIdx += 1
            Next

            '返り値
            Return ReturnData

        Catch exTrns As clsShard.ThrowException
            exTrns.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' グラフの初期設定
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Private Sub subSetInitGraph(ByVal prm_srtListData As srtListData, ByRef prm_uscGraph As uscGraphImgBar)
        Try
            ' Builds the graph from the names and decRation_B, which is all zeros when called from
            ' subSetInit. It passes 2 as the data count, matching the Data1 and Data2 arrays that
            ' subDraw_All sets. It sizes the chart to the control itself, renders the image and
            ' disables the control so it only displays.
            With prm_uscGraph
                'イニシャル
                .subSetInit(prm_srtListData.strName, prm_srtListData.decRation_B, "")
                'データの数
                .subSetDataCnt(c_graph.cnt)
                'チャートサイズ
                .subSetChartSize(.Size.Width, .Size.Height)
                'ラベルフォントサイズ
                .subSetLabelFontSize(9, 9)
                'イメージ作成
                .fncCreateImg()
                '操作不可
                .Enabled = False
            End With

        Catch exTrns As clsShard.ThrowException
            exTrns.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 値の設定（全体）
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub subSetValue_All(ByVal prm_decDataList() As Decimal, ByVal prm_decBaseList() As Decimal, ByVal prm_decJissekiList() As Decimal)
        '値の設定
        pri_ShnKsiData.decRation_B = prm_decDataList
        ' These assignments store the caller's arrays themselves rather than copies, so later
        ' changes the caller makes to them show up on the next draw.
        pri_ShnKsiData.decBase = prm_decBaseList
        pri_ShnKsiData.decJisseki_B = prm_decJissekiList
        ' The D fields start as the very same arrays as the B fields, so subDraw_All draws
        ' identical Data1 and Data2 until subSetValue_Sel is called. subSetValue_Sel swaps the
        ' references instead of writing elements, so the B data is not changed through this
        ' sharing.
        pri_ShnKsiData.decRation_D = pri_ShnKsiData.decRation_B
        pri_ShnKsiData.decJisseki_D = pri_ShnKsiData.decJisseki_B

    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 値の設定（選択）
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub subSetValue_Sel(ByVal prm_decDataList() As Decimal, ByVal prm_decJissekiList() As Decimal)
        '値の設定
        pri_ShnKsiData.decRation_D = prm_decDataList
        ' Only the D fields change; decBase and the B arrays from subSetValue_All remain, so
        ' subDraw_Sel can redraw the selection against them.
        pri_ShnKsiData.decJisseki_D = prm_decJissekiList

    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 描画（全体）
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub subDraw_All()
        ' For each graph, draws decRation_B as the first series and decRation_D as the second, and
        ' writes decBase and decJisseki_B into all pri_intBarCnt label pairs, making them visible
        ' even when zero. intPage Mod 2 equals intPage here, since there are exactly two pages.
        Dim intPage As Integer
        Dim intTgtGraph As Integer
        Dim srtTgtData As srtListData
        Dim intIdx As Integer

        Try
            'ページループ
            For intPage = 0 To c_graph.cnt - 1
                'データの取得
                srtTgtData = fncGetTargetData(intPage)

                'ターゲットグラフの特定
                intTgtGraph = intPage Mod 2

                'グラフ処理
                With pri_uscGraph(intTgtGraph)
                    .subSetData_Data1(srtTgtData.decRation_B)                           'データの設定
                    .subSetData_Data2(srtTgtData.decRation_D)                           'データの設定
                End With

                'ラベル処理
                For intIdx = 0 To pri_intBarCnt - 1
                    'オブジェクトの取得
                    Dim lblWk1 As lblLabel = Nothing
                    Dim lblWk2 As lblLabel = Nothing
                    ' subGetTargetLabelObj returns the base label first and the sesshu label
                    ' second, so lblWk1 is the base label and lblWk2 the sesshu label.
                    subGetTargetLabelObj(intTgtGraph, intIdx, lblWk1, lblWk2)

                    '値の設定
                    lblWk1.Text = srtTgtData.decBase(intIdx).ToString(pri_conLblBFmtStr)
                    lblWk1.Visible = True
                    lblWk2.Text = srtTgtData.decJisseki_B(intIdx).ToString(pri_conLblSFmtStr)
                    lblWk2.Visible = True
                Next

            Next
        Catch exTrns As clsShard.ThrowException
            exTrns.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 描画（選択）
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub subDraw_Sel()
        ' Updates only the second series and the sesshu label text, both from the D arrays. The
        ' first series and the base label text stay as subDraw_All left them, so the base labels
        ' carry values only once subDraw_All has run.
        Dim intPage As Integer
        Dim intTgtGraph As Integer
        Dim srtTgtData As srtListData
        Dim intIdx As Integer

        Try
            'ページループ
            For intPage = 0 To c_graph.cnt - 1
                'データの取得
                srtTgtData = fncGetTargetData(intPage)

                'ターゲットグラフの特定
                intTgtGraph = intPage Mod 2

                'グラフ処理
                With pri_uscGraph(intTgtGraph)
                    .subSetData_Data2(srtTgtData.decRation_D)                           'データの設定
                End With

                'ラベル処理
                For intIdx = 0 To pri_intBarCnt - 1
                    'オブジェクトの取得
                    Dim lblWk1 As lblLabel = Nothing
                    Dim lblWk2 As lblLabel = Nothing
                    subGetTargetLabelObj(intTgtGraph, intIdx, lblWk1, lblWk2)

                    '値の設定
                    lblWk2.Text = srtTgtData.decJisseki_D(intIdx).ToString(pri_conLblSFmtStr)
                    ' Both labels of a bar are hidden first and shown together only when either
                    ' value is above zero. decJisseki_D 0 with base 2.00 shows both, the sesshu
                    ' label reading 0.00. Both zero hides both, which also hides the empty padding
                    ' slots.
                    lblWk1.Visible = False
                    lblWk2.Visible = False
                    If srtTgtData.decJisseki_D(intIdx) > 0 Or srtTgtData.decBase(intIdx) > 0 Then
                        lblWk1.Visible = True                                           'データは常にゼロもあり得るため、表示優先度の高いものに合わせて表示
                        lblWk2.Visible = True                                           'データは常にゼロもあり得るため、表示優先度の高いものに合わせて表示
                    End If
                Next

            Next
        Catch exTrns As clsShard.ThrowException
            exTrns.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub


    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ラベルオブジェクトの取得
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Private Sub subGetTargetLabelObj(ByVal prm_intTgtGraph As Integer, ByVal prm_intBarIdx As Integer, _
                                     ByRef prm_lblBase As lblLabel, ByRef prm_lblSesshu As lblLabel)

        Try
            ' Any graph index other than 0 selects the second label set. prm_intBarIdx must be
            ' below 16, or the array access throws and the exception is wrapped below.
            If prm_intTgtGraph = 0 Then
                prm_lblBase = pri_lblBase1(prm_intBarIdx)
                prm_lblSesshu = pri_lblSesshu1(prm_intBarIdx)
            Else
                prm_lblBase = pri_lblBase2(prm_intBarIdx)
                prm_lblSesshu = pri_lblSesshu2(prm_intBarIdx)
            End If

        Catch exTrns As clsShard.ThrowException
            exTrns.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                               MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                                     MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                     MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '''------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 実行フラグ
    ''' </summary>
    ''' <remarks></remarks>
    '''------------------------------------------------------------------------------------------------------------------------
    Public Sub subSetExecFlg(ByVal blnExecFlg As Boolean)
        Try
            ' True suspends layout of both graphs and False resumes it with an immediate layout
            ' pass; subSetInit pairs the two through its Finally block.
            If blnExecFlg = True Then
                '一時停止
                Me.uscGraph_1.SuspendLayout()
                Me.uscGraph_2.SuspendLayout()
            Else
                '再開
                Me.uscGraph_1.ResumeLayout(True)
                Me.uscGraph_2.ResumeLayout(True)
            End If
            '実行フラグの設定
            pri_blnExecFlg = blnExecFlg
        Catch ex As Exception

        End Try
    End Sub

    '*************************************************************************************************************************************
    '部品
    '*************************************************************************************************************************************
    Private Structure srtListData
        ''' <summary>
        ''' Parallel arrays holding one entry per item, so index i in every array refers to the same
        ''' item. Copies of the structure share these arrays, since arrays are reference types.
        ''' </summary>
        Public intCnt As Integer
        Public strName() As String
        Public decBase() As Decimal
        Public decJisseki_B() As Decimal
        Public decJisseki_D() As Decimal
        Public decRation_B() As Decimal
        Public decRation_D() As Decimal

        ''' <summary>
        ''' ReDim with intCnt - 1 gives arrays of exactly intCnt elements; a count of 0 gives empty
        ''' arrays.
        ''' </summary>
        Public Sub New(ByVal prm_intCnt As Integer)
            intCnt = prm_intCnt

            ReDim strName(intCnt - 1)
            ReDim decBase(intCnt - 1)
            ReDim decJisseki_B(intCnt - 1)
            ReDim decJisseki_D(intCnt - 1)
            ReDim decRation_B(intCnt - 1)
            ReDim decRation_D(intCnt - 1)

        End Sub
    End Structure
    '------------------------------------------------------------------------------------------------------------------------------
    ' 変数定義
    '------------------------------------------------------------------------------------------------------------------------------
    Private pri_uscGraph(c_graph.cnt - 1) As uscGraphImgBar                                 ' グラフオブジェクト
    ''' <summary>
    ''' Bars per graph, set by subSetInit through fncGetBarCnt. It stays 0 when the group has no
    ''' items, which makes every label loop empty.
    ''' </summary>
    Private pri_intBarCnt As Integer                                                        ' バーの数

    ''' <summary>
    ''' intCnt and strName are set by subSetInit; subSetValue_All and subSetValue_Sel set the arrays.
    ''' </summary>
    Private pri_ShnKsiData As srtListData

    ''' <summary>
    ''' Supplies fncHasuShori to fncGetBarCnt.
    ''' </summary>
    Private pri_clsCom As New clsCommon                                                     ' 汎用処理クラス
    ''' <summary>
    ''' Holds the last flag passed to subSetExecFlg.
    ''' </summary>
    Private pri_blnExecFlg As Boolean = False                                               ' 一時停止用フラグ 
End Class
