Option Explicit On 

Partial Public Class frmBaseEditShn
    Inherits frmBaseEditOrg

    ''' <summary>
    ''' Screen name passed to the unsaved-changes confirmation in the copy-from-another-food menu.
    ''' </summary>
    Private pri_strGmnNm As String
    ''' <summary>
    ''' Display names for the six food group combo; the entry at index i pairs with the ID at the
    ''' same index in strItemData_sixshn.
    ''' </summary>
    Private strItems_sixshn() As String = {"その他", "(赤)魚・肉・卵・大豆", "(赤)乳製品・小魚", "(黄)穀類・いも・砂糖", "(黄)油脂・種実類",
                                            "(緑)緑黄色野菜", "(緑)淡色野菜・果実"}
    ''' <summary>
    ''' The integer literals are stored as strings here and become Integer again when added to the
    ''' Integer ID column in subOvrInitBefore.
    ''' </summary>
    Private strItemData_sixshn() As String = {0, 1, 2, 3, 4, 5, 6}
    ''' <summary>
    ''' Read by subOvrSetGmnPtn: when True, the delete button is disabled in edit mode whatever
    ''' lblSeibun holds.
    ''' </summary>
    Private pri_blnSeibunShn As Boolean

    ''' <summary>
    ''' The three name fields form a fallback chain on update: the weekly-report name fills the
    ''' western name when it is blank, which in turn fills the menu name when that is blank.
    ''' </summary>
    Protected WithEvents uscShnNameYobina As ComCalLib.uscComText
    Protected WithEvents uscShnNameKondate As ComCalLib.uscComText
    Protected WithEvents uscShnNameSyuho As ComCalLib.uscComText
    Protected WithEvents uscHachuTani As ComCalLib.uscComCmb
    Protected WithEvents uscHachuKbn As ComCalLib.uscComCmb
    Protected WithEvents uscKazeiKbn As ComCalLib.uscComCmb
    Protected WithEvents uscNouhinShitei As ComCalLib.uscComCmb
    ''' <summary>
    ''' The text of txtTani1 at initialisation becomes the single entry of uscHachuTani.
    ''' </summary>
    Protected WithEvents uscUnit1 As ComCalLib.uscComUnit
    Protected WithEvents btnDelete As ComCalLib.btnButton
    ''' <summary>
    ''' Holds the food key (group, code, branch) that reading, previous/next navigation and the
    ''' composite-food screen all work from.
    ''' </summary>
    Protected WithEvents uscShnCode As ComCalLib.uscShnCode
    ''' <summary>
    ''' Enabled only in search mode; pnlShnMove and the edit panel are enabled only in edit mode.
    ''' </summary>
    Protected WithEvents pnlSerch As System.Windows.Forms.Panel
    Protected WithEvents pnlShnMove As System.Windows.Forms.Panel
    Protected WithEvents uscSixshn As ComCalLib.uscComCmb
    Friend WithEvents tabMain As ComCalLib.tabTabControl
    Friend WithEvents tabPage1 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Its text length decides, with pri_blnSeibunShn, whether the delete button stays usable in
    ''' edit mode.
    ''' </summary>
    Friend WithEvents lblSeibun As ComCalLib.lblLabel
    Friend WithEvents lblSeiMsg As ComCalLib.lblLabel
    ''' <summary>
    ''' uscHachu1 selects the number of decimal places for the order unit, and uscHachu2 selects how
    ''' the digits beyond them are handled.
    ''' </summary>
    Protected WithEvents uscHachu2 As ComCalLib.uscComCmb
    Protected WithEvents uscHachu1 As ComCalLib.uscComCmb
    ''' <summary>
    ''' Its IDs are clsEnum.e_tax_rate_kbn values, and its labels come from the system tax rates.
    ''' </summary>
    Protected WithEvents uscZeirituKbn As ComCalLib.uscComCmb

