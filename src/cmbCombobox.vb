' Extends the WinForms ComboBox so one control can be filled from many list sources chosen by
' Prp_CmbKind: database tables read through clsDbMain, DataTables built in memory, a numbered
' range, or plain item strings. Callers set Prp_CmbKind first, then call subSetInit, which stores
' the key and options and builds the list through subCreateCmb; subReload later rebuilds the list
' from the stored values and tries to keep the current value. A load flag keeps the
' SelectedIndexChanged handler quiet while a list is being built. After that, each index change
' that differs from the saved index is rolled back, offered to evtBeforeSelectedIndexChanged for
' cancellation, and reapplied and announced through evtSelectedIndexChanged only when it is not
' cancelled. An optional tooltip shows the selected text wrapped to a set length.
Imports System.Drawing
Imports System.Windows.Forms

Public Class cmbCombobox
    Inherits ComboBox
''' <summary>
''' Raised while the control has been put back on the previous index; a handler sets prm_Cancel to
''' True to keep that index, and if it leaves it False the new index is applied.
''' </summary>
Public Event evtBeforeSelectedIndexChanged(ByRef prm_Cancel As Boolean)
''' <summary>
''' Raised after a change passes evtBeforeSelectedIndexChanged without being cancelled, when the new
''' index is already in place and pri_beforeSelectedIdx already holds it.
''' </summary>
Public Event evtSelectedIndexChanged()
''' <summary>
''' Starts True, so nothing the constructor or a first list build does raises the custom events or
''' touches the tooltip; subCreateCmb, subSetDataSource and subChangeLoadFlg clear it, and while it
''' is True the SelectedIndexChanged handler does nothing at all.
''' </summary>
Dim pri_blnLoadFlg As Boolean = True
#Region "メンバー"
''' <summary>
    ''' 選択された時のINDEXをセーブ
    ''' </summary>
    ''' <remarks></remarks>
    Dim pri_beforeSelectedIdx As Integer = 0

    ''' <summary>選択時に使用するキー</summary>
    ''' <remarks></remarks>
    Dim pri_IniKey As clsShard.srtPrmKey

    Dim pri_strIniAllDisp As String '/*全解除の時に表示する内容*/
    ''' <summary>
    ''' Along with pri_IniKey and pri_strIniAllDisp, this keeps the arguments of the last subSetInit
    ''' call so that subReload can rebuild the same list; the second select key and second all-row
    ''' text are not kept.
    ''' </summary>
    Dim pri_strIniSelectKey As String = ""
    ''' <summary>
    ''' コンボボックスのタイプ初期値
    ''' </summary>
    ''' <remarks></remarks>
    Const pri_conCmbKind As clsEnum.e_cmb_kind = clsEnum.e_cmb_kind.any

    ''' <summary>選択されている値の初期値</summary>
    ''' <remarks></remarks>
    Const pri_conSelectedValue As Integer = 0

    ''' <summary>選択されている値の初期値</summary>
    ''' <remarks></remarks>
    Const pri_conSelectedIndex As Integer = -1

    Const pri_conCmbLocationX As Integer = 0

    ''' <summary>
    ''' ツールチップオブジェクト
    ''' </summary>
    ''' <remarks></remarks>
    Dim pri_ttp As New ToolTip

    ''' <summary>
    ''' ToolTip表示するか否か
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_blnToolTip As Boolean = False

    ''' <summary>
    ''' ToolTipの文字列省略単位
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_intToolTipLen As Integer = 0
#End Region
#Region "プロパティ"

    ''' <summary>
    ''' subCreateCmb reads this kind to choose the list source, so it has to be set before
    ''' subSetInit or subReload; setting it alone does not rebuild the list.
    ''' </summary>
    <System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("コンボボックスの種類を取得・設定します。")> Public Property Prp_CmbKind() As clsEnum.e_cmb_kind
        Get
            Return _Prp_CmbKind
        End Get
        Set(ByVal Value As clsEnum.e_cmb_kind)
            _Prp_CmbKind = Value
        End Set
    End Property
    Dim _Prp_CmbKind As clsEnum.e_cmb_kind
    <System.ComponentModel.DefaultValue(pri_conSelectedValue), System.ComponentModel.Description("選択されている値を取得・設定します。")> Public Property Prp_SelectedValue() As Integer
        Get
            ' When nothing is selected SelectedValue is Nothing and CInt turns that into 0, so 0
            ' here can mean either no selection or a real key of 0.
            _Prp_SelectedValue = CInt(SelectedValue)
            Return _Prp_SelectedValue
        End Get
        Set(ByVal Value As Integer)
            ' 値列はキー列の型（smallint 等）なので、その型にしてから選択する（Mono は Equals で比べる）
            Dim dt As DataTable = TryCast(DataSource, DataTable)
            ' Tables from fncSetSelectCmb use KEY1 as ValueMember; for example, if that column is
            ' Int16, a value of 3 is passed on as a boxed Int16 3, so it can match the row values.
            If dt IsNot Nothing AndAlso dt.Columns.Contains(ValueMember) Then
                SelectedValue = Convert.ChangeType(Value, dt.Columns(ValueMember).DataType)
            Else
                SelectedValue = Value
            End If
            ' The backing field keeps the requested value even if no row matched and the selection
            ' did not move.
            _Prp_SelectedValue = Value
            Invalidate()
        End Set
    End Property
    Dim _Prp_SelectedValue As Integer
    <System.ComponentModel.DefaultValue(-1), System.ComponentModel.Description("選択されているINDEX値を取得・設定します。")> Public Property Prp_SelectedIndex() As Integer
        Get
            _Prp_SelectedIndex = MyBase.SelectedIndex
            Return _Prp_SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            ' Setting the index raises SelectedIndexChanged, so once the load flag is cleared a
            ' change made through this property goes through the same cancel and notify path as a
            ' user change.
            SelectedIndex = Value
    _Prp_SelectedIndex = Value
            Invalidate()
        End Set
    End Property
    Dim _Prp_SelectedIndex As Integer

