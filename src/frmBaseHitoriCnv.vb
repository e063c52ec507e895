''' <summary>
''' Lets the user choose a multiplier per dish for converting quantities to one-person portions, and
''' passes the result back through the shared pro_srtPrmkey object. Initialisation fills one grid
''' row per entry of pro_srtPrmkey.kon with the dish name and a multiplier of 1.0, and clears any
''' earlier selection. The radio control switches between one overall multiplier and editable
''' per-row multipliers. The init button copies a single value into every row. Executing joins one
''' multiplier per row into a tab-separated string, marks the key as selected, hands the string to
''' subSetPrmKey and closes the form.
''' </summary>
Public Class frmBaseHitoriCnv
    Inherits frmBaseOrgSub

    Private pri_strGmnNm As String = "一人分量変換"
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '変更不要:プロパティに内容格納
        pro_strGmnNm = pri_strGmnNm
    End Sub

    '================================================================================
    ' COMMENT : カラム定数定義
    '================================================================================
    Protected Enum e_col_no
        ''' <summary>
        ''' Members 0 to 3 are grid column indexes and must follow the order in which
        ''' subOvrInitBefore adds the columns; max_col_no shares the value 3 with ritu.
        ''' </summary>
        key
        no
        ryo_nm
        ritu
        max_col_no = ritu
        max_disp_row_cnt = 15
        max_row_cnt = 0
    End Enum

#Region "サブルーチン"

#Region "INIT"
    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click
        With spdList
            ' Overwrites every row's multiplier with the uscRiruRyo value, including rows the user
            ' has already edited.
            For cntIndex As Integer = 0 To .Prp_RowCnt - 1
                .subSetValue(cntIndex, e_col_no.ritu, uscRiruRyo.Prp_Value)
            Next
        End With
    End Sub
#End Region

#Region "ラジオボタン選択されたときの機能"
    Private Sub uscRdoCnv_Selected(ByVal prm_Index As Integer) Handles uscRdoCnv.evtCheckedChanged
        ' Index 0 selects the overall multiplier and index 1 the per-row grid. For example, 0
        ' gives intIndex 1, so bolEnable is True and bolEnable2 is False. Any index other than 0
        ' or 1 disables both sets of controls.
        Dim intIndex As Integer = If(prm_Index = 0, 1, 0)

        Dim bolEnable As Boolean = (intIndex <> 0)
        Dim bolEnable2 As Boolean = (prm_Index = 1)

        'コントロールの有効無効
        uscRiruAll.Enabled = bolEnable
        uscRiruRyo.Enabled = bolEnable2
        btnInit.Enabled = bolEnable2
        spdList.Enabled = bolEnable2
        spdList.subSetEnableForeColor(Color.Gray)

    End Sub
#End Region

#Region "初期設定"
    Protected Overrides Sub subOvrInitBefore()
        Try
            Dim cls As New clsCommon
            cls.subSetIconBtn(btnExecute, My.Resources.recycle, 3)

            spdList.subSetInit( _
                clsEnum.e_spd_op_mode.nomal, False, 0, True, False, -1, -1, -1, -1, 20, _
                True, True, True, Nothing, False, False, 2, True, False, True, _
                True, False, 0, True, False, False, False, False _
                )
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Nothing, 100, False, False, System.Windows.Forms.ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 40, True, True, Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "料理名", 240, True, True, Nothing, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, System.Windows.Forms.ImeMode.On)
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "乗率", 70, False, True, Nothing, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", True, 0, False, Nothing, 2, 9.99, 0, False, 1, "0")
            ' Creates one data row per kon entry, so row i corresponds to kon(i) both here and in
            ' the string built by subOvrExecuteMain.
            spdList.subSetListDataInit(pro_srtPrmkey.kon.Length, -1, 0, 0, 0)
            spdList.subSetAutoNo(e_col_no.no, 0)

            'コントロールの有効無効設定
            uscRdoCnv_Selected(0)

            '料理名称設定
            For intCnt As Integer = 0 To pro_srtPrmkey.kon.Length - 1
                With pro_srtPrmkey.kon(intCnt)
                    spdList.subSetText(intCnt, e_col_no.ryo_nm, .name)
                    ' Every row starts at a multiplier of 1.0 until the user or the init button
                    ' changes it.
                    spdList.subSetValue(intCnt, e_col_no.ritu, 1.0)
                End With
            Next
            spdList.subSetActiveCell(0, e_col_no.ryo_nm, clsEnum.e_focus_set.fcs_none)
            ' Clears the result of any previous run. Because initialisation leaves selected False,
            ' only a run that reaches subOvrExecuteMain reports a selection.
            pro_srtPrmkey.selected = False
            pro_srtPrmkey.prm_ary_key = Nothing

        Catch ex As clsShard.ThrowException
            ' A ThrowException gets this method added to its path and is rethrown. Any other
            ' exception is wrapped into a new ThrowException below.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

        Finally
            '実行不可
            spdList.subSetExecFlg(False)
        End Try

    End Sub
#End Region

#Region "メイン処理"
    Protected Overrides Sub subOvrExecuteMain()

        Try
            Dim strList As String = ""
            With spdList
                For cntIndex As Integer = 0 To .Prp_RowCnt - 1
                    ' In overall mode every row gets the same uscRiruAll value; otherwise each row
                    ' contributes its own grid value. For example, three rows in overall mode with
                    ' 1.5 give "1.5", tab, "1.5", tab, "1.5". The first entry has no leading tab,
                    ' so the string holds one entry per row.
                    strList = strList & (If(cntIndex = 0, "", vbTab) & If(uscRdoCnv.Prp_BtnSelectedIdx = 0, uscRiruAll.Prp_Value.ToString, .fncGetValue(cntIndex, e_col_no.ritu, True)))
                Next
            End With

            'キーを設定
            pro_srtPrmkey.selected = True
            ' The string is passed on only after selected is set to True, and the form closes
            ' right after.
            pro_srtPrmkey.subSetPrmKey(strList)

            subOvrFormClose()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub
#End Region

#End Region



End Class