#Region "各コントロールのイベント"
    'コントロール個別初期化前処理
    Protected Overrides Sub subOvrInitBefore()
        ' Built here as an ID/name table so the combo can bind its value to ID and show 名称.
        Dim dtbShnKopy As DataTable
        Dim dtbTax As DataTable
        Dim iRow As Integer
        Try
            '------------------------------------
            'コマンドボタンにアイコンを設定する
            '------------------------------------
            '削除
            pro_clsCom.subSetIconBtn(btnDelete, My.Resources.del, 3)

            '------------------------------------
            '引用食品マスタCOMBOの初期値設定
            '------------------------------------
            dtbShnKopy = New DataTable
            ' ID is typed Integer so that setting Prp_SelectedValue to the Integer 0 below matches
            ' the first row.
            dtbShnKopy.Columns.Add("ID", GetType(Integer))
            dtbShnKopy.Columns.Add("名称", GetType(String))
            ' Reads exactly seven entries, indexes 0 to 6, from both arrays, so each must hold at
            ' least seven elements before this runs. The ID values must also convert to Integer
            ' for the ID column.
            For iRow = 0 To 6
                dtbShnKopy.Rows.Add(New Object() {strItemData_sixshn(iRow), strItems_sixshn(iRow)})
            Next iRow
            uscSixshn.subSetDataSource("ID", "名称", dtbShnKopy)
            ' Value 0 selects the first row, "その他".
            uscSixshn.Prp_SelectedValue = 0

            '------------------------------------
            '発注単位小数点以下CMBの初期値設定
            '------------------------------------
            uscHachu1.cmbCom.Items.Add("小数第１位")
            ' An entry's index comes from the order it is added, so inserting or reordering
            ' entries changes what each selected index means.
            uscHachu1.cmbCom.Items.Add("小数第２位")
            uscHachu1.cmbCom.Items.Add("小数第３位")
            ' Index 0 makes the first decimal place the default.
            uscHachu1.Prp_SelectedIndex = 0
            ' subChangeLoadFlg is called on each combo filled by Items.Add here, after its default
            ' index is set.
            uscHachu1.cmbCom.subChangeLoadFlg()
            '------------------------------------
            '発注単位小数点以下処理CMBの初期値設定
            '------------------------------------
            uscHachu2.cmbCom.Items.Add("切り上げ")
            ' Index 1 ("処理無し") is the default selected below; the same ordering rule as the
            ' decimal-place list applies.
            uscHachu2.cmbCom.Items.Add("処理無し")
            uscHachu2.cmbCom.Items.Add("切り捨て")
            uscHachu2.cmbCom.Items.Add("四捨五入")
            uscHachu2.Prp_SelectedIndex = 1
            uscHachu2.cmbCom.subChangeLoadFlg()
            '------------------------------------
            '納品指定CMBの初期値設定
            '------------------------------------
            uscNouhinShitei.subSetInit(pro_srtPrmkey, "", "", "", "")
            uscNouhinShitei.Prp_SelectedIndex = 0
            '------------------------------------
            '課税区分CMBの初期化
            '------------------------------------
            uscKazeiKbn.subSetInit(pro_srtPrmkey, "", "", "", "")
            uscKazeiKbn.Prp_SelectedIndex = 0

            '------------------------------------
            '課税税率区分CMBの初期値設定
            '------------------------------------
            dtbTax = New DataTable
            dtbTax.Columns.Add("ID", GetType(Integer))
            dtbTax.Columns.Add("名称", GetType(String))
            ' Int rounds the rate down before display, and PadLeft(3) right-aligns it, e.g. 8.5
            ' shows as "  8%" and 10 as " 10%". Only entries 1 and 2 of tax_rate are used.
            dtbTax.Rows.Add(New Object() {clsEnum.e_tax_rate_kbn.tax1, (Int(pro_srtPrmkey.sys_inf.tax_rate(1))).ToString.PadLeft(3) & "%"})
            dtbTax.Rows.Add(New Object() {clsEnum.e_tax_rate_kbn.tax2, (Int(pro_srtPrmkey.sys_inf.tax_rate(2))).ToString.PadLeft(3) & "%"})
            '課税税率区分CMB
            uscZeirituKbn.subSetDataSource("ID", "名称", dtbTax)
            ' Index 0 makes the tax1 row the default.
            uscZeirituKbn.Prp_SelectedIndex = 0
            '------------------------------------
            '納品区分CMBの初期化
            '------------------------------------
            uscHachuKbn.subSetInit(pro_srtPrmkey, "", "", "", "")
            uscHachuKbn.Prp_SelectedIndex = 0
            '------------------------------------
            '本体内 独自単位CMBの初期化
            '------------------------------------
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani1.Text)
            uscHachuTani.Prp_SelectedIndex = 0
            uscHachuTani.cmbCom.subChangeLoadFlg()

            '------------------------------------
            '食品コードコントロールの初期化
            '------------------------------------
            Call Me.uscShnCode.subSetInit(pro_srtPrmkey)
            ' Whichever branch is taken, the result equals shnGun, so the group passed in through
            ' pro_srtPrmkey is preloaded.
            Me.uscShnCode.Prp_uscGunValue = If(pro_srtPrmkey.shnGun = Nothing, Nothing, pro_srtPrmkey.shnGun)
            ' The code is taken only when a group is present; with no group, both the group and
            ' the code stay Nothing.
            Me.uscShnCode.Prp_uscCodeValue = If(pro_srtPrmkey.shnGun = Nothing, Nothing, pro_srtPrmkey.shnCode)

            ' Runs last, after every combo has its list and default selection.
            Call subIniCls()

        Catch exExcept As clsShard.ThrowException
            ' A ThrowException already carries its path, so this method's name is added to it and
            ' it is rethrown; any other exception is wrapped once below.
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    'ボタン押下の使用制御設定
    Protected Overrides Sub subOvrSetGmnPtn(prm_gmn_ptn As clsEnum.e_gmn_ptn)
        ' True in search mode and False in edit mode; controls below are enabled from it or from
        ' its negation.
        Dim blnFlg As Boolean
        Try
            ' True only in search mode; every edit-side control below takes the opposite value, so
            ' the search and edit areas are never enabled together.
            blnFlg = If(prm_gmn_ptn = clsEnum.e_gmn_ptn.serch, True, False)

            'オブジェクト制御
            Select Case prm_gmn_ptn
                Case clsEnum.e_gmn_ptn.serch
                Case clsEnum.e_gmn_ptn.edit
            End Select

            '検索部分制御
            pnlSerch.Enabled = blnFlg
            ' Reading is possible only while the search area is active.
            btnRead.Enabled = blnFlg

            '編集部分制御
            pnlEdit.Enabled = Not (blnFlg)
            btnUpdate.Enabled = Not (blnFlg)
            '選択ボタン
            btnSelect.Enabled = Not (blnFlg)

            pnlShnMove.Enabled = Not (blnFlg)
            ' Enabled here for all of edit mode; the edit branch below may disable it again, so
            ' this assignment must come first.
            btnDelete.Enabled = Not (blnFlg)

            '製品開始日メッセージ
            lblSeiMsg.Visible = Not (blnFlg)

            '保存メニュー制御
            Call subMenuEnableSet(pro_menu_id.f_save, Not (blnFlg))
            '他食品複写メニュー
            Call subMenuEnableSet(pro_menu_id.t_sum, Not (blnFlg))

            '個別設定項目
            Select Case prm_gmn_ptn
                Case clsEnum.e_gmn_ptn.edit
                    ' The delete button stays enabled only when lblSeibun has text and
                    ' pri_blnSeibunShn is False; an empty label or a True flag disables it again
                    ' after the general edit-mode enable above.
                    If Not (lblSeibun.Text.Length <> 0 AndAlso pri_blnSeibunShn = False) Then
                        '成分抜き食品の場合以外､削除ボタン使用不可
                        btnDelete.Enabled = False
                    End If
            End Select

        Catch exExcept As clsShard.ThrowException
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    'モード時フォーカス制御
    Protected Overrides Sub subOvrSetGmnPtnFocus(prm_gmn_ptn As clsEnum.e_gmn_ptn)
        Try
            Select Case prm_gmn_ptn
                Case clsEnum.e_gmn_ptn.serch
                    ' In search mode, focus goes to the food key so a code can be entered straight
                    ' away.
                    uscShnCode.Focus()
                ' In edit mode, focus starts on the weekly-report name, which is the one mandatory
                ' name field.
                Case clsEnum.e_gmn_ptn.edit
                    uscShnNameSyuho.Focus()
            End Select


        Catch exExcept As clsShard.ThrowException
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    'ボタン以外の初期化処理
    Protected Overrides Sub subOvrInitMenu()
        Try
            'ファイルメニュー
            '登録メニュー
            Call ucpMenuStrip.subAddMenu(140, "登録(&S)　Ctrl+S", clsEnum.e_menu_kbn.file)
            Call ucpMenuStrip.subAddMenu(189, "終了(&Q)　Ctrl+Q", clsEnum.e_menu_kbn.file)

            ''追加のメニュー
            ''ツールメニュー
            '他食品複写メニュー
            Call subAddMenu(pro_menu_id.t_sum, "他食品からの複写", clsEnum.e_menu_kbn.tool, clsEnum.e_tool_menu_kind.tool_any)

        Catch exExcept As clsShard.ThrowException
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    'メニューボタン押下処理
    Protected Overrides Sub subOvrMenuOther(strMenuId As String)
        Dim dlgRes As System.Windows.Forms.DialogResult
        Dim blnFlg As Boolean
        Dim strGunValue As String
        Dim strCodeValue As String
        Dim strEdaValue As String
        Try

            ' strMenuId is a string, so the numeric id is compared through CStr.
            Select Case strMenuId
                '他食品複写メニュー
                Case CStr(450)
                    '編集中の場合確認処理
                    If pro_blnEditFlg = True Then
                        dlgRes = clsShard.fncShowMessage(clsEnum.e_msg_no.q_edit_change, pri_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False)
                        ' Answering No leaves the current data untouched; the Finally block still
                        ' resets the cursor.
                        If dlgRes = Windows.Forms.DialogResult.No Then
                            Exit Sub
                        End If
                    End If
                    'リスト選択へ
                    pro_clsCom.subShowNextForm(Me, "frmListSelShn", pro_srtPrmkey, False, True, True, True)
                    '選択された場合'
                    blnFlg = pro_srtPrmkey.selected
                    If blnFlg = True Then
                        ' select_inf is read as group, code and branch, in that order.
                        strGunValue = pro_srtPrmkey.select_inf(0).ToString
                        strCodeValue = pro_srtPrmkey.select_inf(1).ToString
                        strEdaValue = pro_srtPrmkey.select_inf(2).ToString
                        ' True here, where the food is copied from another one, and False in
                        ' subOvrRead is the only difference between the two calls.
                        Call subDispData(strGunValue, strCodeValue, strEdaValue, True)
                        'データ変更あり
                        subEditChanged()
                    End If
            End Select

        Catch exExcept As clsShard.ThrowException
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally
            'カーソルを元に戻す
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '読込時エラーチェック
    Protected Overrides Function fncOvrReadErrChk() As Boolean
        Try
            '食品群必須
            If uscShnCode.Prp_uscGunValue = 0 Then
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "食品群", False)
                'メッセージ後、フォーカスセット
                uscShnCode.uscGun.Focus()
                Return False
            End If
            '食品コード必須
            If uscShnCode.Prp_uscCodeValue = 0 Then
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "食品コード", False)
                'メッセージ後、フォーカスセット
                uscShnCode.uscCode.Focus()
                Return False
            End If

        Catch exExcept As clsShard.ThrowException
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
        ' Reached only when both the group and the code are non-zero.
        Return True
    End Function

    '読込処理 
    Protected Overrides Sub subOvrRead()
        Try
            ' Reads the key currently shown in the code control; False marks a plain read, not a
            ' copy.
            Call subDispData(uscShnCode.Prp_uscGunValue, uscShnCode.Prp_uscCodeValue, uscShnCode.Prp_uscEdaValue, False)
        Catch exExcept As clsShard.ThrowException
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '食品更新時のエラーチェック
    Protected Overrides Function fncOvrUpdErrChk() As Boolean
        ' Stays True; each failed check returns False directly.
        Dim blnFlg As Boolean = True
        Try
            '食品名週報用が未入力の場合エラー
            If uscShnNameSyuho.Prp_Text.Trim.Length = 0 Then
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "食品名(週報用)", False)
                'メッセージ後、フォーカスセット
                uscShnNameSyuho.Focus()
                '更新処理中断
                Return False
            End If
            '食品名洋名が未入力の場合常に食品名週報用の内容を設定する
            If uscShnNameYobina.Prp_Text.Trim.Length = 0 Then
                ' The untrimmed weekly-report text is copied.
                uscShnNameYobina.Prp_Text = uscShnNameSyuho.Prp_Text
            End If
            '食品名献立表用が未入力の場合常に食品名洋名の内容を設定する
            If uscShnNameKondate.Prp_Text.Trim.Length = 0 Then
                uscShnNameKondate.Prp_Text = uscShnNameYobina.Prp_Text
            End If
        Catch exExcept As clsShard.ThrowException
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
        Return blnFlg
    End Function

    '選択ボタン押下時処理
    Protected Overrides Sub subOvrSelect()
        Try
            ' Always moves to the first tab, so editing resumes on the main page.
            Me.tabMain.SelectedTab = Me.tabPage1
        Catch exExcept As clsShard.ThrowException
            exExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '一覧検索で選択された食品を読み込む
    Private Sub uscShnCode_evtSelected(ByVal prmkey As clsShard.srtPrmKey) Handles uscShnCode.evtSelected
        ' As an event handler it has no caller to rethrow to, so errors are shown to the user
        ' here.
        Try
            ' select_inf holds group, code and branch; the group and code must be numeric text, or
            ' CInt throws and the message below is shown.
            Me.uscShnCode.Prp_uscGunValue = CInt(prmkey.select_inf(0).ToString)
            Me.uscShnCode.Prp_uscCodeValue = CInt(prmkey.select_inf(1).ToString)
            Me.uscShnCode.Prp_uscEdaValue = prmkey.select_inf(2).ToString
            ' The key is set on the control first, because the read takes its key from the
            ' control.
            Me.subOvrReadMain(True)
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '複合食品設定：編集中の食品の構成を複合食品登録画面で設定する（登録で M_複合食品 へ保存）
    Private Sub btnFukugo_Click(sender As Object, e As EventArgs) Handles btnFukugo.Click
        Dim srtKey As clsShard.srtPrmKey
        Try
            ' The key is built from the current key plus the food being edited, and sent to the
            ' composite-food form.
            srtKey = pro_srtPrmkey
            srtKey.shnGun = uscShnCode.Prp_uscGunValue
            srtKey.shnCode = uscShnCode.Prp_uscCodeValue
            srtKey.shnEda = uscShnCode.Prp_uscEdaValue
            ' Cleared before the form opens, so only a change reported back by that form refreshes
            ' the label and marks the data as edited.
            srtKey.changed = False
            ' The weekly-report name is passed along with the key.
            srtKey.subSetPrmKey(uscShnNameSyuho.Prp_Text)
            pro_clsCom.subShowNextForm(Me, "frmEditShnFukugo", srtKey, False, True, True, True)
            If srtKey.changed Then
                ' Redisplays the composite summary for the same food key after the form reports a
                ' change.
                subSetFukugouLabel(srtKey.shnGun, srtKey.shnCode, srtKey.shnEda)
                subEditChanged()
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    'マスタ一覧（業者・産地・支払分類・食品構成・週報分類）から選んだコードと名称を設定する
    Private Sub btnMas_Click(sender As Object, e As EventArgs) Handles btnGyosya.Click, btnSanchi.Click, btnShiharai.Click, btnShnksi.Click, btnSyuho.Click
        Dim srtKey As clsShard.srtPrmKey
        Dim uscCode As uscComNum12
        Dim lblName As lblLabel
        Try
            srtKey = pro_srtPrmkey
            ' Clears earlier list parameters before the list screen number is set.
            srtKey.subListPrmClr()
            ' The handler serves five buttons: four are matched here, and the Else branch is
            ' reached only for btnSyuho.
            If sender Is btnGyosya Then
                srtKey.gmn_prt_no = clsEnum.e_gmn_prt_no.m_gyousha : uscCode = uscGyosya : lblName = lblGyosya
            ElseIf sender Is btnSanchi Then
                srtKey.gmn_prt_no = clsEnum.e_gmn_prt_no.m_sanchi : uscCode = uscSanchi : lblName = lblSanchi
            ElseIf sender Is btnShiharai Then
                srtKey.gmn_prt_no = clsEnum.e_gmn_prt_no.m_shiharai : uscCode = uscShiharai : lblName = lblShiharai
            ElseIf sender Is btnShnksi Then
                srtKey.gmn_prt_no = clsEnum.e_gmn_prt_no.m_kjkbo : uscCode = uscShnksi : lblName = lblShnksi
            Else
                srtKey.gmn_prt_no = clsEnum.e_gmn_prt_no.m_shuuhouBun : uscCode = uscSyuho : lblName = lblSyuho
            End If
            ' The chosen master list reports its result through srtKey.selected and select_inf.
            pro_clsCom.subShowNextForm(Me, "frmListSelMas", srtKey, False, True, True, True)
            If srtKey.selected Then
                ' select_inf(0) is the code, converted to Integer for the numeric control, and
                ' select_inf(1) is the name shown in the label.
                uscCode.Prp_Value = CInt(srtKey.select_inf(0))
                lblName.Text = srtKey.select_inf(1)
                subEditChanged()
            End If
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    '食品の移動（前へ・次へ）：食品コード順で前後の食品を読み込む
    Private Sub btnFrontNext_Click(sender As Object, e As EventArgs) Handles btnFront.Click, btnNext.Click
        ' Stays Nothing when no food lies in the requested direction.
        Dim drNew As DataRow = Nothing
        Dim intCmp As Integer
        Try
            '編集中の場合確認処理
            If pro_blnEditFlg = True Then
                ' Answering No leaves the current food shown and its edits kept.
                If clsShard.fncShowMessage(clsEnum.e_msg_no.q_edit_change, pro_strGmnNm, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "", False) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
            ' 群・コード・枝番の順で、次へは直後の食品、前へは直前の食品を探す
            Using dt As DataTable = pro_clsDb.fncGetQueryData("SELECT 食品群, 食品コード, 食品枝番 FROM M_食品 ORDER BY 食品群, 食品コード, 食品枝番")
                For Each dr As DataRow In dt.Rows
                    ' Compares the row with the current key: group first, then code as numbers,
                    ' then branch as an ordinal string; the first difference decides.
                    intCmp = CInt(dr("食品群")).CompareTo(uscShnCode.Prp_uscGunValue)
                    If intCmp = 0 Then intCmp = CInt(dr("食品コード")).CompareTo(uscShnCode.Prp_uscCodeValue)
                    If intCmp = 0 Then intCmp = String.CompareOrdinal(dr("食品枝番").ToString, uscShnCode.Prp_uscEdaValue)
                    ' For Next, the first row after the current key is taken and the loop stops.
                    ' For Front, each row before the key overwrites drNew, so the last one, the
                    ' food just before, remains. With keys (1,5,"1"), (1,5,"2"), (2,1,"") and the
                    ' current key (1,5,"2"), Next gives (2,1,"") and Front gives (1,5,"1").
                    If sender Is btnNext AndAlso intCmp > 0 Then
                        drNew = dr
                        Exit For
                    ElseIf sender Is btnFront AndAlso intCmp < 0 Then
                        drNew = dr
                    End If
                Next
                ' At either end of the list nothing is loaded, and the current food stays shown.
                If drNew Is Nothing Then Exit Sub
                uscShnCode.Prp_uscGunValue = CInt(drNew("食品群"))
                uscShnCode.Prp_uscCodeValue = CInt(drNew("食品コード"))
                uscShnCode.Prp_uscEdaValue = drNew("食品枝番").ToString
            End Using
            ' The key was written to the code control above, and the read takes the food from
            ' there.
            Me.subOvrReadMain(True)
        Catch ex As clsShard.ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