#End Region

    ''' <summary>
    ''' These run while pri_blnLoadFlg is still True, so the default value and the index of -1 are
    ''' applied without raising evtBeforeSelectedIndexChanged or evtSelectedIndexChanged.
    ''' </summary>
    Sub New()
        Prp_CmbKind = clsEnum.e_cmb_kind.any
        Prp_SelectedValue = pri_conSelectedValue
        Prp_SelectedIndex = pri_conSelectedIndex
        MaxDropDownItems = 10
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The tooltip is created and owned by this control, so it is released only on an explicit
        ' dispose and not during finalization.
        If disposing Then pri_ttp.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Gives a disabled combo a WhiteSmoke background and an enabled one White; any BackColor set
    ''' from outside is overwritten on the next Enabled change.
    ''' </summary>
    Private Sub subEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If Me.Enabled = False Then
            Me.BackColor = Drawing.Color.WhiteSmoke
        Else
            Me.BackColor = Drawing.Color.White
        End If
    End Sub
    Private Sub cmbCom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Records the index from before the user's change; the SelectedIndexChanged handler
        ' compares against this value to decide whether a real change happened.
        pri_beforeSelectedIdx = MyBase.SelectedIndex
        Me.Focus()
        End Sub
    Private Sub cmbCom_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Keyboard selection can change the index without a click, so the baseline is refreshed on
        ' each key press as well.
        pri_beforeSelectedIdx = MyBase.SelectedIndex
    End Sub

    ''' <summary>
    ''' Changing MyBase.SelectedIndex inside this handler raises the event again; in that nested
    ''' call the saved index already equals the current index, so only the tooltip part runs and the
    ''' events are not raised twice.
    ''' </summary>
    Private Sub cmbCom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        If pri_blnLoadFlg = False Then
            If pri_beforeSelectedIdx <> MyBase.SelectedIndex Then
                ' Despite its name, this holds the index the user has just chosen, kept so it can
                ' be reapplied after the rollback.
                Dim intBeforeIndex As Integer = MyBase.SelectedIndex
                Dim blnCancel As Boolean = False '主画面から返ってから選択するか（キャンセルか）のフラグ

                ' Rolling back first means that, while evtBeforeSelectedIndexChanged runs, the
                ' control still shows the old selection, and a cancel needs no further undo.
                MyBase.SelectedIndex = pri_beforeSelectedIdx

                RaiseEvent evtBeforeSelectedIndexChanged(blnCancel)   '主画面に返ってから選択するか（キャンセルか）

                If blnCancel = False Then
                    '変更後のindexにする
                    pri_beforeSelectedIdx = intBeforeIndex
                    MyBase.SelectedIndex = intBeforeIndex

                    RaiseEvent evtSelectedIndexChanged()
                End If
            End If

            ' The tooltip is refreshed on every SelectedIndexChanged while the load flag is clear,
            ' including the nested calls made by the rollback above.
            If pri_blnToolTip = True Then
                '文字列を追加する
                Dim cls_com As New clsCommon
                Dim strText As String = MyClass.fncGetSelectedText

                ' Text is wrapped only when the length returned by fncGetLenB is greater than
                ' pri_intToolTipLen - 1; for example, with a length setting of 20 a text of length
                ' 25 is split at 19 and joined with line breaks, while shorter text gives an empty
                ' tooltip, which hides it. With the default of 0 the limit is -1, so every text,
                ' even an empty one, is sent to fncGetNewLineText.
                If cls_com.fncGetLenB(strText) > (pri_intToolTipLen - 1) Then
                    Dim asrtText() As String = cls_com.fncGetNewLineText(strText, (pri_intToolTipLen - 1))
                    strText = ""
                    For i As Integer = 0 To asrtText.Length - 1
                        If i > 0 Then strText &= System.Environment.NewLine
                        strText &= asrtText(i)
                    Next
                Else
                    strText = ""
                End If
                ' The tooltip is set only when its text changes, which avoids resetting it on each
                ' nested event.
                If Me.pri_ttp.GetToolTip(Me) <> strText Then
                    Me.pri_ttp.SetToolTip(Me, strText)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' コンボボックスのタイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subSetInit(ByVal prm_Key As clsShard.srtPrmKey, Optional ByVal prm_strSelectKey As String = "", Optional ByVal prm_strAllDisp As String = "", Optional ByVal prm_strSelectKey2 As String = "", Optional ByVal prm_strAllDisp2 As String = "")
        ' The key and the first select key and all-row text are stored for subReload before the
        ' list is built.
        pri_IniKey = prm_Key
        pri_strIniAllDisp = prm_strAllDisp
        pri_strIniSelectKey = prm_strSelectKey
        ' Resets the baseline to 0 for the new list, so the first change compared by the
        ' SelectedIndexChanged handler is measured from index 0.
        pri_beforeSelectedIdx = 0
        subCreateCmb(prm_Key, prm_strSelectKey, prm_strAllDisp, prm_strSelectKey2, prm_strAllDisp2)
    End Sub

    Public Sub subReload()
        ' The value is read before the rebuild, because subCreateCmb replaces the DataSource and
        ' resets the selection.
        Dim objKey As Object = SelectedValue
        subCreateCmb(pri_IniKey, pri_strIniSelectKey, pri_strIniAllDisp)
        If Not IsNothing(objKey) AndAlso Not IsNothing(DataSource) Then
            ' This is the index the rebuild itself chose, used as a fallback if the old value is
            ' no longer in the new list.
            Dim intIdx As Integer = SelectedIndex
            ' The load flag is raised again so that restoring the old value does not go through
            ' the cancel and notify path.
            pri_blnLoadFlg = True
            SelectedValue = objKey
            ' If the old key was not found SelectedValue becomes Nothing, and the index left by
            ' the rebuild is put back.
            If IsNothing(SelectedValue) Then SelectedIndex = intIdx
            pri_blnLoadFlg = False
        End If
    End Sub
    ''' <summary>
    ''' コンボ内容変更のため、loadフラグを変更する（コンボ選択なし）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subChangeLoadFlg()
        ' Lets a caller that fills or changes the list without subCreateCmb switch change handling
        ' on, so evtBeforeSelectedIndexChanged and the tooltip start working.
        pri_blnLoadFlg = False
    End Sub

    Private Sub subCreateCmb(ByVal prm_Key As clsShard.srtPrmKey, Optional ByVal prm_strSelectKey As String = "", Optional ByVal prm_strAllDisp As String = "", _
                             Optional ByVal prm_strSelectKey2 As String = "", Optional ByVal prm_strAllDisp2 As String = "")
        Dim cls_com As New clsCommon
        Dim strWhere As String = ""
        Dim strIdNm As String = "ID"
        Dim strNm As String = "名称"
        ' Raised before the DataSource is replaced, so every SelectedIndexChanged caused by
        ' rebinding is ignored; it is cleared again at the end of this method.
        pri_blnLoadFlg = True

        Dim cmbKind As clsEnum.e_cmb_kind = Prp_CmbKind
        If cmbKind = clsEnum.e_cmb_kind.Jisseki_shisetu OrElse cmbKind = clsEnum.e_cmb_kind.sisetu_nm OrElse cmbKind = clsEnum.e_cmb_kind.sisetu_nm2 Then
            Call fncSetSelectCmb(clsEnum.e_data_kind.n_sisetu, "施設名", prm_strSelectKey, "施設番号", , prm_strAllDisp)

        ElseIf cmbKind = clsEnum.e_cmb_kind.Hatyu_sisetu Then
            ' The 基準食数 filter value is 1 when prm_Key.kijun_syokusuu equals
            ' e_kijun_shokusuu.ryouri, and 0 otherwise, including when it is Nothing.
            strWhere = String.Format("発注グループ番号 in (select 発注グループ番号 from M_発注グループ設定 where 基準食数={0})", Integer.Parse(If(IsNothing(prm_Key.kijun_syokusuu) = False AndAlso prm_Key.kijun_syokusuu = clsEnum.e_kijun_shokusuu.ryouri, 1, 0)))
            Call fncSetSelectCmb(clsEnum.e_data_kind.n_sisetu, "施設名", prm_strSelectKey, "施設番号", strWhere, prm_strAllDisp)

        Else
            If cmbKind = clsEnum.e_cmb_kind.Jisseki_edaban OrElse cmbKind = clsEnum.e_cmb_kind.eda Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_eda, "枝番名", prm_strSelectKey, ,, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Yoteikanri_genkbn OrElse cmbKind = clsEnum.e_cmb_kind.kon_gen_no Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_genkbn, "献立原案名", prm_strSelectKey, ,, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Jisseki_shokusyu OrElse cmbKind = clsEnum.e_cmb_kind.shokusyu Then
                ' A facility number of 0 or less adds no filter, so all meal types are listed; for
                ' example, sisetu = 3 gives M_施設食種.施設番号=3.
                If prm_Key.sisetu > 0 Then
                    strWhere = "M_施設食種.施設番号={0}"
                    strWhere = String.Format(strWhere, prm_Key.sisetu)
                End If
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_shokusyu, "食種名", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Shokusyu_mst Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_shokusyu_mst, "食種名", prm_strSelectKey, ,, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Shokusyu_hatyu Then
                ' The value in prm_Key.sisetu is matched against M_施設.発注グループ番号 here, not against a
                ' facility number column.
                If prm_Key.sisetu > 0 Then
                    strWhere = "M_施設.発注グループ番号={0}"
                    strWhere = String.Format(strWhere, prm_Key.sisetu)
                End If
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_shokusyu_hatyu, "食種名", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Timekbn OrElse cmbKind = clsEnum.e_cmb_kind.time_kbn Then
                ' Unlike the meal-type kinds, this filter is always applied, so a facility
                ' number of 0 (or none) becomes 施設番号=0.
                strWhere = "M_施設時間.施設番号={0}"
                strWhere = String.Format(strWhere, Val(prm_Key.sisetu))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_timekbn, "時間区分名", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Time OrElse cmbKind = clsEnum.e_cmb_kind.time_select Then
                'コンボボックス初期設定（時間）
                Dim ary_time As String() = clsShard.pub_time_sel_items
                Dim dt_time As New DataTable
                dt_time.Columns.Add(strIdNm, GetType(Integer))
                dt_time.Columns.Add(strNm, GetType(String))
                For i As Integer = 0 To ary_time.Length - 1
                    dt_time.Rows.Add(i, ary_time(i))
                Next
                ' subSetDataSource clears the load flag, so it is set again before the
                ' preselection to keep that assignment quiet.
                Call subSetDataSource(strIdNm, strNm, dt_time)
                pri_blnLoadFlg = True
                If prm_strSelectKey.Length > 0 Then SelectedValue = prm_strSelectKey

            ElseIf cmbKind = clsEnum.e_cmb_kind.Todofuken Then
                'コンボボックス初期設定　都道府県
                Dim dt_todofuken As New DataTable
                ' Rows get ID values 0, 1, 2 and so on in the order of the returned array, so a
                ' stored value is the position in that list.
                Dim ary_todofuken As String() = cls_com.fncGetTodofukenList
                dt_todofuken.Columns.Add(strIdNm, GetType(Integer))
                dt_todofuken.Columns.Add(strNm, GetType(String))
                For i As Integer = 0 To ary_todofuken.Length - 1
                    dt_todofuken.Rows.Add(i, ary_todofuken(i))
                Next
                Call subSetDataSource(strIdNm, strNm, dt_todofuken)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Day OrElse cmbKind = clsEnum.e_cmb_kind.nouhin_shitei Then
                Dim dtDay As New DataTable
                Dim aryName() As String = New String() {"当日", "１日前", "２日前", "３日前", "４日前", "５日前", "６日前", "７日前", "その他"}
                ' The values run in step with aryName, so the same day is shown as "当日" for 0 up
                ' to "７日前" for 7, and "その他" gets -1.
                Dim aryValue() As Integer = New Integer() {0, 1, 2, 3, 4, 5, 6, 7, -1}
                dtDay.Columns.Add(strIdNm, GetType(Integer))
                dtDay.Columns.Add(strNm, GetType(String))
                For intCnt As Integer = 0 To aryName.Length - 1
                    dtDay.Rows.Add(aryValue(intCnt), aryName(intCnt))
                Next
                Call subSetDataSource(strIdNm, strNm, dtDay)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Zeikbn OrElse cmbKind = clsEnum.e_cmb_kind.kazei_kbn Then
                ' These kinds fill Items directly and set no DataSource or ValueMember, so the
                ' choice is read by index: 0, 1 and 2 in the order added.
                Me.Items.Clear()
                Me.Items.Add("外税")
                Me.Items.Add("内税")
                Me.Items.Add("非課税")

            ElseIf cmbKind = clsEnum.e_cmb_kind.Shouhinkbn OrElse cmbKind = clsEnum.e_cmb_kind.hachu_kbn Then
                Me.Items.Clear()
                Me.Items.Add("一般物資")
                Me.Items.Add("一括物資")
                Me.Items.Add("発注なし")
            ElseIf cmbKind = clsEnum.e_cmb_kind.Kontable Then
                ' Builds a list of the numbers 1 to 99, where each value equals its shown number.
                Call subSetRenban(strIdNm, strNm, 99)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Kodumi_tani Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_koduke_tani, "個付単位名", prm_strSelectKey, ,, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Nakamaclass Then
                Me.Items.Clear()
                Me.Items.Add("赤の仲間")
                Me.Items.Add("黄の仲間")
                Me.Items.Add("緑の仲間")

            ElseIf cmbKind = clsEnum.e_cmb_kind.Gakunen Then
                ' The class number is fixed at 1, so only the grade rows for that class of the
                ' given facility are listed.
                strWhere = "施設番号={0}  AND クラス番号={1} "
                strWhere = String.Format(strWhere, prm_Key.sisetu, 1)
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_gakunen, "学年名", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Gyousya_rnm OrElse cmbKind = clsEnum.e_cmb_kind.gyousha Then
                ' Only the two 業者 kinds pass the second select key and second all-row text on to
                ' fncSetSelectCmb, along with the 入所者 kind further down.
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_gyousha, "業者名", prm_strSelectKey, ,, prm_strAllDisp, prm_strSelectKey2, prm_strAllDisp2)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Gyousha_rnm_rireki Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_gyousha_rnm, "業者名", prm_strSelectKey, ,, prm_strAllDisp, prm_strSelectKey2, prm_strAllDisp2)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Sisetu_rnm OrElse cmbKind = clsEnum.e_cmb_kind.sisetu_rnm2 Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_sisetu_rnm, "施設略称", prm_strSelectKey, ,, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Hatyu_sisetu_rnm Then
                strWhere = String.Format("発注グループ番号 in (select 発注グループ番号 from M_発注グループ設定 where 基準食数={0})", Integer.Parse(If(IsNothing(prm_Key.kijun_syokusuu) = False AndAlso prm_Key.kijun_syokusuu = clsEnum.e_kijun_shokusuu.ryouri, 1, 0)))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_sisetu_rnm, "施設略称", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Kdskeiseirui OrElse cmbKind = clsEnum.e_cmb_kind.shnkousei Then
                ' This is a fixed filter on food-composition group code 0.
                strWhere = "食品構成グループコード=" & 0
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_shnksi, "食品構成名", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Siharaibun OrElse cmbKind = clsEnum.e_cmb_kind.shiharaibun Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_siharaibun, "支払分類名", prm_strSelectKey, ,, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.sisetu_kbn Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_sisetukbn, "施設区分名", prm_strSelectKey, ,, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Chourikeitai Then
                ' The 調理形態 branches split on 調理形態小分類: rows with 0 are the major categories and
                ' rows with non-zero values are the minor ones, filtered by the major category in
                ' prm_Key.prm_ary_key(0).
                strWhere = "調理形態小分類<>0"
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chourikeitai, "調理形態名", prm_strSelectKey, , strWhere, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Chori_dai_hyoujimei OrElse cmbKind = clsEnum.e_cmb_kind.chori_dai Then
                strWhere = "調理形態小分類=0"
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chori_dai, "調理形態表示名", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Chori_sho_hyoujimei OrElse cmbKind = clsEnum.e_cmb_kind.chori_sho Then
                strWhere = "調理形態大分類={0} AND 調理形態小分類<>0"
                ' prm_Key.prm_ary_key(0) supplies the major category; for example, 4 gives
                ' 調理形態大分類=4 AND 調理形態小分類<>0.
                strWhere = String.Format(strWhere, prm_Key.prm_ary_key(0))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chori_sho, "調理形態表示名", prm_strSelectKey, , strWhere, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Chori_dai_hyoujimei_teirei OrElse cmbKind = clsEnum.e_cmb_kind.chori_dai2 Then
                strWhere = "調理形態小分類=0"
                ' The 表示順 value goes into the prm_strSelect argument of fncSetSelectCmb, unlike
                ' the other chori branches, which leave it empty.
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chourikeitai, "調理形態表示名", prm_strSelectKey, "表示順", strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Chori_sho_hyoujimei_teirei OrElse cmbKind = clsEnum.e_cmb_kind.chori_sho2 Then
                strWhere = "調理形態大分類={0} AND 調理形態小分類<>0"
                strWhere = String.Format(strWhere, prm_Key.prm_ary_key(0))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chourikeitai, "調理形態表示名", prm_strSelectKey, "表示順", strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Chori_dai_hyoujimei_Jisseki Then
                ' The RTrim test leaves out rows whose display name is blank or made only of
                ' trailing spaces.
                strWhere = "調理形態小分類=0 AND RTrim(調理形態表示名)<>''" '「未使用」は選択不可
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chori_dai, "調理形態表示名", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Chori_sho_hyoujimei_Jisseki Then
                strWhere = "調理形態大分類={0} AND 調理形態小分類<>0 AND RTrim(調理形態表示名)<>''" '「未使用」は選択不可
                strWhere = String.Format(strWhere, prm_Key.prm_ary_key(0))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chori_sho, "調理形態表示名", prm_strSelectKey, , strWhere, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Chori_dai_hyoujimei_teirei_Jisseki Then
                strWhere = "調理形態小分類=0 AND RTrim(調理形態表示名)<>''" '「未使用」は選択不可
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chourikeitai, "調理形態表示名", prm_strSelectKey, "表示順", strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Chori_sho_hyoujimei_teirei_Jisseki Then
                strWhere = "調理形態大分類={0} AND 調理形態小分類<>0 AND RTrim(調理形態表示名)<>''" '「未使用」は選択不可
                strWhere = String.Format(strWhere, prm_Key.prm_ary_key(0))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_chourikeitai, "調理形態表示名", prm_strSelectKey, "表示順", strWhere, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Ryo_kbn Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_ryo_kbn, "料理区分名", prm_strSelectKey, ,, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Zai_kbn Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_zai_kbn, "材料名", prm_strSelectKey, ,, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Koduke_hyoujimei Then
                strWhere = "施設区分={0}"
                strWhere = String.Format(strWhere, prm_Key.prm_ary_key(0))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_koduke_settei, "個付表示名", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Konkbn_mst OrElse cmbKind = clsEnum.e_cmb_kind.kon_kbn Then
                Dim ary_konkbn As String() = cls_com.fncGetKonKbnList
                Dim dt_konkbn As New DataTable
                dt_konkbn.Columns.Add(strIdNm, GetType(Integer))
                dt_konkbn.Columns.Add(strNm, GetType(String))
                For i As Integer = 0 To ary_konkbn.Length - 1
                    dt_konkbn.Rows.Add(i, ary_konkbn(i))
                Next
                Call subSetDataSource(strIdNm, strNm, dt_konkbn)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Ryouri Then
                strWhere = "調理形態大分類={0} AND 調理形態小分類={1}"
                ' Both the major and minor category keys are needed, so prm_ary_key must have at
                ' least two entries for these two kinds.
                strWhere = String.Format(strWhere, prm_Key.prm_ary_key(0), prm_Key.prm_ary_key(1))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_ryouri, "料理名", prm_strSelectKey, , strWhere, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Ryouri2 Then    'テーブル違い
                strWhere = "調理形態大分類={0} AND 調理形態小分類={1}"
                strWhere = String.Format(strWhere, prm_Key.prm_ary_key(0), prm_Key.prm_ary_key(1))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_ryouri2, "料理名", prm_strSelectKey, , strWhere, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Hatuyu_name_sisetu OrElse cmbKind = clsEnum.e_cmb_kind.hattyu_grp_no Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_hatyu_grp_name, "名称", prm_strSelectKey, ,, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Shnksi_grp Then
                ' No all-row text is passed here, so this list never gets the extra first row.
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_shnksi_grp, "食品構成グループ名", prm_strSelectKey, "施設番号")
            ElseIf cmbKind = clsEnum.e_cmb_kind.Nyushosyakbn OrElse cmbKind = clsEnum.e_cmb_kind.nyushosya_nm Then
                strWhere = "M_施設入所者.施設番号={0}"
                strWhere = String.Format(strWhere, prm_Key.sisetu)
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_nyushosyakbn, "名称", prm_strSelectKey, , strWhere, prm_strAllDisp, prm_strSelectKey2, prm_strAllDisp2)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Byoutou OrElse cmbKind = clsEnum.e_cmb_kind.byoutou_byo Then
                strWhere = "部屋番号=0"
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_byoutou_byou, "名称", prm_strSelectKey, , strWhere, prm_strAllDisp)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Byoutoubetu_heyabangou OrElse cmbKind = clsEnum.e_cmb_kind.byoutou_heya Then
                ' With no ward number, the filter 部屋番号=-1 is used; it has no placeholder, so the
                ' String.Format below leaves it unchanged.
                If IsNothing(prm_Key.prm_ary_key(0)) OrElse prm_Key.prm_ary_key(0) = 0 Then
                    '棟番号が設定されていない時は「表示対象なし」の部屋を設定
                    strWhere = "部屋番号=-1"
                Else
                    strWhere = "棟番号={0} AND 部屋番号<>0"
                End If
                strWhere = String.Format(strWhere, prm_Key.prm_ary_key(0))
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_byoutou_heya, "名称", prm_strSelectKey, , strWhere, prm_strAllDisp)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Base_kon_no Then
                Call fncSetSelectCmb(clsEnum.e_data_kind.n_base_kon_no, "名称", prm_strSelectKey)
            ElseIf cmbKind = clsEnum.e_cmb_kind.Sex Then
                'コンボボックス初期設定（性別）
                Dim dt_sex As New DataTable

                dt_sex.Columns.Add(strIdNm, GetType(Integer))
                dt_sex.Columns.Add(strNm, GetType(String))
                ' Row values come from e_sex, so the stored value is that enum's number and not a
                ' position in the list.
                dt_sex.Rows.Add(clsEnum.e_sex.man, "男")
                dt_sex.Rows.Add(clsEnum.e_sex.woman, "女")
                Call subSetDataSource(strIdNm, strNm, dt_sex)

            ElseIf cmbKind = clsEnum.e_cmb_kind.Ryo_shokusuu_copy Then
                'コンボボックス初期設定（料理・食数 参照コピー用）
                Dim dt_rysyksu_copy As New DataTable
                Dim str_item_name As String() = Nothing
                Dim ary_item_name As String() = Nothing
                Dim int_i As Integer
                cls_com.subGetItemData(clsEnum.e_item_data_kbn.ryo_shokusuu_copy, ary_item_name, str_item_name)   '料理・食数コピー（参照）用の項目を取得する

                dt_rysyksu_copy.Columns.Add(strIdNm, GetType(Integer))
                dt_rysyksu_copy.Columns.Add(strNm, GetType(String))
                ' Indexes are matched to e_ryo_shokusyu_copy_sel_kind values; 全て and 料理単位 are
                ' always added, the 食種 entry is added only when prm_ary_key is set and its first
                ' entry is not e_kijun_shokusuu.shokusyu, and any other index is skipped.
                For int_i = 0 To str_item_name.Length - 1
                    Select Case int_i
                        Case clsEnum.e_ryo_shokusyu_copy_sel_kind.All, clsEnum.e_ryo_shokusyu_copy_sel_kind.Ryouri
                            '「すべて」「料理単位」は選択肢に追加
                            dt_rysyksu_copy.Rows.Add(ary_item_name(int_i), str_item_name(int_i))
                        Case clsEnum.e_ryo_shokusyu_copy_sel_kind.shokusyu
                            If IsNothing(prm_Key.prm_ary_key) OrElse prm_Key.prm_ary_key(0) = clsEnum.e_kijun_shokusuu.shokusyu Then
                            Else
                                dt_rysyksu_copy.Rows.Add(ary_item_name(int_i), str_item_name(int_i))
                            End If
                    End Select
                Next

                Call subSetDataSource(strIdNm, strNm, dt_rysyksu_copy)
                pri_blnLoadFlg = True
                ' The select key is assigned only when it is given.
                If prm_strSelectKey.Length > 0 Then Me.SelectedValue = prm_strSelectKey

            End If
        End If
        ' Clears the flag for every kind, so from here on index changes go through the cancel and
        ' notify path in the SelectedIndexChanged handler.
        pri_blnLoadFlg = False
    End Sub

    ''' <summary>
    ''' 選択リストを作成する（マスタ）
    ''' </summary>
    ''' <param name="prm_gyoumu_kind"></param>
    ''' <param name="prm_strDisplayMember"></param>
    ''' <param name="prm_strSelectKey"></param>
    ''' <param name="prm_strSelect"></param>
    ''' <param name="prm_strWhere"></param>
    ''' <param name="prm_strAllDisp"></param>
    ''' <param name="prm_strSelectKey2"></param>
    ''' <param name="prm_strAllDisp2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncSetSelectCmb(ByVal prm_gyoumu_kind As clsEnum.e_data_kind, ByVal prm_strDisplayMember As String,
        Optional ByVal prm_strSelectKey As String = "",
        Optional ByVal prm_strSelect As String = "",
        Optional ByVal prm_strWhere As String = "",
        Optional ByVal prm_strAllDisp As String = "",
        Optional ByVal prm_strSelectKey2 As String = "",
        Optional ByVal prm_strAllDisp2 As String = "") As Boolean
        Try

            Dim dt As New DataTable
            Dim data_main As New clsDbMain

            ' Returns the table for the given data kind; the code below expects a key column named
            ' KEY1 in position 0 and the display text in position 1.
            dt = data_main.fncGetTblData(prm_gyoumu_kind, prm_strSelect, prm_strWhere)

            If prm_strAllDisp.Length > 0 Then
                '全指定表示文字の指定がある場合はデータソースの一番上に追加する
                Dim irow = dt.NewRow
                ' The all-row takes the select key, or 0 when none is given; since it sits at
                ' index 0, selecting that same key later finds this row first.
                irow(0) = IIf(prm_strSelectKey = "", 0, prm_strSelectKey)
                irow(1) = prm_strAllDisp
                dt.Rows.InsertAt(irow, 0)
            End If

            If prm_strAllDisp2.Length > 0 Then
                '全指定表示文字の指定がある場合はデータソースの一番上に追加する
                Dim irow = dt.NewRow
                irow(0) = IIf(prm_strSelectKey2 = "", -1, prm_strSelectKey2)
                irow(1) = prm_strAllDisp2
                ' Inserted at position 1, so when both all-rows are present the second one follows
                ' the first; its default key is -1, so it does not clash with the first row's 0.
                dt.Rows.InsertAt(irow, 1)
            End If

            If dt.Rows.Count > 0 Then
                DataSource = dt
                Me.DisplayMember = prm_strDisplayMember
                Me.ValueMember = "KEY1"
                ' The key string is converted to the KEY1 column type so the value comparison can
                ' match; for example, "3" becomes the integer 3 for an Int32 column.
                If Len(prm_strSelectKey) > 0 Then SelectedValue = Convert.ChangeType(prm_strSelectKey, dt.Columns("KEY1").DataType)
                ' When no key was given, or it matched nothing, the first row is selected, which
                ' is the all-row if one was added.
                If IsNothing(Me.SelectedValue) = True Then
                    Me.SelectedIndex = 0
                End If

                Return True
            Else
                ' An empty result unbinds the list and returns False; the Items of a plain-item
                ' kind are not touched here.
                DataSource = Nothing
                Return False
            End If


        Catch ex As clsShard.ThrowException
            ' An exception already wrapped by a deeper call gets this class and method added to
            ' its path and is rethrown unchanged.
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped once, with its message, the original exception and
            ' this method's location.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, _
                                 System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' コンボボックス設定データソース
    ''' </summary>
    ''' <param name="strValueMember"></param>
    ''' <param name="strDisplayMember"></param>
    ''' <param name="dtDataSource"></param>
    ''' <remarks></remarks>
    Public Sub subSetDataSource(ByVal strValueMember As String, ByVal strDisplayMember As String, ByVal dtDataSource As DataTable)
        ' ValueMember and DisplayMember are set before DataSource, so binding uses the right
        ' columns from the start.
        Me.ValueMember = strValueMember
        Me.DisplayMember = strDisplayMember
        Me.DataSource = dtDataSource

        ' This clears the load flag itself. The Time and Ryo_shokusuu_copy branches set it
        ' again before assigning a selection after this call.
        pri_blnLoadFlg = False
    End Sub

    ''' <summary>
    ''' コンテンツ1からコンテンツ(int_to_no)までのデータソースを作成する
    ''' </summary>
    ''' <param name="strValueMember">値メンバー</param>
    ''' <param name="strDisplayMember">表示メンバー</param>
    ''' <param name="intToNo">コンテンツ数</param>
    ''' <remarks></remarks>
    Public Sub subSetRenban(strValueMember As String, strDisplayMember As String, intToNo As Integer)
        ' Values and displayed text both run from 1 up to intToNo; with intToNo 0 or less the
        ' table stays empty.
        Dim dtRenban As New DataTable
        dtRenban.Columns.Add(strValueMember, GetType(Integer))
        dtRenban.Columns.Add(strDisplayMember, GetType(String))
        For intCnt As Integer = 1 To intToNo
            dtRenban.Rows.Add(intCnt, intCnt)
        Next
        Call Me.subSetDataSource(strValueMember, strDisplayMember, dtRenban)
    End Sub

    Public Function fncGetSelectedText() As String
        ' Returns the control's shown text, which for a drop-down style combo can differ from the
        ' selected item's text.
        Return Me.Text
    End Function

