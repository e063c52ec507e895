' Saves a dish record held in pro_srtPrmkey.ryori into M_料理 and M_料理明細 under a key chosen on this
' form, and saves its image into M_画像管理 through a separate connection. subOvrInitBefore reads the
' mode from prm_ary_key(0). In ry_save_ry it copies the key from the caller and saves at once,
' with no selection and no prompt. In the other three modes it prepares uscRyoriSel and waits: the
' selection event copies the chosen key into pri_sel_ryori, and subSave asks for confirmation,
' calls subOvrUpdate and closes the form. In ryo_save_dk mode the result is handed back through
' subSetPrmKey as dk_exec, dk_skip or dk_stop.
Option Explicit On

Public Class frmBaseEditRyoSave

    ''' <summary>
    ''' Caption copied to pro_strGmnNm in the constructor and used as the title of the error and
    ''' confirmation dialogs.
    ''' </summary>
    Private pri_strGmnNm As String = "料理登録"
    ''' <summary>
    ''' Name shown in uscRyoName and in the confirmation message. It is filled only in the selection
    ''' modes of subOvrInitBefore, so in ry_save_ry it stays an empty string.
    ''' </summary>
    Private pri_strSaveRyoName As String = ""
    ''' <summary>
    ''' Selects the overwrite wording in subSave and, in subOvrUpdate, the deletion of the target's
    ''' old M_画像管理 row. It is set from whether the selected row has a name, or forced True in
    ''' ry_save_ry.
    ''' </summary>
    Private pri_blnUwagaki As Boolean = False
    ''' <summary>
    ''' Target key (t_dai, t_sho, shokusyu_kbn, daigae_no, ryo_no) plus zai_kbn, ryo_kbn and img_id.
    ''' subOvrUpdate reads it for the WHERE clause and the INSERT key columns.
    ''' </summary>
    Private pri_sel_ryori As clsShard.srtRyori
    ''' <summary>
    ''' Set from prm_ary_key(0) in subOvrInitBefore. Button enabling, close handling and the image
    ''' save all branch on it, so it must be set before any handler relies on it.
    ''' </summary>
    Private pri_ryo_save_mode As clsEnum.e_ryo_save_mode

    Sub New()

        ' この呼び出しは、デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm
        Me.ucpMenuStrip.Visible = False
    End Sub

    Private Sub uscRyoriSel_evtRowCountChanged(ByVal prm_row_count As Integer) Handles uscRyoriSel.evtRowCountChanged
        ' The button is enabled only while the selector has rows. subOvrUpdateMain returns at once
        ' when the button is disabled, so an empty list blocks saving.
        btnUpdate.Enabled = If(prm_row_count <> 0, True, False)
    End Sub

    Private Sub uscRyoriSel_evtRyoriSelect(ByVal prm_Key As clsShard.srtPrmKey) Handles uscRyoriSel.evtRyoriSelect

        Dim WW_ThrowEx As clsShard.ThrowException
        Dim Ex As Exception

        Try
            ' A non-empty name on the selected row means an entry already exists at that key, so
            ' the save is an overwrite. An empty name means a new registration.
            pri_blnUwagaki = If(prm_Key.ryori.name.Length <> 0, True, False)

            ' select_inf holds the five key parts in the order t_dai, t_sho, shokusyu_kbn,
            ' daigae_no, ryo_no. CInt raises on a non-numeric part, and the Catch below reports
            ' it.
            pri_sel_ryori.t_dai = CInt(prm_Key.select_inf(0))
            pri_sel_ryori.t_sho = CInt(prm_Key.select_inf(1))
            pri_sel_ryori.shokusyu_kbn = CInt(prm_Key.select_inf(2))
            pri_sel_ryori.daigae_no = CInt(prm_Key.select_inf(3))
            pri_sel_ryori.ryo_no = CInt(prm_Key.select_inf(4))
            pri_sel_ryori.zai_kbn = prm_Key.ryori.zai_kbn
            pri_sel_ryori.ryo_kbn = prm_Key.ryori.ryo_kbn
            ' The memo is taken from uscMemo's current text, not from the selected row.
            pri_sel_ryori.memo = uscMemo.Prp_Text
            pri_sel_ryori.name = prm_Key.ryori.name
            pri_sel_ryori.img_id = prm_Key.ryori.img_id

            ' In ryo_save_dk a selection only arms the update button, and the save waits for
            ' subOvrUpdateMain. In the other modes a selection whose selected flag is True saves
            ' immediately.
            If pri_ryo_save_mode = clsEnum.e_ryo_save_mode.ryo_save_dk Then
                btnUpdate.Enabled = True
            Else
                '画面保存モード(残り取込以外)ならば、選択直後に保存処理実行
                If prm_Key.selected = True Then
                    Call subSave()
                End If
            End If

        Catch WW_ThrowEx
            ' An exception that arrives as a ThrowException already carries its class, method and
            ' note. It is shown here instead of rethrown, so nothing escapes the event handler.
            Call WW_ThrowEx.subErrMsgDisp(WW_ThrowEx.strClassName, WW_ThrowEx.strMethodName, pro_strGmnNm, WW_ThrowEx.Message, MessageBoxIcon.Error, WW_ThrowEx.strBiko)
        Catch Ex
            ' Any other exception is first wrapped with this method's location and then displayed
            ' with the note "なし".
            WW_ThrowEx = New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
            Call WW_ThrowEx.subErrMsgDisp(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, pro_strGmnNm, Ex.Message, MessageBoxIcon.Error, "なし")
        Finally
            ' Restores the normal cursor whether the save succeeded, failed or was declined.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Records dk_skip in the parameter key and closes the form without writing anything.
    ''' </summary>
    Private Sub btnKakuninSkip_Click(sender As System.Object, e As System.EventArgs) Handles btnKakuninSkip.Click

        pro_srtPrmkey.subSetPrmKey(clsEnum.e_dk_kakunin.dk_skip)

        Call subOvrFormClose()

    End Sub

    Private Sub frmBaseEditRyoSave_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only ryo_save_dk reports a result to the caller. If prm_ary_key is still Nothing when
        ' the form closes, dk_stop is recorded as the outcome.
        If pri_ryo_save_mode = clsEnum.e_ryo_save_mode.ryo_save_dk Then

            '選択されていない場合には、取込中止が選択されたものとする
            If IsNothing(pro_srtPrmkey.prm_ary_key) Then
                pro_srtPrmkey.subSetPrmKey(clsEnum.e_dk_kakunin.dk_stop)
            End If
        End If
    End Sub

    '------------------------------------------------------------------------------------------
    '	機能:画面個別の前処理
    '
    '	引数:   なし
    '------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrInitBefore()
        Dim WW_ThrowEx As clsShard.ThrowException = Nothing
        Dim Ex As Exception = Nothing

        Try
            ' prm_ary_key(0) must hold an e_ryo_save_mode value. In ryo_save_dk mode,
            ' prm_ary_key(1) also holds an e_dk_kakunin value that decides the initial focus.
            pri_ryo_save_mode = CType(pro_srtPrmkey.prm_ary_key(0), clsEnum.e_ryo_save_mode)
            Select Case pri_ryo_save_mode

                Case clsEnum.e_ryo_save_mode.ry_save_ry

                    ' This mode shows no selection UI. The target key comes straight from the
                    ' caller's ryori, overwrite is forced, and subOvrUpdate runs without the
                    ' confirmation prompt.
                    pro_batch_mode = True
                    pri_blnUwagaki = True '上書保存
                    pri_sel_ryori.t_dai = pro_srtPrmkey.ryori.t_dai
                    pri_sel_ryori.t_sho = pro_srtPrmkey.ryori.t_sho
                    pri_sel_ryori.shokusyu_kbn = pro_srtPrmkey.ryori.shokusyu_kbn
                    pri_sel_ryori.daigae_no = pro_srtPrmkey.ryori.daigae_no
                    pri_sel_ryori.ryo_no = pro_srtPrmkey.ryori.ryo_no
                    pri_sel_ryori.zai_kbn = pro_srtPrmkey.ryori.zai_kbn
                    pri_sel_ryori.ryo_kbn = pro_srtPrmkey.ryori.ryo_kbn
                    pri_sel_ryori.img_id = pro_srtPrmkey.ryori.img_id
                    uscMemo.Prp_Text = pro_srtPrmkey.ryori.memo
                    ' Saving happens inside initialization, so a database error propagates through
                    ' the Catch blocks below to whatever called subOvrInitBefore.
                    Call subOvrUpdate()

                Case clsEnum.e_ryo_save_mode.ryo_save_ryo _
                     , clsEnum.e_ryo_save_mode.ryo_save_kon _
                     , clsEnum.e_ryo_save_mode.ryo_save_dk

                    ' ryo_save_dk loads the selector with ryo_load_mrs. ryo_save_ryo and
                    ' ryo_save_kon use ryo_load_ms.
                    uscRyoriSel.Prp_RyoriSelMode = If(pri_ryo_save_mode = clsEnum.e_ryo_save_mode.ryo_save_dk, _
                                                      clsEnum.e_ryo_sel_mode.ryo_load_mrs, clsEnum.e_ryo_sel_mode.ryo_load_ms)

                    ''INIT
                    uscRyoriSel.subSetInit(pro_srtPrmkey, pro_srtPrmkey.ryori.ryo_kbn, pro_srtPrmkey.ryori.zai_kbn)

                    ' The saved name comes from the caller, not from the selection. The selected
                    ' row's name is only used in the overwrite message.
                    pri_strSaveRyoName = pro_srtPrmkey.ryori.name
                    uscRyoName.Prp_Text = pri_strSaveRyoName
                    ' The memo control is hidden by default but still holds the caller's memo.
                    ' subOvrUpdate writes uscMemo.Prp_Text, so in ryo_save_ryo and ryo_save_dk
                    ' that memo is saved unchanged.
                    uscMemo.Visible = False
                    uscMemo.Prp_Text = pro_srtPrmkey.ryori.memo

                    ''CTRL            
                    ''名称色設定
                    uscRyoName.subEnableColorSet(Color.Black, Color.White)

                    ''画面モードで保存
                    Select Case pro_srtPrmkey.prm_ary_key(0)

                        Case clsEnum.e_ryo_save_mode.ryo_save_ryo

                        Case clsEnum.e_ryo_save_mode.ryo_save_kon
                            '空白時には料理に遷移できないように対応
                            uscMemo.Prp_Text = ""
                            ' In ryo_save_kon the memo starts empty and is shown. Whatever the
                            ' user types before confirming is saved, because subOvrUpdate reads
                            ' the control at save time.
                            uscMemo.Visible = True

                        Case clsEnum.e_ryo_save_mode.ryo_save_dk

                            uscRyoName.Prp_LblTitle = "取込料理名"

                            ' In this mode the save is an explicit choice between update, skip and
                            ' btnEnd, which is relabelled here.
                            btnUpdate.Visible = True
                            btnKakuninSkip.Visible = True

                            btnEnd.Text = "  中　止"

                            ' Any value other than dk_exec or dk_skip leaves the default focus.
                            Select Case pro_srtPrmkey.prm_ary_key(1)
                                Case clsEnum.e_dk_kakunin.dk_exec
                                    Me.ActiveControl = Me.btnUpdate
                                Case clsEnum.e_dk_kakunin.dk_skip
                                    Me.ActiveControl = Me.btnKakuninSkip
                            End Select

                    End Select
            End Select

        Catch WW_ThrowEx
            ' Appends this method to the exception's route and rethrows it unchanged, so the final
            ' display shows the full call path. Other exceptions are wrapped once at the next
            ' Catch.
            WW_ThrowEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    '------------------------------------------------------------------------------------------
    '	機能:更新処理（保存確認のうえ保存する）
    '
    '	引数:   なし
    '------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrUpdateMain(Optional ByVal blnMsg As Boolean = True, Optional ByRef prm_ret_err_chk As Boolean = True)
        Dim WW_ThrowEx As clsShard.ThrowException
        Dim Ex As Exception

        Try

            ' Returns without saving when the button is disabled, for example when the selector
            ' list is empty.
            If btnUpdate.Enabled = False Then
                Exit Sub
            End If

            ' Runs before subSave, which reads pri_sel_ryori, the field the selection event fills.
            uscRyoriSel.subRyoSel()

            '保存処理
            Call subSave()

        Catch WW_ThrowEx
            WW_ThrowEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    '------------------------------------------------------------------------------------------
    '	機能:確認メッセージ不要画面用　更新処理を定義する
    '
    '	引数:   なし
    '------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrUpdate()
        Dim WW_ThrowEx As clsShard.ThrowException
        Dim Ex As Exception
        Dim WW_OrgColor As Color
        Dim WW_PreSize As Size

        Dim WW_str_key_where As String
        Dim WW_Sql() As String
        Dim WW_CutCount As Integer

        Dim WW_byteImg As Byte()
        Dim WW_strHex As String

        Try
            ' WW_index is the last used slot of WW_Sql. Starting at -1 makes the first ReDim
            ' Preserve create element 0.
            Dim WW_index As Integer = -1
            Dim WW_str_key_ins As String = ""
            ' One timestamp is taken for the whole save, so the header row and every detail row
            ' carry the same update time.
            Dim WW_updTime As String = pro_clsDb.fncGetUpdTime()

            ''画像が変わったら、ID更新
            If Not IsNothing(pro_srtPrmkey.ryori.img) Then
                ' With an image present, the caller's img_id is kept only when it equals the
                ' target's non-empty img_id. Otherwise a new "R" id is fetched; for example, a
                ' target img_id of "" always gets a new id. With no image, the id is left as it
                ' is.
                If pri_sel_ryori.img_id = pro_srtPrmkey.ryori.img_id AndAlso pri_sel_ryori.img_id.Length <> 0 Then
                Else
                    pro_srtPrmkey.ryori.img_id = pro_clsCom.fncGetImageId("R")
                End If
            End If
            ''TK決定
            WW_Sql = Nothing
            ''ｹｰｼﾞｷｰ
            WW_str_key_where = ""
            ' The five key placeholders are filled from pri_sel_ryori. The same clause drives both
            ' DELETEs, so a save replaces the header and all detail rows at that key.
            WW_str_key_where = "WHERE 調理形態大分類 = {0} "
            WW_str_key_where += "AND  調理形態小分類 = {1} "
            WW_str_key_where += "AND  食種区分 = {2} "
            WW_str_key_where += "AND  代替番号 = {3} "
            WW_str_key_where += "AND  料理番号 = {4} "
            WW_str_key_where = String.Format(WW_str_key_where, _
                                                pri_sel_ryori.t_dai _
                                                , pri_sel_ryori.t_sho _
                                                , pri_sel_ryori.shokusyu_kbn _
                                                , pri_sel_ryori.daigae_no _
                                                , pri_sel_ryori.ryo_no)

            ''ランク配下-削除
            WW_index += 1
            ' Each statement grows the array by one and keeps the earlier ones. The batch order
            ' is: delete header, delete details, insert header, insert details.
            ReDim Preserve WW_Sql(WW_index)
            WW_Sql(WW_index) = String.Format("DELETE FROM M_料理 {0}", WW_str_key_where)
            WW_index += 1
            ReDim Preserve WW_Sql(WW_index)
            WW_Sql(WW_index) = String.Format("DELETE FROM M_料理明細 {0} ", WW_str_key_where)

            ''INSERT共通部-キー条件
            WW_str_key_ins = "  {0} [調理形態大分類] " _
                 & ",{1} [調理形態小分類] " _
                 & ",{2} [食種区分] " _
                 & ",{3} [代替番号]" _
                 & ", {4} [料理番号]" _
                 & " "

            WW_str_key_ins = String.Format(WW_str_key_ins _
                                                , pri_sel_ryori.t_dai _
                                                , pri_sel_ryori.t_sho _
                                                , pri_sel_ryori.shokusyu_kbn _
                                                , pri_sel_ryori.daigae_no _
                                                , pri_sel_ryori.ryo_no)


            '1　料理　新規
            WW_index += 1
            ReDim Preserve WW_Sql(WW_index)
            WW_Sql(WW_index) = "INSERT INTO M_料理 "

            WW_Sql(WW_index) += "SELECT "

            WW_Sql(WW_index) += " {0}"

            WW_Sql(WW_index) += ", {1}  [材料区分] "
            WW_Sql(WW_index) += ", {2}  [料理区分] "
            ' Text values pass through fncStzSql before being wrapped in quotes. Numeric values
            ' are inserted as they are.
            WW_Sql(WW_index) += ",'{3}' [料理名] "
            WW_Sql(WW_index) += ", {4}  [明細数] "
            WW_Sql(WW_index) += ",'{5}' [料理名かな] "
            WW_Sql(WW_index) += ",'{6}' [調理指示] "
            WW_Sql(WW_index) += ",'{7}' [イメージファイル] "
            WW_Sql(WW_index) += ",'{8}' [メモ] "
            ' These two unnamed trailing values are the user name and the shared update time.
            WW_Sql(WW_index) += ",'{9}','{10}'"

            ' mei_cnt is written as the caller supplied it and is not derived from the length of
            ' shn.
            WW_Sql(WW_index) = String.Format(WW_Sql(WW_index) _
                                , WW_str_key_ins _
                                , pri_sel_ryori.zai_kbn _
                                , pri_sel_ryori.ryo_kbn _
                                , pro_clsDb.fncStzSql(pro_srtPrmkey.ryori.name) _
                                , pro_srtPrmkey.ryori.mei_cnt _
                                , pro_clsDb.fncStzSql(pro_srtPrmkey.ryori.kana) _
                                , pro_clsDb.fncStzSql(pro_srtPrmkey.ryori.tyori_siji) _
                                , pro_clsDb.fncStzSql(pro_srtPrmkey.ryori.img_id) _
                                , pro_clsDb.fncStzSql(uscMemo.Prp_Text) _
                                , pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm) _
                                , WW_updTime _
                                )

            '2	料理明細   新規
            'Cnt =[明細数]
            'Loop Cnt
            For WW_CutCount = 0 To pro_srtPrmkey.ryori.shn.Length - 1
                WW_index += 1
                ReDim Preserve WW_Sql(WW_index)
                WW_Sql(WW_index) = "INSERT INTO M_料理明細 "

                WW_Sql(WW_index) += "SELECT "

                WW_Sql(WW_index) += " {0}"

                WW_Sql(WW_index) += ",{1} [明細番号] "
                WW_Sql(WW_index) += ",{2} [個付番号] "
                WW_Sql(WW_index) += ",{3} [個付フラグ] "
                WW_Sql(WW_index) += ",{4} [個付内容量] "

                WW_Sql(WW_index) += ",{5} [食品群],{6} [食品コード],'{7}' [食品枝番]"
                WW_Sql(WW_index) += ",{8} [一人分量単位] "
                WW_Sql(WW_index) += ",{9} [使用量単位] "

                ' Reads hitori(0) and hitori(1) as two h_bun/h_g pairs, so every shn element needs
                ' at least two hitori entries.
                WW_Sql(WW_index) += ",{10},{11} "
                WW_Sql(WW_index) += ",{12},{13} "

                WW_Sql(WW_index) += ",{14} [単価] "
                WW_Sql(WW_index) += ",{15} [熱損耗フラグ] "
                WW_Sql(WW_index) += ",{16} [切り方コード] "
                WW_Sql(WW_index) += ",'{17}','{18}'"

                WW_Sql(WW_index) = String.Format(WW_Sql(WW_index) _
                                                    , WW_str_key_ins _
                                                    , (pro_srtPrmkey.ryori.shn(WW_CutCount).mei_no) _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).koduke_no _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).koduke_flg _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).koduke_naiyo _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).shnGun _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).shnCode _
                                                    , pro_clsDb.fncStzSql(pro_srtPrmkey.ryori.shn(WW_CutCount).shnEda) _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).h_tani _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).u_tani _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).hitori(0).h_bun _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).hitori(0).h_g _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).hitori(1).h_bun _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).hitori(1).h_g _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).tanka _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).netu _
                                                    , pro_srtPrmkey.ryori.shn(WW_CutCount).cut_cd _
                                                    , pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm) _
                                                    , WW_updTime _
                                                    )

            Next
            ''TK実行
            pro_clsDb.fncDbExec(WW_Sql, "", Nothing, 1, 10, 0)

            ' Starts a fresh array for the image statements, which go to a different connection.
            WW_Sql = Nothing
            WW_index = -1

            ''同一料理が存在する場合には
            If pri_blnUwagaki = True Then
                ' When overwriting, the target's old image row is queued for deletion. It is
                ' executed only in the ry_save_ry / ryo_save_ryo branch below; in the other modes
                ' the image table is not touched.
                WW_index += 1
                ReDim Preserve WW_Sql(WW_index)
                WW_Sql(WW_index) = String.Format("DELETE FROM M_画像管理 WHERE ID = '{0}'", pro_clsDb.fncStzSql(pri_sel_ryori.img_id))
            End If

            Select Case pri_ryo_save_mode

                Case clsEnum.e_ryo_save_mode.ry_save_ry _
                     , clsEnum.e_ryo_save_mode.ryo_save_ryo

                    '画像登録（画像がある時のみ作成）
                    If pro_srtPrmkey.ryori.img_id.Length > 0 AndAlso (Not IsNothing(pro_srtPrmkey.ryori.img)) Then
                        WW_byteImg = pro_clsCom.ImageToByteArray(pro_srtPrmkey.ryori.img)
                        WW_strHex = BitConverter.ToString(WW_byteImg).Replace("-", "")
                        WW_index += 1
                        ReDim Preserve WW_Sql(WW_index)
                        WW_Sql(WW_index) = String.Format("INSERT INTO M_画像管理 SELECT '{0}', 0x{1}", pro_clsDb.fncStzSql(pro_srtPrmkey.ryori.img_id), WW_strHex)
                    End If

                    '画像と料理分離のため、ここでSQL発行
                    If WW_index >= 0 Then
                        pro_clsDb.fncDbExec(WW_Sql, clsShard.pub_CnStrPic, Nothing, 1, 10, 0)
                    End If

                    '保存に成功したら、料理キーを更新
                    pro_srtPrmkey.ryori.t_dai = pri_sel_ryori.t_dai
                    pro_srtPrmkey.ryori.t_sho = pri_sel_ryori.t_sho
                    pro_srtPrmkey.ryori.shokusyu_kbn = pri_sel_ryori.shokusyu_kbn
                    pro_srtPrmkey.ryori.daigae_no = pri_sel_ryori.daigae_no
                    pro_srtPrmkey.ryori.ryo_no = pri_sel_ryori.ryo_no
                    pro_srtPrmkey.ryori.zai_kbn = pri_sel_ryori.zai_kbn
                    pro_srtPrmkey.ryori.ryo_kbn = pri_sel_ryori.ryo_kbn

                    pro_srtPrmkey.ryori.memo = uscMemo.Prp_Text
                    pro_srtPrmkey.ryori.img_id_init = pro_srtPrmkey.ryori.img_id

            End Select

            ' Runs after every successful save in every mode. The Color and Size arguments are the
            ' default values of the two locals.
            pro_srtPrmkey.subSetKey(Nothing, Nothing, Nothing, Nothing, _
                                    Nothing, Nothing, Nothing, _
                                    0, 0, _
                                    WW_OrgColor, WW_PreSize, True, Nothing, Nothing)


        Catch WW_ThrowEx
            WW_ThrowEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        Finally

        End Try
    End Sub

    '------------------------------------------------------------------------------------------
    '	機能:画面終了前の処理
    '
    '	引数:   なし
    '------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrFormCloseBefore()
        Dim WW_ThrowEx As clsShard.ThrowException
        Dim Ex As Exception

        Try
            ' In ryo_save_dk, dk_stop is recorded whenever the base class runs this pre-close
            ' step.
            If pri_ryo_save_mode = clsEnum.e_ryo_save_mode.ryo_save_dk Then
                pro_srtPrmkey.subSetPrmKey(clsEnum.e_dk_kakunin.dk_stop)
            End If

        Catch WW_ThrowEx
            WW_ThrowEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch Ex
            Throw New clsShard.ThrowException(Ex.Message, Ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

    Private Sub subSave()
        Dim WW_Msg As String

        ' The wording depends on pri_blnUwagaki. A new registration names pri_strSaveRyoName; an
        ' overwrite names the selected entry first and then the name being saved.
        If pri_blnUwagaki = False Then
            WW_Msg = String.Format("料理：『{0}』を新規登録します。" & Environment.NewLine & _
                                    "よろしいですか？", pri_strSaveRyoName)
        Else
            WW_Msg = String.Format("料理：『{0}』に" & Environment.NewLine & _
                                    "料理：『{1}』を上書き登録します。" & Environment.NewLine & _
                                    "よろしいですか？", pri_sel_ryori.name, pri_strSaveRyoName)
        End If

        ' Only Yes saves. No leaves the form open with nothing written.
        If clsShard.fncShowMessage(clsEnum.e_msg_no.any, pro_strGmnNm, WW_Msg, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, "", False) = System.Windows.Forms.DialogResult.Yes Then

            ' Runs without a second prompt. If it throws, the result code and the close below are
            ' skipped, so dk_exec is recorded only after a completed save.
            subOvrUpdate()

            '正常に保存が完了した場合に、form戻り値を設定する
            If pri_ryo_save_mode = clsEnum.e_ryo_save_mode.ryo_save_dk Then
                pro_srtPrmkey.subSetPrmKey(clsEnum.e_dk_kakunin.dk_exec)
            End If

            subOvrFormClose()

        End If

    End Sub

End Class
