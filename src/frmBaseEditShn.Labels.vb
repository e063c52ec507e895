' Adjusts the food edit form's controls and builds its delete SQL, using the food key held in
' uscShnCode and the other form controls as shared state. A lookup in the composite-food table
' decides whether the method and return controls are locked. Deleting a food produces DELETE
' statements that are appended to a caller-owned SQL array. The order-unit combo is refilled from
' the four unit text boxes. Enter-key navigation moves focus past buttons, and the tab index picks
' which notice text and allergy guide panel are shown.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Reflection

Partial Public Class frmBaseEditShn
    Inherits frmBaseEditOrg

    Private Enum pri_menu_id
        copy_clr = 450
    End Enum

    Private Const pri_conStrSumi As String = "設定済み"
    Private Const pri_conStrMi As String = "未設定"

    ''' <summary>
    ''' Enabled and disabled together with uscSyuho in subSetFukugouLabel, so the button cannot open
    ''' method selection for a composite food.
    ''' </summary>
    Protected WithEvents btnSyuho As btnButton
    Friend WithEvents pnlAllergyGuide As pnlPanel

    '---------------------------------------------------------------------------------------------
    '　処理概要　：　複合グループのラベル表示を設定する
    '　引数１　　：　食品群
    '　引数２　　：　食品コード
    '　引数３　　：　枝番
    '　戻り値　　：　なし
    '---------------------------------------------------------------------------------------------
    Private Sub subSetFukugouLabel(ByVal prm_shngun As Integer, ByVal prm_shncode As Integer, ByVal prm_eda As String)

        Const l_conBaseSql As String = "SELECT TOP(1) * FROM {0} WHERE {1}"
        Const l_conBaseWhere As String = "{0}食品群={1} AND {0}食品コード={2} AND {0}食品枝番='{3}'"
        Dim l_sql As String
        Dim l_dt_M_FukugouShn As DataTable

        ' An empty prefix gives plain column names such as 食品群. Only the branch number is quoted,
        ' so only it has its quotes doubled. For example, a branch O'K becomes 'O''K'.
        l_sql = String.Format(l_conBaseWhere, "", prm_shngun, prm_shncode, Replace(prm_eda, "'", "''"))
        ' The table name is prefixed with clsShard.pub_strWkPlace. TOP(1) is used because only the
        ' existence of a row matters.
        l_sql = String.Format(l_conBaseSql, clsShard.pub_strWkPlace & "M_複合食品", l_sql)
        l_dt_M_FukugouShn = pro_clsDb.fncGetQueryData(l_sql, "", clsEnum.e_db_kind.main)
        Try

            ' A found row marks the food as composite. The return value is fixed at 1 and locked,
            ' the method is cleared, and lblSyuho shows the composite text. With no row, these
            ' controls are unlocked and the method is reset to "0".
            If l_dt_M_FukugouShn.Rows.Count > 0 Then '複合食品
                lblFukugou.Text = pri_conStrSumi
                lblFukugou.ForeColor = Color.Blue
                uscModoshi.Enabled = False
                uscModoshi.Prp_Value = 1
                uscSyuho.Enabled = False '複合食品は手法指定不可
                btnSyuho.Enabled = False
                uscSyuho.Prp_Text = ""
                lblSyuho.Text = "複合食品"
            Else
                lblFukugou.Text = pri_conStrMi
                lblFukugou.ForeColor = Color.Black
                uscModoshi.Enabled = True
                uscSyuho.Enabled = True '単一食品は手法指定可
                btnSyuho.Enabled = True
                uscSyuho.Prp_Text = "0"
                lblSyuho.Text = ""
            End If
        Finally
            ' The Finally block disposes the table whichever branch ran. The guard covers a query
            ' result of Nothing.
            If l_dt_M_FukugouShn IsNot Nothing Then
                l_dt_M_FukugouShn.Dispose()
            End If
        End Try
    End Sub

    '---------------------------------------------------------------------------------------------
    '　処理概要　：　削除時の食品関連テーブルのdeleteSQL作成処理
    '　引数１　　：　prm_sql     (ByRef) ; SQL格納配列 1次元
    '　引数２　　：　prm_sql_idx (ByRef) ; SQL格納配列のINDEX
    '　引数３　　：　prm_seibun_del ; FALSE=成分表食品削除なし、TRUE=成分表食品削除あり
    '　戻り値　　：　なし
    '---------------------------------------------------------------------------------------------
    Private Sub subSetDelSql(ByRef prm_sql() As String, ByRef prm_sql_idx As Integer, Optional ByVal prm_seibun_del As Boolean = False)

        Try
            '#### 変数 ####
            Dim l_where As String = "WHERE 食品{0}群={1} AND 食品{0}コード={2} AND 食品{0}枝番='{3}'"
            Dim l_month_where As String
            Dim l_sql As String

            l_month_where = String.Format(l_where, _
                                          "", _
                                          uscShnCode.Prp_uscGunValue, _
                                          uscShnCode.Prp_uscCodeValue, _
                                          Replace(uscShnCode.Prp_uscEdaValue, "'", "''"))

            ' Each statement first advances the index and then grows the array with ReDim
            ' Preserve. The caller's index therefore ends on the last filled slot. For example, an
            ' index of 2 on entry ends at 5, or at 6 when prm_seibun_del is True.
            prm_sql_idx += 1
            ReDim Preserve prm_sql(prm_sql_idx)
            prm_sql(prm_sql_idx) = "DELETE FROM M_食品 " & l_month_where

            prm_sql_idx += 1
            ReDim Preserve prm_sql(prm_sql_idx)
            prm_sql(prm_sql_idx) = "DELETE FROM M_複合食品 " & l_month_where

            prm_sql_idx += 1
            ReDim Preserve prm_sql(prm_sql_idx)
            prm_sql(prm_sql_idx) = "DELETE FROM M_アレルギー食品 " & l_month_where

            ' The composition table's key columns have 成分 inserted after 食品, giving for example
            ' 食品成分群. The WHERE clause is formatted again with that prefix.
            If prm_seibun_del = True Then
                l_sql = String.Format(l_where, _
                              "成分", _
                              uscShnCode.Prp_uscGunValue, _
                              uscShnCode.Prp_uscCodeValue, _
                              Replace(uscShnCode.Prp_uscEdaValue, "'", "''"))

                prm_sql_idx += 1
                ReDim Preserve prm_sql(prm_sql_idx)
                prm_sql(prm_sql_idx) = "DELETE FROM M_食品成分 " & l_sql
            End If

        Catch clsEx As clsShard.ThrowException
            ' Exceptions already wrapped get this method appended to their route and are rethrown.
            ' Any other exception is wrapped with the method name, so callers only see
            ' clsShard.ThrowException.
            clsEx.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '---------------------------------------------------------------------------------------------
    '処理概要：発注単位選択コンボに単位を再設定する
    '---------------------------------------------------------------------------------------------
    Private Sub subReloadHachuTaniList()

        Try
            Dim l_intSelectIdx As Integer

            ' The selection is saved first because clearing the items drops it. Positions 0 to 3
            ' map to the same unit slots afterwards, so the choice survives with the new unit
            ' text.
            l_intSelectIdx = uscHachuTani.Prp_SelectedIndex

            uscHachuTani.cmbCom.Items.Clear()
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani1.Text)
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani2.Text)
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani3.Text)
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani4.Text)

            uscHachuTani.Prp_SelectedIndex = l_intSelectIdx

        Catch clsEx As clsShard.ThrowException
            clsEx.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    Protected Overrides Sub subOvrNextCtrl()

        Try

            Dim l_blnResult As Boolean
            Dim l_objCurrentCtrl As Object

            l_blnResult = True

            ' The active user control is asked first through a late-bound fncNextCtl call. If it
            ' returns False, the control has handled the key itself and focus stays where it is.
            If TypeOf Me.ActiveControl Is UserControl Then
                l_objCurrentCtrl = Me.ActiveControl
                l_blnResult = CBool(l_objCurrentCtrl.fncNextCtl())
            End If

            If l_blnResult = True Then
                Dim l_frmActiveCtrl As Control = Me.ActiveControl
                ' Focus steps forward through tab-stop controls, nested ones included, and wraps
                ' at the end. It stops at once on btnRead. Otherwise it keeps moving past any
                ' Button, so it lands on the first control that is not a button.
                Do While l_blnResult

                    '次コントロール選択
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                    '読込ボタンに到達したら処理を抜ける
                    If Me.ActiveControl.Name = "btnRead" Then
                        Exit Sub
                    End If

                    If (TypeOf Me.ActiveControl Is Button) = False Then
                        l_blnResult = False
                    End If
                    l_frmActiveCtrl = Me.ActiveControl
                Loop
            End If

        Catch clsEx As clsShard.ThrowException
            clsEx.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '---------------------------------------------------------------------------------------------
    '処理概要：注意メッセージ・アレルギーGuide表示
    '---------------------------------------------------------------------------------------------
    Private Sub subLblDisp()

        Dim l_blnVisiblePnl As Boolean = False

        ' Index 0 is basic info, 1 is nutrition and 2 is allergy. Any other index leaves lblSeiMsg
        ' unchanged and hides the panel.
        Select Case tabMain.SelectedIndex
            '============================================================================
            ' 基本情報
            '============================================================================
            Case 0
                ' The notice says composition-table foods cannot be deleted. It appears only while
                ' pri_blnSeibunShn is True.
                If pri_blnSeibunShn = True Then
                    lblSeiMsg.Text = "※成分表食品は削除できません"
                Else
                    lblSeiMsg.Text = ""
                End If

                '============================================================================
                ' 栄養成分
                '============================================================================
            Case 1
                If pri_blnSeibunShn = True Then
                    ' On the nutrition tab the notice says instead that the nutrient values of
                    ' composition-table foods cannot be changed.
                    lblSeiMsg.Text = "※成分表食品の栄養価は変更できません"
                Else
                    lblSeiMsg.Text = ""
                End If

                '============================================================================
                ' アレルギー
                '============================================================================
            Case 2
                lblSeiMsg.Text = ""
                l_blnVisiblePnl = True
        End Select

        ' The allergy guide panel is visible only on the allergy tab. Switching to any other tab
        ' hides it again.
        pnlAllergyGuide.Visible = l_blnVisiblePnl

    End Sub

End Class