#Region "アイテム取得"
    Public Sub subSelectedLastItem()
        'アイテムの最後を選択した状態にする
        Me.SelectedIndex = Me.Items.Count - 1
    End Sub

    Public Function fncGetItemCount() As Integer
        'アイテムの件数を返す
        Return Me.Items.Count
    End Function

    ''' <summary>
    ''' コンボボックスが設定されている項目の値か
    ''' </summary>
    ''' <param name="prm_value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncChkValue(prm_value As Integer) As Boolean
        Dim blnRtn As Boolean = False
        ' The DataSource is read as a DataTable, so this works for bound lists and not for the
        ' plain-item kinds.
        Dim dv As New DataView(CType(Me.DataSource, DataTable))

        ' Filters on the KEY1 column used by fncSetSelectCmb; for example, a value of 5 gives the
        ' filter KEY1=5, and the copied table has one row for each match.
        dv.RowFilter = "KEY1=" & prm_value
        Dim dt As DataTable = dv.ToTable
        Try
            If dt.Rows.Count > 0 Then
                blnRtn = True
            End If
        Finally
            ' The filtered copy is only used for its row count, so it is disposed before
            ' returning.
            If dt IsNot Nothing Then dt.Dispose()
        End Try

        Return blnRtn
    End Function

#End Region

