''' <summary>
''' 献立管理システム   基本献立選択画面（現バージョン）
''' </summary>
''' <remarks></remarks>
Public Class frmHListSelGen
    Inherits ComCalLib.frmBaseListSelGen

    'フォーム名表示使用
    Dim pri_strGmnNm As String = "基本献立一覧"

    ''' <summary>
    ''' The fixed screen title is copied into the base class property, which the error dialogs in
    ''' this form pass as the screen name.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Windows フォーム デザイナでのフォーム作成のサポートに必要です。
        InitializeComponent()

        'フォーム名　使用無理矢理プロパティセット
        Me.pro_strGmnNm = pri_strGmnNm
    End Sub

    ''' <summary>
    ''' 食種・時間区分変更時再表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uscSerch_Changed() Handles uscShokusyu.evtSelectedIndexChanged, uscTimeKbn.evtSelectedIndexChanged, uscKonBaseNo.evtSelectedIndexChanged
        ' Handles selection changes from the 食種, 時間区分 and base-number selectors by refreshing the
        ' base menu name label and then rebuilding the list from the current selections.
        Try
            '実行フラグが有効の時は処理を終了
            If Me.pro_blnExecFlg = True Then
                ' While the base class's execution flag is set, selection changes are ignored, so
                ' neither the name lookup nor the reload runs.
                Exit Sub
            End If

            '基本料理選択用献立原案選択取得
            Me.lblBaseKonName.Text = Me.pro_clsCom.fncGetKonGenKonName(Me.uscKonBaseNo.Prp_SelectedValue, Me.uscShokusyu.Prp_SelectedValue)

            ' The label is updated before the reload, so it already shows the newly chosen base
            ' menu even if reading the list fails.
            subOvrRead()
        Catch ex As clsShard.ThrowException
            ' A ThrowException already carries the class and method where it arose and is shown
            ' with this screen's name.
            Call ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            ' Any other exception is wrapped with this handler as its origin so it is shown
            ' through the same dialog path, with "なし" as the remark.
            Dim ex1 As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Call ex1.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Me.pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' The cursor is reset to the default whether the reload succeeded, failed or was
            ' skipped.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' オーバーライド画面個別初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitSet()
        Try
            ' Base initialisation runs first; the column settings below then adjust the grid it
            ' prepared.
            MyBase.subOvrInitSet()
            '個別初期処理
            Me.spdList.subSetColVisible(1, 1, False) '献立年月
            ' Columns 3 and 4 receive the 食種 and 時間区分 abbreviations written by subOvrRead; column
            ' 1 is still filled with the year-month but stays hidden.
            Me.spdList.subSetColVisible(3, 4, True) '食種、時間区分
            Me.spdList.subSetColHeadInf(0, 2, "献立番号", Nothing, Nothing, 0, 40, Nothing, False)

            '基本番号：基本献立検索ボックス初期化処理(全ての献立→フリーワード)
            Me.uscKonBaseNo.subSetInit(Me.pro_srtPrmkey, Me.pro_srtPrmkey.kon_gen_no, "", "", "")
            '食種：食種選択検索ボックス初期化処理
            Me.uscShokusyu.subSetInit(Me.pro_srtPrmkey, Me.pro_srtPrmkey.shokusyu_kbn, "全ての食種", "", "")
            '時間区分：時間区分検索ボックス初期化処理
            Me.uscTimeKbn.subSetInit(Me.pro_srtPrmkey, Me.pro_srtPrmkey.time_div, "全ての時間区分", "", "")

        Catch ex As clsShard.ThrowException
            Throw
        Catch ex As Exception
            '予期せぬエラー
            Dim mthod As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod
            ' Unexpected exceptions are wrapped with this method's class and name, while
            ' ThrowException passes through unchanged.
            Throw New clsShard.ThrowException(ex.Message, ex, mthod.DeclaringType.ToString, mthod.Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' オーバーライド読込処理
    ''' </summary>
    ''' <remarks>
    ''' 各一覧画面の一覧に表示するデータを読み込む
    ''' </remarks>
    Protected Overrides Sub subOvrRead()
        Try
            Dim clsDate As New clsDate 'エラー回避用クラス

            'データテーブル
            Dim dtTable As Data.DataTable
            Dim strInf As String

            Dim strOldInf As String = ""
            Dim intOldRow As Integer = -1
            Dim strNowNen As String
            Dim strWKRyoNm As String
            Dim intRyoHPos As Integer
            Dim intRyoVPos As Integer
            Dim intRyoCnt As Integer
            Dim strWKRyoNmArr() As String
            Dim strRyoNm As String
            Dim i As Integer

            ' The base number is always a condition; time and 食種 are added only when selected
            ' index is above 0, since index 0 is the "all" entry set in subOvrInitSet. For
            ' example, a time value of 3 appends "AND T_献立基本料理.時間区分 = 3".
            strInf = String.Format("T_献立基本料理.献立原案番号 = {0} ", Me.uscKonBaseNo.Prp_SelectedValue.ToString) & Environment.NewLine
            If Me.uscTimeKbn.Prp_SelectedIndex > 0 Then
                strInf &= "AND T_献立基本料理.時間区分 = " & Me.uscTimeKbn.Prp_SelectedValue.ToString & Environment.NewLine
            End If
            If Me.uscShokusyu.Prp_SelectedIndex > 0 Then
                strInf &= "AND T_献立基本料理.食種区分 = " & Me.uscShokusyu.Prp_SelectedValue.ToString & Environment.NewLine
            End If

            'In句にて使用する献立原案番号を取得する
            dtTable = Me.pro_clsDb.fncGetTblData(clsEnum.e_data_kind.k_gen29, "", strInf, "T_献立基本料理", "", "", Nothing)

            Using dtTable
                'データ数セット
                intRyoHPos = -1
                intRyoVPos = -1
                strWKRyoNmArr = Nothing
                strRyoNm = ""
                ' Columns 0 to 4 are fixed, and dish names start at column 5, so max_ryo_cnt of 10
                ' gives 15 columns; rows are allocated per data row and trimmed after grouping.
                intRyoCnt = 5 + Me.pro_srtPrmkey.sys_inf.max_ryo_cnt
                Me.spdList.subSetListDataInit(dtTable.Rows.Count, intRyoCnt, 1, 0, 0)

                For i = 0 To dtTable.Rows.Count - 1
                    ' A tab-joined key of number, year-month, time, 食種, branch and menu number
                    ' identifies one grid row; only the previous key is compared, so matching data
                    ' rows merge only when adjacent.
                    strWKRyoNm = dtTable.Rows(i)("献立原案番号").ToString
                    strWKRyoNm &= Chr(9) & dtTable.Rows(i)("献立年月").ToString  '献立年月
                    strWKRyoNm &= Chr(9) & dtTable.Rows(i)("時間区分").ToString  '時間区分
                    strWKRyoNm &= Chr(9) & dtTable.Rows(i)("食種区分").ToString  '食種区分
                    strWKRyoNm &= Chr(9) & dtTable.Rows(i)("献立枝番").ToString
                    strWKRyoNm &= Chr(9) & dtTable.Rows(i)("献立番号").ToString  '献立番号

                    ' The first key always differs from the empty initial value, so row 0 is
                    ' started by the first data row.
                    If strWKRyoNm <> strOldInf Then
                        strOldInf = strWKRyoNm
                        intRyoHPos += 1
                        intRyoVPos = 5
                        strNowNen = dtTable.Rows(i)("献立年月").ToString   '献立年月
                        Me.spdList.subSetValue(intRyoHPos, 0, strWKRyoNm) '非表示項目
                        Me.spdList.subSetValue(intRyoHPos, 1, strNowNen)  '年月
                        Me.spdList.subSetValue(intRyoHPos, 2, dtTable.Rows(i)("献立番号").ToString)               '基本献立番号
                        Me.spdList.subSetValue(intRyoHPos, 3, dtTable.Rows(i)("食種略称")) '食種マスタから取得
                        Me.spdList.subSetValue(intRyoHPos, 4, dtTable.Rows(i)("時間区分略称")) '時間区分マスタから取得
                    Else
                        ' Same key as the previous row: the dish goes in the next column, so three
                        ' matching rows fill columns 5, 6 and 7 of one grid row.
                        intRyoVPos += 1
                    End If

                    'テーブルから結果を取得する
                    strWKRyoNmArr = Me.pro_clsCom.fncGetNewLineText(dtTable.Rows(i)("料理名").ToString, 12)
                    strRyoNm = ""
                    ' The split pieces are joined with line breaks so a long dish name appears on
                    ' several lines in one cell.
                    For j As Integer = 0 To strWKRyoNmArr.Length - 1
                        '先頭行でない場合は改行をはさむ
                        strRyoNm &= If(j = 0, "", Environment.NewLine) & strWKRyoNmArr(j)
                    Next
                    ' After the loop, intRyoHPos + 1 is the count of grouped rows, which is 0 when
                    ' no data came back.
                    Me.spdList.subSetValue(intRyoHPos, intRyoVPos, strRyoNm)
                Next

                '行数を更新する
                Me.spdList.subSetRowCnt(intRyoHPos + 1)

                '件数表示
                Me.lblCnt.Text = Me.spdList.Prp_RowCnt.ToString & "件"
            End Using

            ' With at least one row, the grid is scrolled to the top and the first row made
            ' current.
            If Me.spdList.Prp_RowCnt <> 0 Then
                Dim intTopRow As Integer = 0
                Me.spdList.subSetTopRow(intTopRow)

                '現在位置の設定
                Me.spdList.subSetActiveRow(intTopRow)
            End If
        Catch ex As clsShard.ThrowException
            '自分を囲んでいる例外に自クラス名、自メソッド名を追加する
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' This class and method are appended to the exception's route before it goes back to
            ' the caller that displays it.
            Throw
        Catch ex As Exception
            'システムに予期しない例外エラーが発生しました。
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            'スプレットのフラグをfalseにする
            Me.spdList.subSetExecFlg(False)
        End Try

    End Sub

End Class
