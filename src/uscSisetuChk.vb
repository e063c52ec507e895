''' <summary>
''' A user control that shows five facility check boxes, labels them from the facility table and
''' reports back which ones are checked, as facility numbers or names. subSetInit must run first: it
''' gathers the five designer check boxes into the array that every other method indexes, then
''' blanks and disables them all. It then enables and labels only the boxes whose KEY1 appears in
''' the table, and checks the box of the first row. Each check-state change is passed on through
''' evtCheckedChanged. Errors are wrapped in, or extended on, clsShard.ThrowException with the
''' current class and method name, then rethrown.
''' </summary>
Public Class uscSisetuChk
    Inherits uscBaseOrg

#Region "定数定義"

    '枝番定義(“0”は不可)
    Protected Enum e_sisetu
        min_kbn = 0 '施設（小計）
        ''' <summary>
        ''' max_kbn is the last array index, so the loops running 0 To max_kbn cover all five boxes;
        ''' subSetControlArray sizes the array with its own literal 4, so both must change together.
        ''' </summary>
        max_kbn = 4 '施設（その他１）
    End Enum
#End Region

#Region "変数定義"
    '2013/12/12 サイズ変更対応
    Private pri_srtPrmkey As clsShard.srtPrmKey                 'さ往文字用パラメータ
    ''' <summary>
    ''' Filled only by subSetControlArray, so it is Nothing until subSetInit runs; any public method
    ''' called earlier fails, and the failure is wrapped as ThrowException.
    ''' </summary>
    Private pri_chkSisetu() As chkCheckBox                '施設チェックボックス 1 ～ 施設の種類数(5)
    ''' <summary>
    ''' Holds KEY1 of the table's first row and is the fallback for fncGetFisrtSisetuNo when nothing
    ''' is checked; it stays 0 if the table returns no rows.
    ''' </summary>
    Private pri_intFirstSisetu As Integer                       '最初に選択された施設ボタンのシーケンス
#End Region

    ''' <summary>
    ''' Carries no arguments, so a listener must call fncGetCheckedSisetuNo or fncGetCheckedSisetuNm
    ''' to learn the new state.
    ''' </summary>
    Public Event evtCheckedChanged()

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Prp_FontSize = clsEnum.e_font_size.fontsize_12
    End Sub

#Region "枝番チェックボックス クリック時"
    ''' <summary>
    ''' 枝番チェックボックス クリック時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkSisetu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSisetu0.CheckedChanged, chkSisetu1.CheckedChanged, chkSisetu2.CheckedChanged, chkSisetu3.CheckedChanged, chkSisetu4.CheckedChanged
        ' Raised for every change of Checked, including changes made by subSetSisetuTxt,
        ' subCheckedSisetuNo and subCheckedAll, so listeners can run during subSetInit.
        RaiseEvent evtCheckedChanged()
    End Sub
#End Region

#Region "初期処理"
    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <param name="prmKey"></param>
    ''' <remarks></remarks>
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey)
        Try
            'コントロールリストを配列に設定する
            subSetControlArray()
            pri_srtPrmkey = prmKey

            ' subSetSisetuTxt indexes pri_chkSisetu, so the array built above must exist before
            ' this call.
            Call subSetSisetuTxt()
        Catch tex As clsShard.ThrowException
            ' A ThrowException from a deeper call gets this method appended to its call path and
            ' is rethrown as the same object.
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with its message and original exception, tagged with
            ' this class and method.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "施設テキストに値を設定"
    ''' <summary>
    ''' 施設テキストに値を設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetSisetuTxt()
        Try
            Dim clsDbMain As New clsDbMain()
            Dim intRecCnt As Integer
            Dim i As Integer

            intRecCnt = 0

            ' Resets all five boxes first, so any facility missing from the table stays blank (a
            ' single space) and disabled; Checked is not reset here.
            For i = 0 To e_sisetu.max_kbn
                pri_chkSisetu(i).Text = " "
                pri_chkSisetu(i).Enabled = False
            Next

            With clsDbMain
                Dim dtbMain As DataTable
                Dim intSeq As Integer

                '施設情報を取得
                dtbMain = .fncGetTblData(clsEnum.e_data_kind.n_sisetu, "施設番号", "", "", "", "", clsEnum.e_db_kind.none)
                ' The Using block disposes the table once the rows have been copied into the
                ' boxes.
                Using dtbMain
                    If dtbMain.Rows.Count > 0 Then
                        For intRecCnt = 0 To dtbMain.Rows.Count - 1
                            ' KEY1 is read as a one-based facility number: KEY1 "3" labels and
                            ' enables pri_chkSisetu(2). A KEY1 outside 1 to 5 or not numeric
                            ' raises an exception, which is wrapped as ThrowException.
                            intSeq = Integer.Parse(CStr(dtbMain.Rows(intRecCnt)("KEY1")))

                            With pri_chkSisetu(intSeq - 1)
                                .Text = dtbMain.Rows(intRecCnt)("施設名").ToString.Trim()
                                .Enabled = True

                                '最初の施設ボタンをチェック状態で表示する
                                If intRecCnt = 0 Then
                                    ' Only the box of row 0 is checked; a box checked earlier is
                                    ' not cleared by a repeated subSetInit.
                                    .Checked = True
                                    pri_intFirstSisetu = intSeq
                                End If
                            End With
                        Next
                    End If
                End Using
            End With

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "コントロールリストを配列に設定する"
    ''' <summary>
    ''' 施設チェックボックス Panel上をリスト コントロールの収集をコントロール配列に追加
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetControlArray()
        Try
            Dim intArrayMax As Integer = 4
            ' ReDim with upper bound 4 gives five elements, indices 0 to 4, matching chkSisetu0 to
            ' chkSisetu4.
            ReDim pri_chkSisetu(intArrayMax)
            pri_chkSisetu(0) = chkSisetu0
            pri_chkSisetu(1) = chkSisetu1
            pri_chkSisetu(2) = chkSisetu2
            pri_chkSisetu(3) = chkSisetu3
            pri_chkSisetu(4) = chkSisetu4
        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "選択されている施設の番号を返す"
    ''' <summary>
    ''' 選択されている施設の番号
    ''' </summary>
    ''' <param name="prm_blnMsg"></param>
    ''' <param name="prm_title"></param>
    ''' <returns>選択されている施設の番号</returns>
    ''' <remarks></remarks>
    Public Function fncGetCheckedSisetuNo(Optional ByVal prm_blnMsg As Boolean = False, Optional ByVal prm_title As String = "") As Integer()
        Try
            ' The helper fills both arrays through ByRef; this function keeps only the numbers,
            ' which is an empty array when nothing is checked.
            Dim intSisetuNo() As Integer = {}
            Dim strSisetuNm() As String = {}

            'サブルーチンを呼び出し
            subGetCheckedValue(intSisetuNo, strSisetuNm, prm_blnMsg, prm_title)

            Return intSisetuNo

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Same as fncGetCheckedSisetuNo but returns the box texts, which are the trimmed 施設名 values
    ''' set during initialization, in the same order as the numbers.
    ''' </summary>
    Public Function fncGetCheckedSisetuNm(Optional ByVal prm_blnMsg As Boolean = False, Optional ByVal prm_title As String = "") As String()
        Try
            Dim intSisetuNo() As Integer = {}
            Dim strSisetuNm() As String = {}

            'サブルーチンを呼び出し
            subGetCheckedValue(intSisetuNo, strSisetuNm, prm_blnMsg, prm_title)

            Return strSisetuNm

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
#End Region

#Region "選択されている施設の値(番号)を返す"
    ''' <summary>
    ''' 選択されている施設の番号
    ''' </summary>
    ''' <param name="prm_intSisetuNo"></param>
    ''' <param name="prm_strSisetuNm"></param>
    ''' <param name="prm_blnMsg"></param>
    ''' <remarks></remarks>
    Private Sub subGetCheckedValue(ByRef prm_intSisetuNo() As Integer, ByRef prm_strSisetuNm As String(), Optional ByVal prm_blnMsg As Boolean = False, Optional ByVal prm_title As String = "")
        Try
            ' An upper bound of -1 makes zero-length arrays, so callers get Length 0 rather than
            ' Nothing when no box is checked.
            Dim intSisetuNo(-1) As Integer
            Dim strSisetuNm(-1) As String

            Dim intCnt As Integer = 0
            Dim l As Integer = 0

            For l = 0 To e_sisetu.max_kbn

                ' Checked is read without looking at Enabled, so a disabled box that is still
                ' checked is reported too.
                If pri_chkSisetu(l).Checked Then

                    ' Both arrays grow by one per checked box and stay parallel: with boxes 1 and
                    ' 3 checked the numbers are {2, 4} and the names are those two boxes' texts.
                    ReDim Preserve intSisetuNo(intCnt)
                    ReDim Preserve strSisetuNm(intCnt)

                    intSisetuNo(intCnt) = l + 1
                    strSisetuNm(intCnt) = pri_chkSisetu(l).Text
                    intCnt = intCnt + 1

                End If
            Next

            ' The warning shows only when the caller asks for it and nothing is checked; the
            ' dialog's answer is not used, and empty arrays are still returned.
            If prm_blnMsg And intCnt = 0 Then
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_selected, prm_title, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "学校", False)
            End If

            ' Results reach the caller only through the ByRef parameters, assigned after the scan
            ' completes.
            prm_intSisetuNo = intSisetuNo
            prm_strSisetuNm = strSisetuNm

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "最初の施設番号取得"
    ''' <summary>
    ''' 最初に選択された施設ボタンのシーケンス
    ''' </summary>
    ''' <returns>施設番号</returns>
    ''' <remarks></remarks>
    Public Function fncGetFisrtSisetuNo() As Integer
        Try
            Dim intSisetuNo() As Integer = {}
            Dim strSisetuNm() As String = {}

            'チェックされている施設の値を返す
            subGetCheckedValue(intSisetuNo, strSisetuNm)

            'どの施設も選択されていない場合
            If intSisetuNo.Length = 0 Then
                ' When nothing is checked, returns the first table row's KEY1 (for example, 2 if
                ' that row's KEY1 was 2). Otherwise it returns the lowest checked number, not the
                ' box the user checked first.
                ReDim intSisetuNo(0)
                intSisetuNo(0) = pri_intFirstSisetu
            End If

            Return intSisetuNo(0)

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
#End Region

#Region "施設をチェックする"
    ''' <summary>
    ''' 施設をチェックする
    ''' </summary>
    ''' <param name="prm_intSisetuNo"></param>
    ''' <remarks></remarks>
    Public Sub subCheckedSisetuNo(ByVal prm_intSisetuNo As Integer)
        ' prm_intSisetuNo is used directly as a zero-based array index, unlike the one-based
        ' numbers returned above: passing 3 checks the box for facility number 4. The box's
        ' Enabled state is not checked, and a value outside 0 to 4 raises a wrapped exception.
        Try
            'チェック状態にする
            pri_chkSisetu(prm_intSisetuNo).Checked = True
        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

#Region "すべての施設をチェックする。"
    ''' <summary>
    ''' 施設一括チェック機能
    ''' </summary>
    ''' <param name="prm_blnChecked"></param>
    ''' <remarks></remarks>
    Public Sub subCheckedAll(ByVal prm_blnChecked As Boolean)
        Try
            Dim l As Integer = 0

            For l = 0 To e_sisetu.max_kbn
                With pri_chkSisetu(l)
                    ' Only enabled boxes, meaning facilities found in the table, are changed;
                    ' disabled boxes keep their current Checked state.
                    If .Enabled Then
                        .Checked = prm_blnChecked
                    End If
                End With
            Next

        Catch tex As clsShard.ThrowException
            tex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub
#End Region

End Class