#Region "コントロールの移動"

    ''' <summary>
    ''' コントロールの上からの位置を変えます。
    ''' </summary>
    ''' <param name="prm_y">移動先のY座標</param>
    ''' <remarks></remarks>
    Public Sub subMoveCtlVcl(ByVal prm_y As Integer)
        'プロパティに変更をかけただけではコントロールは移動しないので、一度取得して設定する。
        Me.Location = New Point(Me.Location.X, prm_y)
    End Sub
    ''' <summary>
    ''' コントロールの左からの位置を変えます。
    ''' </summary>
    ''' <param name="prm_x">移動先のX座標</param>
    ''' <remarks></remarks>
    Public Sub subMoveCtlHzn(ByVal prm_x As Integer)
        'プロパティに変更をかけただけではコントロールは移動しないので、一度取得して設定する。
        Me.Location = New Point(prm_x, Me.Location.Y)
    End Sub
#End Region

#Region "サブルーチン　ToolTip"
    ''' <summary>
    ''' ToolTipを表示する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subDispToolTip(Optional ByVal prm_len As Integer = 0)
        ' Turns on tooltip updates in the SelectedIndexChanged handler and sets the wrap length;
        ' nothing shows until the next index change, and there is no way here to turn them off
        ' again.
        pri_blnToolTip = True
        pri_intToolTipLen = prm_len
    End Sub
#End Region

End Class
