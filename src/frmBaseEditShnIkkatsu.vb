' Bulk-edits the food master for one food group, or for one food code, in a single grid (spdList)
' split into three views chosen by uscTglBtn: food settings, nutrition values and allergy marks.
' subOvrInitBefore builds every column in the order e_col_no expects, maps allergy codes and
' nutrition numbers to columns, and records which columns each view shows; subDispData then loads
' the rows and resets the per-row edit flags. Cell edits, pastes, clicks in the popup choice list
' spdSel and picks from a master list form all write into the grid and set the edit flag of the
' row and area they touch. On save, fncOvrUpdErrChk checks the flagged food rows, and subOvrUpdate
' turns every flag into SQL statements that run as one batch before the grid reloads. Column
' numbers, the edit flag arrays, pro_eiyoka and the allergy maps are shared by all these steps, so
' the columns must exist before any load, and a load must come before any edit.
Imports ComCalLib.clsShard

Public Class frmBaseEditShnIkkatsu
    Inherits frmBaseEditOrg


    '列番号
    Private Enum e_col_no
        ''' <summary>
        ''' Column positions in spdList. subOvrInitBefore adds the columns one at a time in this
        ''' same order, so each value here stays correct only while that order is kept. Columns 25
        ''' to 36 are four unit groups of three (unit name, conversion in grams, price). The allergy
        ''' marks take columns 46 to 95, and the nutrition columns start at 96, one per nutrition
        ''' master row.
        ''' </summary>
        key = 0
        no = 1
        disp_shn_cd = 2
        seibun_cd = 3
        shn_nm_sh = 4
        yobina_kanji = 5
        shn_nm = 6
        yobina_kana = 7
        kikaku = 8
        kanri = 9
        okiniiri = 10
        syuho_cd = 11
        syuho_nm = 12
        shnkosei_cd = 13
        shnkosei_nm = 14
        sixshn = 15
        sanchi_cd = 16
        sanchi_nm = 17
        shiharai_cd = 18
        shiharai_nm = 19
        modoshi = 20
        haiki = 21
        kokurui = 22
        hozon_nisshi = 23
        komugi = 24
        tani_start = 25
        gyo_cd_hacchu = 37
        gyo_nm_hacchu = 38
        hacchu_tani = 39
        marume_keta = 40
        marume_houhou = 41
        hacchu_kbn = 42
        kazei = 43
        tax_rate_kbn = 44
        nouhinbi = 45
        ary_start = 46
        eiyoka_start = 96

        ''' <summary>
        ''' These two are counts that share the enum; they are not column positions. There are 50
        ''' allergy columns (46 + 50 = 96, where the nutrition columns start) and 12 unit columns
        ''' (25 + 12 = 37, the order supplier code).
        ''' </summary>
        ary_def_cnt = 50    '画面に出力するアレルギー数
        tani_col_cnt = 12   '単位列数
    End Enum
    '栄養価番号
    Private Enum e_eiyouka_no
        ''' <summary>
        ''' Nutrition numbers as stored in the nutrition master (栄養価番号), not column positions;
        ''' fncGetEiyokaColNo turns a number into the column that fncAddColEiyoka gave it. In
        ''' spdList_evtEditModeOff the animal and plant parts sum into their total, the two fibre
        ''' parts sum into theirs, and calories produce the kJ value.
        ''' </summary>
        cal = 1
        KJ = 0
        tanpaku_ttl = 3
        tanpaku_do = 4
        tanpaku_sho = 5
        sisi_ttl = 7
        sisi_do = 8
        sisi_sho = 9
        shoku_sui = 51
        shoku_fu = 52
        shoku_so = 53
    End Enum

    Private Enum e_btn_no
        ''' <summary>
        ''' Index of each toggle button in uscTglBtn, which is also the slot in pro_BtnCol that
        ''' holds that view's columns: 0 food settings, 1 nutrition values, 2 allergy marks.
        ''' </summary>
        shn = 0
        Eiyouka = 1
        Alr = 2
    End Enum


    Private Structure steDataSeibun
        Dim intEiyoukaNo As Integer
        Dim intEditMode As Integer
        Dim intSeibunNo As Integer
        Dim intOyaEiyouNo As Integer
    End Structure

    Protected Structure srtBtnCol
        ''' <summary>
        ''' Column list for one toggle view. intColNo grows one entry at a time through
        ''' subSetBtnCol, and intCnt holds how many entries are filled, so readers loop to intCnt -
        ''' 1 rather than to the array bound.
        ''' </summary>
        Dim intColNo() As Integer
        Dim intCnt As Integer
    End Structure


    ''' <summary>
    ''' Screen name that the constructor copies into pro_strGmnNm; it is the title of every message
    ''' and error dialog shown by this form.
    ''' </summary>
    Private pri_strGmnNm As String = "食品一括設定"

    ''' <summary>
    ''' Allergy marks. A click on an allergy cell cycles them in the order ○ (allergen), △
    ''' (contamination), none. subOvrUpdate stores ○ as 区分 1 and △ as 区分 2, and subDispData maps
    ''' them back.
    ''' </summary>
    Private PRI_AL_MK_NONE As String = ""
    Private PRI_AL_MK_ALR As String = "○"
    Private PRI_AL_MK_CONT As String = "△"
    ''' <summary>
    ''' Allergy item code for each allergy column offset (index 0 is column 46), filled from the
    ''' allergy master in subOvrInitBefore. Its length limits which allergy columns are assigned to
    ''' the allergy view.
    ''' </summary>
    Private pri_intArlCode() As Integer
    ''' <summary>
    ''' Reverse map from allergy item code to grid column, with slots 0 to 50. An unset slot holds
    ''' 0, which subDispData reads as "no column". Example: codes 1, 3 and 7 in master order give
    ''' pri_intArlCol(3) = 47.
    ''' </summary>
    Private pri_intArlCol(50) As Integer


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   変数定義
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


    Protected pro_eiyoka() As srtEiyoka
    ''' <summary>
    ''' pro_eiyoka holds one entry per nutrition master row (number, abbreviation, decimals, heat
    ''' loss rate, column) in master order, and pro_EiyokaCnt holds its count. fncAddColEiyoka sets
    ''' both, and every step that matches a nutrition column to its number reads them.
    ''' </summary>
    Protected pro_EiyokaCnt As Integer = 0

    ''' <summary>
    ''' Visible-column lists for each toggle view, indexed by e_btn_no. Five slots are declared;
    ''' subOvrInitBefore fills slots 0 to 2 through subSetBtnCol.
    ''' </summary>
    Protected pro_BtnCol(4) As srtBtnCol


    ''' <summary>
    ''' The master list form that is currently open, or Nothing. Every closing path sets it back to
    ''' Nothing, so the next click on a name cell creates a new form.
    ''' </summary>
    Protected pro_clsListSelMas As Object    'コントロール(リスト表示)      
    Protected pro_blnMasVisible As Boolean = False      '選択リスト表示フラグ


    ''' <summary>
    ''' Row and column of the last spdList cell that was clicked. dgtCallBack writes the chosen
    ''' master code into the column just left of pri_intPointCol.
    ''' </summary>
    Private pri_intPointCol As Integer = 0
    Private pri_intPointRow As Integer = 0


    ' Spreadのセルのタイプを定義
    Private strItems_sixshn() As String = {"その他", "(赤)魚・肉・卵・大豆", "(赤)乳製品・小魚", "(黄)穀類・いも・砂糖", "(黄)油脂・種実類",
                                            "(緑)緑黄色野菜", "(緑)淡色野菜・果実"}
    ''' <summary>
    ''' Codes that parallel the labels above. The string array converts each integer, so popup tags
    ''' and the compare in subSetSelList work on text such as "3". A label's index equals its stored
    ''' code, and subDispData uses that to pick the label.
    ''' </summary>
    Private strItemData_sixshn() As String = {0, 1, 2, 3, 4, 5, 6}

    '------------------------------------------------------------------------------
    Private strItems_HachuKbn() As String = {"一般物資", "一括物資", "発注なし"}
    ''' <summary>
    ''' Order category codes 0 to 2, aligned by index with their labels; subDispData picks the label
    ''' by indexing with the stored value.
    ''' </summary>
    Private strItemData_HachuKbn() As String = {0, 1, 2}


    '基本データメンテナンスの納品日指定
    Private strItems_NouhinKbn() As String = {"なし", "あり"}
    ''' <summary>
    ''' The string array holds these Boolean values as the texts "False" and "True".
    ''' </summary>
    Private strItemData_NouhinKbn() As String = {False, True}
    Private strItems_NouhinShitei() As String = {"当日", "１日前", "２日前", "３日前", "４日前", "その他"}
    ''' <summary>
    ''' Delivery-day codes: 0 to 4 count days before, and -1 is the "other" choice. Because of -1,
    ''' subDispData finds a label by searching for the code rather than by indexing, and a stored
    ''' value not in this list leaves the cell text empty.
    ''' </summary>
    Private strItemData_NouhinShitei() As String = {0, 1, 2, 3, 4, -1}


    '基本データメンテナンスの課税区分
    Private strItems_KazeiKbn() As String = {"外税", "内税", "非課税"}
    Private strItemData_KazeiKbn() As String = {0, 1, 2}

    '消費税率区分（初期化処理で設定する）
    Private strItemData_TaxRateKbn() As String = Nothing
    ''' <summary>
    ''' subOvrInitBefore builds the tax rate codes {1, 2} and their labels from the system tax
    ''' rates. subDispData indexes the labels with the stored code minus 1.
    ''' </summary>
    Private strItems_TaxRateKbn() As String = Nothing

    '区分マスターの発注まるめ
    Private strItems_Hachumaru1() As String = {"小数第１位", "小数第２位", "小数第３位"}
    ''' <summary>
    ''' Rounding digit codes 0 to 2 and rounding method codes 0 to 3, each aligned with its label,
    ''' so a stored code indexes its label directly.
    ''' </summary>
    Private strItemData_Hachumaru1() As String = {0, 1, 2}
    Private strItems_Hachumaru2() As String = {"切り上げ", "処理無し", "切り捨て", "四捨五入"}
    Private strItemData_Hachumaru2() As String = {0, 1, 2, 3}

    Private strItems_NouhinHour() As String
    Private strItemData_NouhinHour() As String
    Private strItems_NouhinMin() As String
    Private strItemData_NouhinMin() As String

    ''' <summary>
    ''' Per-row edit flags, one array for each area. A value of "1" marks a row that subOvrUpdate
    ''' must write for food settings, nutrition or allergy. subDispData recreates the arrays with
    ''' one slot per loaded row, and they must be sized that way before any edit event indexes them.
    ''' </summary>
    Private pri_edit_flg_shn() As String
    Private pri_edit_flg_eiyoka() As String
    Private pri_edit_flg_arl() As String

    ''' <summary>
    ''' Master kind (e_gmn_prt_no) of the master list form opened by subCellClickList, or 0 when
    ''' none is open. spdList_evtCellClick compares against it so that clicking the same kind again
    ''' does not reopen the form.
    ''' </summary>
    Private pri_intGmnNo As Integer

    Public Sub New()
        InitializeComponent()
        ' The screen starts in pattern serch. For that pattern subOvrSetGmnPtn enables the search
        ' group and disables the edit panel, the update and select buttons and the view toggle.
        pro_strGmnNm = pri_strGmnNm
        Prp_UpdReload = True
        pro_GmnPtn = clsEnum.e_gmn_ptn.serch
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'コントロールイベント
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub spdSel_evtCellClick(ByVal prm_row As Integer, ByVal prm_col As Integer, ByRef prm_cancel As Boolean) Handles spdSel.evtCellClick
        ' Handles a pick in the popup choice list. The picked row's tag (the code) and its text go
        ' into the active spdList cell through subSetListData, which also flags the row for
        ' saving; the popup is then hidden and focus returns to the grid.
        Try
            Dim intListTag As Integer
            Dim intEiyoukaCol As Integer
            Dim intEiyoukaRow As Integer
            Dim strSetText As String

            'タグから設定値を取得
            intListTag = spdSel.fncGetTag(prm_row, 0)
            strSetText = spdSel.fncGetText(prm_row, 0, True)

            intEiyoukaRow = spdList.fncGetActiveRowIndex
            intEiyoukaCol = spdList.fncGetActiveColIndex

            ' The code arrives as an Integer and is converted to the String tag parameter, so a
            ' code of 3 is stored as "3". It is written to the active cell, not to pri_intPointRow
            ' and pri_intPointCol.
            subSetListData(intEiyoukaRow, intEiyoukaCol, strSetText, intListTag)

            'リストを非表示にする
            spdSel.Visible = False
            spdList.subSetFocus()
            spdList.subClearSelection()

        Catch ex As ThrowException
            ' Errors already wrapped as ThrowException are shown with the class and method they
            ' recorded. Any other exception is first wrapped with this method's class and name,
            ' then shown. Finally always resets the cursor.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    Private Sub spdList_evtButtonClicked(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_btn_kind As clsEnum.e_spd_cell_type, ByVal prm_on As Boolean) Handles spdList.evtButtonClicked
        ' A check box click flags the row in the food area only. All check box columns (favourite,
        ' grains, preserved food, flour) belong to the food view.
        pri_edit_flg_shn(prm_intRow) = "1"  '編集フラグセット
        pro_blnEditFlg = True
    End Sub


    ''' 入力チェック処理
    ''' 
    ''' <remarks></remarks>
    Private Sub spdList_evtClipboardPasting(ByVal prm_row As Integer, ByVal prm_col As Integer, ByVal prm_row_cnt As Integer, ByVal prm_col_cnt As Integer, ByVal prm_clip_text() As String, ByVal prm_clip_tag() As String, ByRef prm_cancel As Boolean) Handles spdList.evtClipboardPasting
        Dim strPasteText() As String
        Dim strTagArray() As String
        Try
            ' Walks each pasted cell and stops at the grid's last row and column. For list-type
            ' columns, the pasted text is accepted only when it matches one of that column's
            ' labels, and the clipboard tag becomes the cell tag; text that matches nothing is
            ' ignored. Other columns pass through this loop untouched, and prm_cancel is never set
            ' here.
            For cnt_row As Integer = 0 To prm_row_cnt - 1
                '行方向（縦）の貼り付けられる限界数
                If prm_row + cnt_row > spdList.Prp_RowCnt - 1 Then
                    Exit For
                End If
                For cnt_col As Integer = 0 To prm_col_cnt - 1
                    '列方向（横）の貼り付けられる限界数
                    If prm_col + cnt_col > spdList.Prp_ColCnt - 1 Then
                        Exit For
                    End If


                    strPasteText = Nothing
                    strTagArray = Nothing
                    ' Each clipboard line is split on tabs into one entry per column, and the
                    ' matching tag line is split the same way, so entry cnt_col pairs with column
                    ' prm_col + cnt_col.
                    strPasteText = prm_clip_text(cnt_row).Split(vbTab)
                    strTagArray = prm_clip_tag(cnt_row).Split(vbTab)

                    'リストの項目名に存在するデータのみ設定する
                    Select Case prm_col + cnt_col
                        Case (e_col_no.sixshn)
                            subSetListText(prm_row + cnt_row, prm_col + cnt_col, strItems_sixshn, strPasteText(cnt_col), strTagArray(cnt_col))
                        Case (e_col_no.marume_keta)
                            subSetListText(prm_row + cnt_row, prm_col + cnt_col, strItems_Hachumaru1, strPasteText(cnt_col), strTagArray(cnt_col))
                        Case (e_col_no.marume_houhou)
                            subSetListText(prm_row + cnt_row, prm_col + cnt_col, strItems_Hachumaru2, strPasteText(cnt_col), strTagArray(cnt_col))
                        Case (e_col_no.hacchu_kbn)
                            subSetListText(prm_row + cnt_row, prm_col + cnt_col, strItems_HachuKbn, strPasteText(cnt_col), strTagArray(cnt_col))
                        Case (e_col_no.kazei)
                            subSetListText(prm_row + cnt_row, prm_col + cnt_col, strItems_KazeiKbn, strPasteText(cnt_col), strTagArray(cnt_col))

                        Case (e_col_no.tax_rate_kbn)
                            ' Tax rate labels are padded, for example "  8%" for a rate of 8, so
                            ' both sides are trimmed and a pasted "8%" still matches. The other
                            ' list columns go through subSetListText, which trims only the pasted
                            ' text.
                            For ii As Integer = 0 To strItems_TaxRateKbn.Length - 1
                                If strItems_TaxRateKbn(ii).Trim.Equals(strPasteText(cnt_col).Trim) Then
                                    subSetListData(prm_row + cnt_row, prm_col + cnt_col, strPasteText(cnt_col), strTagArray(cnt_col))
                                    Exit For
                                End If
                            Next
                        Case (e_col_no.nouhinbi)
                            subSetListText(prm_row + cnt_row, prm_col + cnt_col, strItems_NouhinShitei, strPasteText(cnt_col), strTagArray(cnt_col))
                    End Select
                Next cnt_col
            Next cnt_row
        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Runs after a cell edit ends, and is also called for pasted values and master list picks. It
    ''' marks the form as edited, then works per view. On the food view it flags the row and
    ''' refreshes dependent display cells. On the nutrition view it flags the row and recomputes
    ''' derived values. On the allergy view it only sets pro_blnEditFlg. At the end it leaves
    ''' editing mode on the grid.
    ''' </summary>
    Private Sub spdList_evtEditModeOff(ByVal prm_row As Integer, ByVal prm_col As Integer, ByVal prm_edit_value As Object) Handles spdList.evtEditModeOff
        Dim dmlMod As Decimal
        Dim strWhe As String
        Dim strName As String = ""

        Try
            pro_blnEditFlg = True

            Select Case uscTglBtn.Prp_BtnSelectedIdx
                Case e_btn_no.shn
                    pri_edit_flg_shn(prm_row) = "1"  '編集フラグセット
                    Select Case prm_col

                        ' Units 2, 3 and 4 (columns 28, 31 and 34). The order unit cell's tag
                        ' holds 1 to 4; when it points at the unit just edited, the order unit
                        ' text is replaced with the new unit name. Example: with tag 3, an edit in
                        ' column 31 rewrites the order unit text. Unit 1, at column 25, is not
                        ' handled here.
                        Case e_col_no.tani_start + 3, e_col_no.tani_start + 6, e_col_no.tani_start + 9

                            Dim intHacchuTani As Integer = spdList.fncGetTag(prm_row, e_col_no.hacchu_tani)

                            '発注単位に選択されている単位を変更した場合は発注単位の表示も変更する
                            If ((prm_col = e_col_no.tani_start + 3) AndAlso (intHacchuTani = 2)) _
                                            OrElse ((prm_col = e_col_no.tani_start + 6) AndAlso (intHacchuTani = 3)) _
                                            OrElse ((prm_col = e_col_no.tani_start + 9) AndAlso (intHacchuTani = 4)) Then
                                spdList.subSetText(prm_row, e_col_no.hacchu_tani, prm_edit_value)
                            End If


                        Case (e_col_no.sanchi_cd)
                            ' Looks up the code in the producing-area master and writes its short
                            ' name into the name column on the right, or empty text when no row
                            ' matches. An empty cell is searched as code 0, and a value equal to 0
                            ' also clears the code cell, so 0 acts as "no area".
                            strWhe = String.Format("産地コード = {0}", If(IsNothing(prm_edit_value), 0, prm_edit_value))
                            Using dttmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sanchi, , strWhe)
                                If dttmp.Rows.Count > 0 Then
                                    'データ有り
                                    strName = dttmp.Rows(0).Item("産地略称")
                                End If
                                'リスト表示欄にマスター名称を設定
                                spdList.subSetText(prm_row, prm_col + 1, strName)
                                'データの削除の場合
                                If prm_edit_value = 0 Then
                                    spdList.subSetValue(prm_row, prm_col, Nothing)
                                End If
                            End Using
                        ' Same lookup-and-name pattern, against the food composition master.
                        Case (e_col_no.shnkosei_cd)
                            'データ取得
                            strWhe = String.Format("食品構成コード = {0}", If(IsNothing(prm_edit_value), 0, prm_edit_value))
                            Using dttmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnksi, , strWhe)
                                If dttmp.Rows.Count > 0 Then
                                    'データ有り
                                    strName = dttmp.Rows(0).Item("食品構成名")
                                End If
                                spdList.subSetText(prm_row, prm_col + 1, strName)
                                If prm_edit_value = 0 Then
                                    spdList.subSetValue(prm_row, prm_col, Nothing)
                                End If
                            End Using
                        ' Same pattern, against the weekly report class master.
                        Case (e_col_no.syuho_cd)
                            'データ取得
                            strWhe = String.Format("週報分類コード = {0}", If(IsNothing(prm_edit_value), 0, prm_edit_value))
                            Using dttmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shuuhouBun, , strWhe)
                                If dttmp.Rows.Count > 0 Then
                                    'データ有り
                                    strName = dttmp.Rows(0).Item("週報分類名")
                                End If
                                spdList.subSetText(prm_row, prm_col + 1, strName)
                                If prm_edit_value = 0 Then
                                    spdList.subSetValue(prm_row, prm_col, Nothing)
                                End If
                            End Using
                        ' Same pattern, against the payment class master.
                        Case (e_col_no.shiharai_cd)
                            'データ取得
                            strWhe = String.Format("支払分類コード = {0}", If(IsNothing(prm_edit_value), 0, prm_edit_value))
                            Using dttmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shiharai, , strWhe)

                                If dttmp.Rows.Count > 0 Then
                                    'データ有り
                                    strName = dttmp.Rows(0).Item("支払分類名")
                                End If
                                spdList.subSetText(prm_row, prm_col + 1, strName)
                                If prm_edit_value = 0 Then
                                    spdList.subSetValue(prm_row, prm_col, Nothing)
                                End If
                            End Using


                        ' Same pattern, against the supplier master; the supplier's short name
                        ' fills the column to the right.
                        Case (e_col_no.gyo_cd_hacchu)
                            'データ取得
                            strWhe = String.Format("業者コード = {0}", If(IsNothing(prm_edit_value), 0, prm_edit_value))
                            Using dttmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_gyousha, , strWhe)

                                If dttmp.Rows.Count > 0 Then
                                    'データ有り
                                    strName = dttmp.Rows(0).Item("業者略称")
                                End If
                                spdList.subSetText(prm_row, prm_col + 1, strName)
                                If prm_edit_value = 0 Then
                                    spdList.subSetValue(prm_row, prm_col, Nothing)
                                End If
                            End Using
                    End Select

                Case e_btn_no.Eiyouka
                    pri_edit_flg_eiyoka(prm_row) = "1"  '編集フラグセット
                    Dim intEiyouNo As Integer = 0
                    Dim intColNo_get As Integer = 0
                    ' Turns the edited column back into its nutrition number through pro_eiyoka,
                    ' whose entries follow column order from eiyoka_start. The target columns of
                    ' the derived values are found with fncGetEiyokaColNo.
                    intEiyouNo = pro_eiyoka(prm_col - e_col_no.eiyoka_start).no
                    Select Case intEiyouNo
                        Case e_eiyouka_no.cal
                            'kcal -> kJ
                            dmlMod = pro_clsCom.fncGetKj(CInt(prm_edit_value))

                            intColNo_get = fncGetEiyokaColNo(e_eiyouka_no.KJ)

                            spdList.subSetValue(prm_row, intColNo_get, dmlMod)

                        Case e_eiyouka_no.tanpaku_do
                            'たんぱく質の合計を設定
                            dmlMod = spdList.fncGetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.tanpaku_sho), True) + prm_edit_value

                            intColNo_get = fncGetEiyokaColNo(e_eiyouka_no.tanpaku_ttl)
                            spdList.subSetValue(prm_row, intColNo_get, dmlMod)

                        Case e_eiyouka_no.tanpaku_sho
                            dmlMod = spdList.fncGetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.tanpaku_do), True) + prm_edit_value

                            intColNo_get = fncGetEiyokaColNo(e_eiyouka_no.tanpaku_ttl)
                            spdList.subSetValue(prm_row, intColNo_get, dmlMod)

                        Case e_eiyouka_no.tanpaku_ttl
                            ' Editing the total directly resets both parts to 0. A later edit of
                            ' either part recomputes the total from the parts.
                            spdList.subSetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.tanpaku_sho), 0)
                            spdList.subSetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.tanpaku_do), 0)

                        Case e_eiyouka_no.sisi_do
                            ' Fat follows the same rules: total = plant + animal, and editing the
                            ' total resets both parts to 0.
                            dmlMod = spdList.fncGetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.sisi_sho), True) + prm_edit_value

                            intColNo_get = fncGetEiyokaColNo(e_eiyouka_no.sisi_ttl)
                            spdList.subSetValue(prm_row, intColNo_get, dmlMod)

                        Case e_eiyouka_no.sisi_sho
                            dmlMod = spdList.fncGetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.sisi_do), True) + prm_edit_value

                            intColNo_get = fncGetEiyokaColNo(e_eiyouka_no.sisi_ttl)
                            spdList.subSetValue(prm_row, intColNo_get, dmlMod)

                        Case e_eiyouka_no.sisi_ttl
                            spdList.subSetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.sisi_sho), 0)
                            spdList.subSetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.sisi_do), 0)

                        Case e_eiyouka_no.shoku_sui	'食物繊維
                            ' Fibre: total = insoluble + soluble, each recomputed when either part
                            ' is edited; editing the total resets both parts.
                            dmlMod = spdList.fncGetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.shoku_fu), True) + prm_edit_value
                            intColNo_get = fncGetEiyokaColNo(e_eiyouka_no.shoku_so)

                            spdList.subSetValue(prm_row, intColNo_get, dmlMod)

                        Case e_eiyouka_no.shoku_fu	'食物繊維
                            dmlMod = spdList.fncGetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.shoku_sui), True) + prm_edit_value
                            intColNo_get = fncGetEiyokaColNo(e_eiyouka_no.shoku_so)

                            spdList.subSetValue(prm_row, intColNo_get, dmlMod)

                        Case e_eiyouka_no.shoku_so	'食物繊維
                            spdList.subSetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.shoku_sui), 0)
                            spdList.subSetValue(prm_row, fncGetEiyokaColNo(e_eiyouka_no.shoku_fu), 0)

                    End Select
            End Select
            ' Ends cell editing after the derived cells have been written.
            spdList.subSetCellEditing(False, True)
        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Switches the grid between the food, nutrition and allergy views. Every column from 1 onward
    ''' is hidden, then only the columns that subOvrInitBefore recorded for the chosen view in
    ''' pro_BtnCol are shown; column 0 is not touched. The popup choice list is hidden first.
    ''' </summary>
    Private Sub uscTglBtn_evtToggleBtnClick(ByVal prm_Index As e_btn_no) Handles uscTglBtn.evtToggleBtnClick
        Dim clrBack As Color = Nothing

        Try
            Dim strBtnCol As srtBtnCol = pro_BtnCol(prm_Index)
            Dim int_EiyoukaCnt As Integer = 0

            Dim intColNo As Integer

            intColNo = Integer.Parse(e_col_no.eiyoka_start)

            spdSel.Visible = False

            spdList.subSetColVisible(1, spdList.Prp_ColCnt - 1, False)
            For ii As Integer = 0 To strBtnCol.intCnt - 1
                If prm_Index = e_btn_no.Eiyouka Then
                    spdList.subSetColVisible(strBtnCol.intColNo(ii), strBtnCol.intColNo(ii), True)
                    int_EiyoukaCnt = int_EiyoukaCnt + 1
                Else
                    spdList.subSetColVisible(strBtnCol.intColNo(ii), strBtnCol.intColNo(ii), True)
                End If
            Next
            '食品設定以外では5列目をロックする
            spdList.subSetLock(0, 5, spdList.Prp_RowCnt - 1, 5, (prm_Index <> e_btn_no.shn), clrBack, clrBack)

            Dim fncAllg As Boolean = False
            Dim fncSeiMsg As Boolean = False

            Select Case prm_Index
                Case e_btn_no.Eiyouka
                    fncSeiMsg = True
                Case e_btn_no.Alr
                    fncAllg = True
            End Select

            ' The allergy guide panel is visible only on the allergy view, and the message label
            ' only on the nutrition view.
            pnlAllergyGuide.Visible = fncAllg
            lblSeiMsg.Visible = fncSeiMsg

            ' Header row 0 is 87 high on the allergy view, where subOvrInitBefore writes the
            ' allergy item names, and 30 on the other views.
            spdList.subSetColHeadInf(0, 0, Nothing, clrBack, clrBack, 0, If(fncAllg, 87, 30))

            btnShnNameVisible.Visible = (prm_Index = e_btn_no.shn)

            ' Column 4 (the weekly-report name) follows the toggle button's text. While the text
            ' ends in 表示 (show), the column stays hidden; otherwise it is shown. Switching views
            ' therefore keeps the user's choice.
            If btnShnNameVisible.Visible Then
                If btnShnNameVisible.Text = "食品名(週報用) 表示" Then
                    spdList.subSetColVisible(4, 4, False)
                Else
                    spdList.subSetColVisible(4, 4, True)
                End If
            End If

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to a cell click per view. On the food view, a master name cell opens the master list
    ''' form, and a list-type cell opens the popup choice list beside it. The nutrition view does
    ''' nothing. On the allergy view, the clicked allergy cell's mark is cycled and the row is
    ''' flagged.
    ''' </summary>
    Private Sub spdList_evtCellClick(ByVal prm_row As Integer, ByVal prm_col As Integer, ByRef prm_cancel As Boolean) Handles spdList.evtCellClick
        Try

            Dim intSetCode As Integer           'マスターリスト表示用コード（列属性による）
            Dim strSetList() As String
            Dim strSetCode() As String
            Dim intListWidth As Integer

            Dim strData As String
            Dim strSet As String

            'リスト表示位置の保存
            pri_intPointCol = prm_col
            pri_intPointRow = prm_row

            ' A closed master form leaves pro_clsListSelMas as Nothing; resetting pri_intGmnNo
            ' then lets the same master kind open again.
            If IsNothing(pro_clsListSelMas) Then
                pri_intGmnNo = 0
            End If

            Select Case uscTglBtn.Prp_BtnSelectedIdx
                Case e_btn_no.shn

                    intSetCode = 0
                    strSetList = Nothing
                    strSetCode = Nothing
                    intListWidth = 100

                    Select Case prm_col
                        Case e_col_no.sanchi_nm
                            intSetCode = clsEnum.e_gmn_prt_no.m_sanchi_master
                        Case e_col_no.shnkosei_nm
                            intSetCode = clsEnum.e_gmn_prt_no.m_shnkosei_master
                        Case e_col_no.shiharai_nm
                            intSetCode = clsEnum.e_gmn_prt_no.m_shiharai_master
                        Case e_col_no.syuho_nm
                            'ロックされていない場合のみ
                            If Not spdList.fncGetCellLock(prm_row, e_col_no.syuho_cd) Then
                                intSetCode = clsEnum.e_gmn_prt_no.m_shuuhonmst_master
                            End If
                        Case e_col_no.gyo_nm_hacchu
                            intSetCode = clsEnum.e_gmn_prt_no.m_gyousha_master
                        Case e_col_no.sixshn
                            'リスト用のデータ作成
                            strSetList = strItems_sixshn
                            strSetCode = strItemData_sixshn
                            intListWidth = 160
                        Case e_col_no.hacchu_tani
                            'リスト用のデータ作成（単位1～4）
                            Dim strSetListTemp(3) As String
                            strSetListTemp(0) = spdList.fncGetText(prm_row, e_col_no.tani_start)
                            strSetListTemp(1) = spdList.fncGetText(prm_row, e_col_no.tani_start + 3)
                            strSetListTemp(2) = spdList.fncGetText(prm_row, e_col_no.tani_start + 6)
                            strSetListTemp(3) = spdList.fncGetText(prm_row, e_col_no.tani_start + 9)
                            strSetList = strSetListTemp
                            Dim strSetCodeTemp(3) As String
                            strSetCodeTemp(0) = 1
                            strSetCodeTemp(1) = 2
                            strSetCodeTemp(2) = 3
                            strSetCodeTemp(3) = 4
                            strSetCode = strSetCodeTemp

                        Case e_col_no.marume_keta
                            strSetList = strItems_Hachumaru1
                            strSetCode = strItemData_Hachumaru1
                        Case e_col_no.marume_houhou
                            strSetList = strItems_Hachumaru2
                            strSetCode = strItemData_Hachumaru2
                        Case e_col_no.hacchu_kbn
                            strSetList = strItems_HachuKbn
                            strSetCode = strItemData_HachuKbn
                        Case e_col_no.kazei
                            strSetList = strItems_KazeiKbn
                            strSetCode = strItemData_KazeiKbn
                        Case e_col_no.tax_rate_kbn
                            strSetList = strItems_TaxRateKbn
                            strSetCode = strItemData_TaxRateKbn
                            intListWidth = 50
                        Case e_col_no.nouhinbi
                            strSetList = strItems_NouhinShitei
                            strSetCode = strItemData_NouhinShitei

                    End Select

                    '別のリストが表示されている場合は閉じる
                    If pri_intGmnNo <> intSetCode Then
                        subCloseList()
                    End If

                    'リスト画面の呼び出し
                    If (intSetCode > 0 And Not pri_intGmnNo = intSetCode) Then
                        Call subCellClickList(prm_row, prm_col, intSetCode)
                    ElseIf (Not IsNothing(strSetList)) Then

                        pri_intPointCol = prm_col
                        pri_intPointRow = prm_row
                        subSetSelList(prm_row, prm_col, strSetList, strSetCode, intListWidth)

                    End If

                Case e_btn_no.Eiyouka
                Case e_btn_no.Alr

                    strSet = ""
                    ' On this view, clicks left of the allergy columns are ignored.
                    If prm_col < e_col_no.ary_start Then Exit Sub

                    strData = spdList.fncGetText(prm_row, prm_col)
                    'アレルギーあり表示
                    If strData = PRI_AL_MK_ALR Then
                        strSet = PRI_AL_MK_CONT
                        'コンタミ表示
                    ElseIf strData = PRI_AL_MK_CONT Then
                        strSet = PRI_AL_MK_NONE
                        'なし表示
                    ElseIf strData = PRI_AL_MK_NONE Then
                        strSet = PRI_AL_MK_ALR
                    End If
                    spdList.subSetText(prm_row, prm_col, strSet)
                    pro_blnEditFlg = True  '編集フラグセット
                    pri_edit_flg_arl(prm_row) = "1"  '編集フラグセット


            End Select

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Any right click first hides the popup choice list. On the food view, right-clicking one of
    ''' the five master name columns then clears both the code (the column to its left) and the
    ''' name, and flags the row.
    ''' </summary>
    Private Sub spdList_evtCellRightClick(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer) Handles spdList.evtCellRightClick
        Try
            '選択リストの表示のチェック
            If spdSel.Visible Then spdSel.Visible = False

            'トグルボタンの選択状態をチェック
            If uscTglBtn.Prp_BtnSelectedIdx <> e_btn_no.shn Then Exit Sub

            '名称列の右クリックでコードと名称をクリア
            Select Case prm_intCol
                Case e_col_no.syuho_nm,
                            e_col_no.shnkosei_nm,
                            e_col_no.sanchi_nm,
                            e_col_no.shiharai_nm,
                            e_col_no.gyo_nm_hacchu
                    spdList.subSetValue(prm_intRow, prm_intCol - 1, Nothing)
                    spdList.subSetText(prm_intRow, prm_intCol, "")

                    pri_edit_flg_shn(prm_intRow) = "1" '編集フラグをON
                    pro_blnEditFlg = True
            End Select

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Fills the search key handed to the food code picker: the group when one is entered, and the
    ''' code only when both the group and the code are above 0.
    ''' </summary>
    Private Sub uscShnCode_evtBtnClick(ByRef prmkey As srtPrmKey) Handles uscShnCode.evtBtnClick
        Try

            If Me.uscShnCode.Prp_uscGunValue > 0 Then

                prmkey.shnGun = Me.uscShnCode.Prp_uscGunValue
                If Me.uscShnCode.Prp_uscCodeValue > 0 Then
                    prmkey.shnCode = Me.uscShnCode.Prp_uscCodeValue

                End If
            End If

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    '''''''''''''''''''''''''
    'コールバック処理
    '''''''''''''''''''''''''
    Private Sub uscShnCode_evtSelected(ByVal prmkey As srtPrmKey) Handles uscShnCode.evtSelected

        Try
            ' The picker returns the group and code in select_inf(0) and select_inf(1). They are
            ' copied into the search controls before subOvrReadMain(True) is called.
            Me.uscShnCode.Prp_uscGunValue = CInt(prmkey.select_inf(0).ToString)
            Me.uscShnCode.Prp_uscCodeValue = CInt(prmkey.select_inf(1).ToString)

            Me.subOvrReadMain(True)

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Pasted values go through the same handler as manual edits, so names, derived nutrition
    ''' values and edit flags are all updated. Locked cells, such as composite-food fields or the
    ''' nutrition of composition-table foods, are skipped.
    ''' </summary>
    Protected Sub spdList_evtPasteChange(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByVal prm_edit_value As Object)  Handles spdList.evtPasteChange
        Try

            'ロックされていないセルのみ反映する
            If Not spdList.fncGetCellLock(prm_intRow, prm_intCol) Then
                spdList_evtEditModeOff(prm_intRow, prm_intCol, prm_edit_value)
            End If

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' When the grid validates, an open master form is closed and its state cleared. These are the
    ''' same steps as in subCloseList, except that the popup is not hidden.
    ''' </summary>
    Private Sub spdList_Validating(ByRef prm_cancel As Boolean) Handles spdList.evtValidating
        Try

            'リスト表示している場合は閉じる
            If (Not IsNothing(pro_clsListSelMas)) Then

                pro_clsListSelMas.Close()
                pro_clsListSelMas = Nothing
                pro_blnMasVisible = False

            End If

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Toggles column 4 and relabels the button with the action the next click will perform: 非表示
    ''' (hide) while the column is shown, 表示 (show) while it is hidden. uscTglBtn_evtToggleBtnClick
    ''' reads this text to learn the column's state.
    ''' </summary>
    Private Sub btnShnNameVisible_Click(sender As System.Object, e As System.EventArgs) Handles btnShnNameVisible.Click


        Try
            Dim bln_vis As Boolean
            bln_vis = Not spdList.fncGetColVisible(e_col_no.shn_nm_sh)
            spdList.subSetColVisible(e_col_no.shn_nm_sh, e_col_no.shn_nm_sh, bln_vis)
            btnShnNameVisible.Text = "食品名(週報用) " & If(bln_vis, "非表示", "表示")

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Dragging to another cell closes both the master form and the popup.
    ''' </summary>
    Private Sub spdList_evtMouseDrag(ByVal prm_intRow As Integer, ByVal prm_intCol As Integer, ByRef prm_intNewRow As Integer, ByRef prm_intNewCol As Integer) Handles spdList.evtMouseDrag
        Try

            'マウスでアクティブ行移動時にリストを閉じておく
            If (Not IsNothing(pro_clsListSelMas)) Then

                pro_clsListSelMas.Close()
                pro_clsListSelMas = Nothing
                pro_blnMasVisible = False

            End If

            '選択リストの表示のチェック
            If spdSel.Visible Then spdSel.Visible = False

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Scrolling hides only the popup choice list; the master form stays open because subCloseList
    ''' is called with False.
    ''' </summary>
    Private Sub spdList_evtTopChange(ByVal prm_intRow As Integer) Handles spdList.evtTopChange
        subCloseList(False)
    End Sub
    Private Sub spdList_evtLeftChange(ByVal prm_intCol As Integer) Handles spdList.evtLeftChange
        subCloseList(False)
    End Sub
    ''' <summary>
    ''' Any key release in the grid hides the popup choice list.
    ''' </summary>
    Private Sub spdList_evtKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs) Handles spdList.evtKeyUp
        spdSel.Visible = False
    End Sub

#Region " 親クラス　関数オーバーライド処理 "
    '''******************************************************************************************
    ''' <summary>
    ''' [概  要] コントロール初期化処理前処理
    ''' </summary>
    '''*********************************************************************************************
    Protected Overrides Sub subOvrInitBefore()
        ' Builds the whole grid once: the popup list, the fixed columns in e_col_no order, 50
        ' allergy columns, one column per nutrition master row, header spans, frozen and resizable
        ' columns, and each view's column list. It then selects the food view. clr is never
        ' assigned, so every color argument passes the default Color.
        Dim clr As Color

        Try

            ' Keeps the popup choice list in front of the grid it is placed over.
            spdSel.BringToFront()

            ' Tax rate choices: codes 1 and 2, with labels made from the system rates, truncated
            ' by Int and padded to three characters. Example: a rate of 8 gives "  8%", and 10
            ' gives " 10%".
            strItemData_TaxRateKbn = New String() {1, 2}
            strItems_TaxRateKbn = New String() {Int(pro_srtPrmkey.sys_inf.tax_rate(1)).ToString.PadLeft(3) & "%", Int(pro_srtPrmkey.sys_inf.tax_rate(2)).ToString.PadLeft(3) & "%"}

            'spdSelの初期化
            spdSel.subSetInit(clsEnum.e_spd_op_mode.row_single_row, False, 0, True, False, -1, -1, -1, 0, 20, False, False, False, clr, False, False, -1, True, False, True, True, False, 0, True, False, False, False, False)
            spdSel.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "", 100, True, True, clsShard.fncGetColor(clsEnum.e_color.tani_back_yti), clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            'spdListの初期化
            spdList.subSetInit(clsEnum.e_spd_op_mode.nomal, True, 0, True, False, -1, -1, -1, 2, 20, True, True, True, clr, False, True, 2, True, False, True, True, False, 0, True, False, False, False, False)

            'spdListのデータ初期化
            spdList.subSetListDataInit()

            '列幅
            spdList.subSetColHeadInf(0, 10, Nothing, clr, clr, 0, 30)
            spdList.subSetColHeadInf(1, 10, Nothing, clr, clr, 0, 20)

            Dim int_Row As Integer = 0
            Dim intArlCod As Integer = 0
            Dim intColNo As Integer = 0

            Dim decChkWidth As Decimal = 52    'チェックボックス列の幅
            ' Each column_add call appends one column, so the calls below must stay in e_col_no
            ' order: key 0, No 1, display code 2, composition code 3, names 4 to 8, and so on up
            ' to delivery day at 45.
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ｷｰ項目", 25, True, False, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 100, False, False, ImeMode.On)
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "No", 30, True, True, Color.AntiqueWhite, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 0, 999, 0, False, 1, "0")

            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品" & Environment.NewLine & "ｺｰﾄﾞ", 75, True, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "栄養価ｺｰﾄﾞ", 70, True, False, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 100, False, False, ImeMode.On)

            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品名(週報用)", 150, False, False, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "食品名", False, 0, False, clr, 36, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品名(呼び名)", 150, False, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 36, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品名(献立表)", 150, False, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 36, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "ひらがな", 150, False, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 36, False, False, ImeMode.On)

            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "規格", 150, False, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 36, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "管理ｺｰﾄﾞ", 80, False, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 8, False, False, ImeMode.Disable)


            spdList.subSetInfCheck(-1, -1, clsEnum.e_spd_inf_act.column_add, "お気に" & vbCrLf & "入り", decChkWidth, False, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 8, False, clr, False)

            '週報分類コード
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "週報分類" & vbTab & "ｺｰﾄﾞ", 30, False, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 0, 100, 0, False, 1, "")
            '週報分類名
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, vbTab & "名称", 110, True, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            '食品構成コード
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "食品構成" & vbTab & "ｺｰﾄﾞ", 30, False, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 0, 32, 0, False, 1, "")
            '食品構成名
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, vbTab & "名称", 110, True, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            '６つの基礎食品
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "６つの基礎食品", 165, True, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            '産地コード
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "産地" & vbTab & "ｺｰﾄﾞ", 30, False, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 0, 100, 0, False, 1, "")
            '産地名
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, vbTab & "略称", 55, True, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            '支払分類コード
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "支払分類" & vbTab & "ｺｰﾄﾞ", 30, False, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 0, 100, 0, False, 1, "")
            '支払分類
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, vbTab & "名称", 85, True, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "戻し率（倍）", 55, False, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 1, 99.9, 1.0, False, 1, "1.0")
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "廃棄率（％）", 55, False, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 0, 100, 0, False, 1, "0")

            spdList.subSetInfCheck(-1, -1, clsEnum.e_spd_inf_act.column_add, "穀類", decChkWidth, False, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, False)
            spdList.subSetInfCheck(-1, -1, clsEnum.e_spd_inf_act.column_add, "保存食", decChkWidth, False, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, False)
            spdList.subSetInfCheck(-1, -1, clsEnum.e_spd_inf_act.column_add, "小麦粉" & vbCrLf & "ﾌﾗｸﾞ", decChkWidth, False, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, False)

            '単位設定1～4
            For int_Row = 1 To 4
                ' Four unit groups of three columns each, starting at tani_start (25): unit name,
                ' conversion in grams, price. The fifth argument is True only for the first
                ' group's unit and conversion columns.
                spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "単位設定" & int_Row.ToString & vbTab & "単", 25, (int_Row = 1), True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 2, False, False, ImeMode.On)
                spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, vbTab & "換算(g)", 89, (int_Row = 1), True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 3, 999999.999, 0, False, 1, "1.0")
                spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, vbTab & "単価(円)", 80, False, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 2, 999999.99, 0, False, 1, "0")
            Next

            '発注業者ｺｰﾄﾞ
            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, "発注業者" & vbTab & "ｺｰﾄﾞ", 30, False, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, clr, 0, 200, 0, False, 1, "")
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, vbTab & "業者略称", 100, True, True, clr, clsEnum.e_alm_hzn.left, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 10, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "発注" & Environment.NewLine & "単位", 40, True, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "発注まるめ" & vbTab & "小数桁", 85, True, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, vbTab & "処理方法", 85, True, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "発注区分", 75, True, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "課税区分", 75, True, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "消費税率", 75, True, True, clr, clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "納品日" & Environment.NewLine & "指定", 75, True, True, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 0, "", False, 0, False, Color.Black, 100, False, False, ImeMode.On)

            'ヘッダー結合用の設定
            spdList.subSetColHeadInf(1, 11, Nothing, clr, clr, 9)
            spdList.subSetColHeadInf(1, 13, Nothing, clr, clr, 9)
            spdList.subSetColHeadInf(1, 16, Nothing, clr, clr, 9)
            spdList.subSetColHeadInf(1, 18, Nothing, clr, clr, 9)
            spdList.subSetColHeadInf(1, 37, Nothing, clr, clr, 9)

            'アレルギー列を追加
            For int_Row = 1 To 50
                ' Exactly 50 allergy columns (46 to 95) are added, however many rows the allergy
                ' master holds, so the nutrition columns start at 96 as eiyoka_start expects. The
                ' headers first read AR1, AR2 and so on; the loop below writes item names into
                ' header row 0 of the columns in use.
                spdList.subSetInfText(-1, -1, clsEnum.e_spd_inf_act.column_add, "AR" & int_Row.ToString, 25, True, False, clr, clsEnum.e_alm_hzn.center, clsEnum.e_alm_vcl.center, 10, int_Row.ToString(), False, 0, False, Color.Black, 100, False, False, ImeMode.On)
            Next

            Using dttmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_arlkmk)

                ' Allergy items get columns in master row order: row i gets column 46 + i.
                ' pri_intArlCode grows by one slot per row through ReDim Preserve. Item codes must
                ' lie in 0 to 50 to fit pri_intArlCol.
                pri_intArlCode = Nothing
                intArlCod = 0
                'アレルギー項目コードと列番号の対応を作成
                For int_Row = 0 To dttmp.Rows.Count - 1
                    ReDim Preserve pri_intArlCode(int_Row)
                    intArlCod = dttmp.Rows(int_Row)("アレルギー項目コード")
                    pri_intArlCode(int_Row) = intArlCod
                    pri_intArlCol(intArlCod) = e_col_no.ary_start + int_Row
                    spdList.subSetColHeadInf(0, e_col_no.ary_start + int_Row, dttmp.Rows(int_Row)("アレルギー項目名"), clr, clr)
                Next
            End Using


            '栄養価列作成関数を呼ぶ
            fncAddColEiyoka(False)

            '結合
            spdList.subAddColumnSpanCell(0, 11, 1, 2)
            spdList.subAddColumnSpanCell(0, 13, 1, 2)
            spdList.subAddColumnSpanCell(0, 18, 1, 2)
            For int_Row = 0 To 3
                spdList.subAddColumnSpanCell(0, e_col_no.tani_start + int_Row * 3, 1, 3)
            Next
            spdList.subAddColumnSpanCell(0, 37, 1, 2)
            spdList.subAddColumnSpanCell(0, 40, 1, 2)
            spdList.subAddColumnSpanCell(0, 16, 1, 2)

            'フリーズ列数設定
            spdList.subSetFrozonCol(e_col_no.yobina_kanji)
            'リサイズ可能列設定
            spdList.subSetColResizeble(e_col_no.shn_nm_sh, True)
            spdList.subSetColResizeble(e_col_no.yobina_kanji, True)
            spdList.subSetColResizeble(e_col_no.shn_nm, True)
            spdList.subSetColResizeble(e_col_no.yobina_kana, True)
            spdList.subSetColResizeble(e_col_no.kikaku, True)

            'トグルボタン毎の表示列を設定
            For ii As Integer = 0 To spdList.Prp_ColCnt - 1
                intColNo = ii
                Select Case intColNo
                    Case e_col_no.no, e_col_no.disp_shn_cd, e_col_no.yobina_kanji
                        '全ての設定で表示する列
                        For jj As Integer = 0 To 2
                            subSetBtnCol(jj, intColNo)
                        Next

                    Case e_col_no.shn_nm_sh, e_col_no.shn_nm To e_col_no.nouhinbi
                        '食品設定の列
                        subSetBtnCol(e_btn_no.shn, intColNo)

                    ' With no allergy rows the range is 46 to 45, which matches nothing.
                    Case e_col_no.ary_start To e_col_no.ary_start + If(IsNothing(pri_intArlCode), 0, pri_intArlCode.Length) - 1
                        'アレルギー設定の列
                        subSetBtnCol(e_btn_no.Alr, intColNo)

                    Case e_col_no.eiyoka_start To spdList.Prp_ColCnt - 1
                        '栄養価設定の列
                        subSetBtnCol(e_btn_no.Eiyouka, intColNo)

                End Select
            Next

            Me.uscShnCode.subSetInit(pro_srtPrmkey)

            ' subOvrSelect selects the food view, which shows its columns, and clears the rows.
            Call subOvrSelect()

            ' Column 4 starts hidden, and the button text records that state for later toggles.
            btnShnNameVisible.Text = "食品名(週報用) 表示"
            spdList.subSetColVisible(e_col_no.shn_nm_sh, e_col_no.shn_nm_sh, False)

        Catch ex As ThrowException
            ' Override methods add their own class and method to the exception's path and rethrow,
            ' leaving the message display to the caller.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            ' subSetExecFlg(False) runs even when initialisation throws.
            spdList.subSetExecFlg(False)
        End Try
    End Sub

    Protected Overrides Sub subOvrSetGmnPtn(ByVal prm_gmn_ptn As clsEnum.e_gmn_ptn)
        Try
            ' Pattern serch enables the search group and the read button, and disables editing,
            ' saving, selection, the view toggle and the name-column button. Any other pattern
            ' does the reverse.
            Dim fncChk As Boolean = (prm_gmn_ptn = clsEnum.e_gmn_ptn.serch)

            grpSerch.Enabled = fncChk
            btnRead.Enabled = fncChk

            pnlEdit.Enabled = Not fncChk
            btnUpdate.Enabled = Not fncChk
            btnSelect.Enabled = Not fncChk

            uscTglBtn.Enabled = Not fncChk

            btnShnNameVisible.Enabled = Not fncChk

            subMenuEnableSet(pro_menu_id.f_save, Not fncChk)
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub


    ''' <summary>
    ''' [概  要] 読込チェック処理 (オーバーライド必須)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrReadErrChk() As Boolean
        Try

            Dim whe As String

            '食品群未入力チェック
            If Me.uscShnCode.Prp_uscGunValue = 0 Then
                Call fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", , , , "食品群")
                Me.uscShnCode.Focus()
                Return False
            End If
            '食品マスタ存在チェック
            whe = "M_食品.食品群=" & Me.uscShnCode.Prp_uscGunValue
            If Me.uscShnCode.Prp_uscCodeValue <> 0 Then

                whe = whe & " AND M_食品.食品コード=" & Me.uscShnCode.Prp_uscCodeValue

            End If

            Using dttmp As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst1, , whe)

                If dttmp.Rows.Count = 0 Then
                    Call fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_strGmnNm)
                    Return False
                End If

            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' [概  要] 読込処理 (オーバーライド必須)
    ''' [引  数] なし
    ''' [戻 り 値] なし
    ''' [注  意] 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrRead()


        Dim intGun As Integer
        Dim intCd As Integer

        Try

            intGun = Me.uscShnCode.Prp_uscGunValue
            intCd = uscShnCode.Prp_uscCodeValue

            ' spdList's exec flag is on for the whole load and is cleared in Finally.
            spdList.subSetExecFlg(True)

            Call subDispData(intGun, intCd)

            ' The grid can be reached with the Tab key only when rows were loaded; if there are
            ' rows, focus goes to the first row's food code cell.
            spdList.TabStop = (spdList.Prp_RowCnt > 0)

            If spdList.Prp_RowCnt > 0 Then
                spdList.subSetActiveCell(0, e_col_no.disp_shn_cd, clsEnum.e_focus_set.fcs_none)
                spdList.Focus()
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            spdList.subSetExecFlg(False)
        End Try
    End Sub
    ''' <summary>
    ''' [概  要] 選択処理 (オーバーライド必須)
    ''' [引  数] なし
    ''' [戻 り 値] なし
    ''' [注  意] 
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrSelect()


        Try

            'トグルボタンは「食品設定」を選択
            uscTglBtn.Prp_BtnSelectedIdx = e_btn_no.shn

            ' The handler is called directly to apply the food view's column layout after its
            ' button has been selected.
            Call uscTglBtn_evtToggleBtnClick(e_btn_no.shn)

            '一覧初期化
            spdList.subSetListDataInit()

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            spdList.subSetExecFlg(False)
        End Try
    End Sub
    ''' <summary>
    ''' [概  要] 更新チェック処理 (オーバーライド必須)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrUpdErrChk() As Boolean

        ' Checks only rows flagged in the food area; a row flagged only for nutrition or allergy
        ' is not checked here. Returns True when every flagged row passes; the failure paths
        ' return False early.
        Dim erFlg As Boolean = True


        Try
            ' Any open master form or popup is closed before checking.
            Call subCloseList()

            With spdList

                For ic As Integer = 0 To pri_edit_flg_shn.Length - 1
                    If pri_edit_flg_shn(ic) = "1" Then

                        ' The three food names are required. At the first missing one, the food
                        ' view is selected, a message names the field and the cell gets focus. The
                        ' weekly-report name column starts hidden, so for that name the column is
                        ' also shown and the button text is set to match.
                        If .fncGetText(ic, e_col_no.shn_nm_sh).Length = 0 Then
                            uscTglBtn.Prp_BtnSelectedIdx = e_btn_no.shn
                            Call uscTglBtn_evtToggleBtnClick(e_btn_no.shn)
                            fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", , , , "食品名(週報用)")
                            spdList.subSetColVisible(e_col_no.shn_nm_sh, e_col_no.shn_nm_sh, True)
                            btnShnNameVisible.Text = "食品名(週報用) 非表示"
                            spdList.subSetActiveCell(ic, e_col_no.shn_nm_sh, clsEnum.e_focus_set.fcs_next)
                            Return False
                        End If

                        If .fncGetText(ic, e_col_no.yobina_kanji).Length = 0 Then
                            uscTglBtn.Prp_BtnSelectedIdx = e_btn_no.shn
                            Call uscTglBtn_evtToggleBtnClick(e_btn_no.shn)
                            fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", , , , "食品名(呼び名)")
                            spdList.subSetActiveCell(ic, e_col_no.yobina_kanji, clsEnum.e_focus_set.fcs_next)
                            Return False
                        End If

                        If .fncGetText(ic, e_col_no.shn_nm).Length = 0 Then
                            uscTglBtn.Prp_BtnSelectedIdx = e_btn_no.shn
                            Call uscTglBtn_evtToggleBtnClick(e_btn_no.shn)
                            fncShowMessage(clsEnum.e_msg_no.w_no_set, pro_strGmnNm, "", , , , "食品名(献立表)")
                            spdList.subSetActiveCell(ic, e_col_no.shn_nm, clsEnum.e_focus_set.fcs_next)
                            Return False
                        End If


                        '換算が0の場合は1を設定
                        For iI = 0 To 3

                            If spdList.fncGetValue(ic, (e_col_no.tani_start + 1) + iI * 3, True) = 0 Then
                                .subSetValue(ic, (e_col_no.tani_start + 1) + iI * 3, 1.0)

                            End If

                        Next

                    End If


                Next
            End With

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

        Return erFlg

    End Function

    ''' <summary>
    ''' [概  要] 更新処理 (オーバーライド必須)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrUpdate()

        ' Turns the per-row edit flags into one batch of SQL statements in updTbl and runs them
        ' with a single fncDbExec call. When no row is flagged, nothing runs and the grid is not
        ' reloaded. For each row the order is: nutrition (delete the composition row, then insert
        ' a new one or point at the parent's composition), then the food fields, then allergy rows
        ' (delete all, insert the marked ones). After execution subDispData reloads, which also
        ' clears every edit flag.
        Dim blnEiyoIns As Boolean           '栄養価追加フラグ
        Dim intBule As Integer              'アレルギー区分
        Dim intArllopto As Integer          '更新SQLの件数カウンタ
        Dim intCol As Integer               'カウンタ
        Dim intRowCnt As Integer
        Dim pcBuler As System.Text.StringBuilder

        Dim strUpdTime As String         '更新時刻
        Dim strGun As String            '食品群
        Dim strCd As String             '食品コード
        Dim strEda As String            '食品枝番
        Dim strSeibunGun As String      '食品成分群
        Dim strSeibunCd As String       '食品成分コード
        Dim strSeibunEda As String      '食品成分枝番
        Dim strGunWk As String
        Dim strCdWk As String
        Dim strEdaWk As String
        Dim strKomokuCod As String      'アレルギー項目コード
        Dim strMark As String
        Dim strShnSel As String         '食品キー(SELECT用)
        Dim strSeibunWhe As String      '成分表whe
        Dim strShnWhe As String         '食品whe
        Dim strShnwk As String
        Dim strKey As String
        Dim strShn As String
        Dim strSet As String
        Dim strQuery_btu As String
        Dim strEiyouTitle As String
        Dim strEiyoComp As String
        Dim strEiyoCompOya As String
        Dim ary() As String
        Dim updTbl() As String


        Try
            ' Format strings for the food key. strShnSel builds the leading SELECT columns of an
            ' INSERT; strShnWhe and strSeibunWhe build the WHERE clause for a food row and for a
            ' composition row.
            strShnSel = "{0} [食品群], {1} [食品コード], '{2}' [食品枝番]"
            strShnWhe = "WHERE 食品群={0} AND 食品コード={1} AND 食品枝番='{2}'"
            strSeibunWhe = "WHERE 食品成分群={0} AND 食品成分コード={1} AND 食品成分枝番='{2}'"

            strShn = ""
            strShnwk = ""
            strKey = ""
            pcBuler = New System.Text.StringBuilder()
            updTbl = Nothing
            ' Index of the last statement in updTbl. It starts at -1, so the first ReDim Preserve
            ' creates one slot. Every statement in the batch is stamped with the same update time.
            intArllopto = -1
            strUpdTime = pro_clsDb.fncGetUpdTime

            strGun = ""
            strCd = ""
            strEda = ""
            intBule = 0
            strQuery_btu = ""
            strSeibunGun = ""
            strSeibunCd = ""
            strSeibunEda = ""
            strGunWk = ""
            strCdWk = ""
            strEdaWk = ""
            ary = Nothing
            strEiyoComp = ""
            strEiyoCompOya = ""
            strSet = ""
            strEiyouTitle = ""
            strKomokuCod = ""

            With spdList

                For intRow As Integer = 0 To pri_edit_flg_shn.Length - 1

                    ' Column 0 holds the key "group-code-branch", for example "3-12-_" for group
                    ' 3, code 12 and no branch; column 3 holds the composition key in the same
                    ' form. The keys are parsed for every row, flagged or not.
                    strGun = .fncGetText(intRow, 0, True).Split("-")(0)
                    strCd = .fncGetText(intRow, 0, True).Split("-")(1).Trim
                    strEda = .fncGetText(intRow, 0, True).Split("-")(2)

                    '食品キー
                    strShn = String.Format(strShnSel, strGun, strCd, strEda)
                    strShnwk = String.Format(strShnWhe, strGun, strCd, strEda)

                    strSeibunGun = .fncGetText(intRow, 3, True).Split("-")(0)
                    strSeibunCd = .fncGetText(intRow, 3, True).Split("-")(1).Trim
                    strSeibunEda = .fncGetText(intRow, 3, True).Split("-")(2)
                    '成分表キー
                    strKey = String.Format(strSeibunWhe, strSeibunGun, strSeibunCd, strEda)

                    ' A nutrition edit replaces the composition row. The old row is deleted first,
                    ' and a new one is inserted unless the branch turns out to share its parent's
                    ' values.
                    If pri_edit_flg_eiyoka(intRow) = "1" Then

                        blnEiyoIns = True
                        intArllopto = intArllopto + 1
                        ReDim Preserve updTbl(intArllopto)
                        updTbl(intArllopto) = "DELETE FROM M_食品成分 " & strKey

                        ' The new composition row takes the weekly-report food name as its 食品名.
                        strSet = spdList.fncGetText(intRow, e_col_no.shn_nm_sh, True)

                        ' For a branch item (branch other than "_"), the composition branch
                        ' becomes the item's own branch, and the rows above are searched for its
                        ' parent: same group and code, branch "_", and a locked first nutrition
                        ' column, which subDispData sets for composition-table foods. Only the
                        ' nearest such row is compared. When all nutrition texts match, the item
                        ' points at the parent's composition (branch "_") and no row is inserted.
                        If Not strEda = "_" Then
                            strSeibunEda = strEda

                            '枝番なしの食品と栄養価が同じ場合はその成分を参照する
                            For intRowCnt = intRow - 1 To 0 Step -1

                                strGunWk = .fncGetText(intRowCnt, 0, True).Split("-")(0)
                                strCdWk = .fncGetText(intRowCnt, 0, True).Split("-")(1).Trim
                                strEdaWk = .fncGetText(intRowCnt, 0, True).Split("-")(2)

                                If (strGunWk = strGun) AndAlso (strCdWk = strCd) AndAlso (strEdaWk = "_") AndAlso spdList.fncGetCellLock(intRowCnt, e_col_no.eiyoka_start) Then
                                    strSeibunGun = strGun
                                    strSeibunCd = strCd
                                    strEiyoComp = fncGetListEiyokaComp(intRow)
                                    strEiyoCompOya = fncGetListEiyokaComp(intRowCnt)
                                    If (strEiyoComp = strEiyoCompOya) Then
                                        strSeibunEda = "_"
                                        blnEiyoIns = False

                                    End If
                                    Exit For
                                End If
                            Next
                        End If

                        If blnEiyoIns = True Then

                            strEiyouTitle = ""
                            ary = fncGetListEiyoka(intRow)
                            ' Builds the nutrition value list as ",v1,v2,…", starting from ary(1),
                            ' so ary(0) is not written.
                            For intCol = 1 To ary.Length - 1
                                strEiyouTitle = strEiyouTitle & "," & ary(intCol)
                            Next

                            ' Pads the list with ",0" so the total count equals
                            ' pub_MaxEiyokaColCnt. Example: with 60 entries in ary and a maximum
                            ' of 100, 59 values plus 41 zeros make 100.
                            For intCol = 0 To clsShard.pub_MaxEiyokaColCnt - ary.Length
                                strEiyouTitle = strEiyouTitle & ",0"
                            Next
                            strShn = String.Format(strShnSel, strSeibunGun, strSeibunCd, strSeibunEda)


                            ' INSERT … SELECT without a FROM clause is positional: the values
                            ' follow the composition table's column order (food key, name,
                            ' subclass 0, nutrition values, user, time), so their order and count
                            ' must match the table.
                            intArllopto = intArllopto + 1
                            ReDim Preserve updTbl(intArllopto)
                            pcBuler.Length = 0
                            pcBuler.Clear()
                            pcBuler.Append("INSERT INTO M_食品成分 ")
                            pcBuler.Append("SELECT {0} ")
                            pcBuler.Append(", '{1}' [食品名] ")
                            pcBuler.Append(", 0     [小分類コード] ")
                            pcBuler.Append("{2}")        '栄養価
                            pcBuler.Append(", '{3}', '{4}'")

                            updTbl(intArllopto) = String.Format(pcBuler.ToString(), strShn, pro_clsDb.fncStzSql(strSet), strEiyouTitle, pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strUpdTime)
                        End If

                        ' When the food fields were not edited, only the composition key on M_食品
                        ' is updated; otherwise the full food UPDATE below sets the key together
                        ' with everything else.
                        If Not pri_edit_flg_shn(intRow) = "1" Then

                            '食品の成分表キーのみ更新
                            intArllopto = intArllopto + 1
                            ReDim Preserve updTbl(intArllopto)
                            pcBuler.Length = 0
                            pcBuler.Clear()
                            pcBuler.Append("UPDATE M_食品 ")
                            pcBuler.Append("SET 食品成分群={0}, 食品成分コード={1}, 食品成分枝番='{2}' ")
                            pcBuler.Append(",更新ユーザー名='{3}',更新日付= '{4}'")
                            pcBuler.Append(strShnwk)
                            updTbl(intArllopto) = String.Format(pcBuler.ToString(), strSeibunGun, strSeibunCd, strSeibunEda, pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strUpdTime)

                        End If

                    End If

                    ' strShn is reset to the food's own key for the allergy inserts, because the
                    ' nutrition block may have reformatted it with the composition key.
                    strShn = String.Format(strShnSel, strGun, strCd, strEda)

                    If pri_edit_flg_shn(intRow) = "1" Then

                        '単位１～単位４、換算１～換算４、単価１～単価４
                        strQuery_btu = String.Format(",単位1='{0}',単位2='{1}',単位3='{2}',単位4='{3}'", pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.tani_start)), pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.tani_start + 3)), pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.tani_start + 6)), pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.tani_start + 9)))
                        strQuery_btu &= String.Format(",換算1={0},換算2={1},換算3={2},換算4={3}", .fncGetValue(intRow, e_col_no.tani_start + 1, True), .fncGetValue(intRow, e_col_no.tani_start + 4, True), .fncGetValue(intRow, e_col_no.tani_start + 7, True), .fncGetValue(intRow, e_col_no.tani_start + 10, True))
                        strQuery_btu &= String.Format(",単価1={0},単価2={1},単価3={2},単価4={3}", .fncGetValue(intRow, e_col_no.tani_start + 2, True), .fncGetValue(intRow, e_col_no.tani_start + 5, True), .fncGetValue(intRow, e_col_no.tani_start + 8, True), .fncGetValue(intRow, e_col_no.tani_start + 11, True))

                        ' The full food UPDATE writes the composition key, names, class codes,
                        ' unit data, order settings, flags and rates from the row. Text values
                        ' pass through fncStzSql, check boxes through fncGetCheck, and the waste
                        ' and return rates through fncGetValue.
                        intArllopto = intArllopto + 1
                        ReDim Preserve updTbl(intArllopto)
                        pcBuler.Length = 0
                        pcBuler.Clear()
                        pcBuler.Append("UPDATE M_食品 ")
                        pcBuler.Append("SET 食品成分群={0}, 食品成分コード={1}, 食品成分枝番='{2}' ")
                        pcBuler.Append(",週報用食品名='{3}', 献立表用食品名='{4}',呼び名= '{5}',ひらがな= '{6}'")

                        pcBuler.Append(",規格='{7}',管理コード= '{8}'")


                        pcBuler.Append(",週報分類コード={9},食品構成コード={10},支払分類コード={11},[6つの基礎食品]={12},産地コード={13}")
                        pcBuler.Append("{14}")  '単位,換算,単価
                        pcBuler.Append(",発注業者コード={15},発注単位={16},発注まるめ={17},発注まるめ桁={18}")
                        pcBuler.Append(",発注区分={19},課税区分={20},消費税率区分={21},納品日指定={22}")
                        pcBuler.Append(",小麦粉フラグ={23},穀類フラグ={24},保存食日誌フラグ={25},お気に入りフラグ={26}")
                        pcBuler.Append(",廃棄率={27},戻し率={28}")

                        pcBuler.Append(",更新ユーザー名='{29}',更新日付= '{30}'")
                        pcBuler.Append(strShnwk)
                        ' Placeholders {12} and {16} to {22} take the list code kept in each
                        ' cell's tag, not the displayed label. Empty code cells (not set) are written as 0.
                        updTbl(intArllopto) = String.Format(pcBuler.ToString(), strSeibunGun, strSeibunCd, strSeibunEda _
                    , pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.shn_nm_sh)), _
                    pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.shn_nm)), pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.yobina_kanji)), pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.yobina_kana)) _
                    , pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.kikaku)), pro_clsDb.fncStzSql(.fncGetText(intRow, e_col_no.kanri)), Val(.fncGetValue(intRow, e_col_no.syuho_cd, True)) _
                    , Val(.fncGetValue(intRow, e_col_no.shnkosei_cd, True)), Val(.fncGetValue(intRow, e_col_no.shiharai_cd, True)), CInt(.fncGetTag(intRow, e_col_no.sixshn)), Val(.fncGetValue(intRow, e_col_no.sanchi_cd, True)) _
                    , strQuery_btu _
                    , Val(.fncGetValue(intRow, e_col_no.gyo_cd_hacchu, True)), CInt(.fncGetTag(intRow, e_col_no.hacchu_tani)), CInt(.fncGetTag(intRow, e_col_no.marume_houhou)), CInt(.fncGetTag(intRow, e_col_no.marume_keta)) _
                    , CInt(.fncGetTag(intRow, e_col_no.hacchu_kbn)), CInt(.fncGetTag(intRow, e_col_no.kazei)), CInt(.fncGetTag(intRow, e_col_no.tax_rate_kbn)), CInt(.fncGetTag(intRow, e_col_no.nouhinbi)) _
                    , .fncGetCheck(intRow, e_col_no.komugi), .fncGetCheck(intRow, e_col_no.kokurui), .fncGetCheck(intRow, e_col_no.hozon_nisshi) _
                    , .fncGetCheck(intRow, e_col_no.okiniiri), .fncGetValue(intRow, e_col_no.haiki, True), .fncGetValue(intRow, e_col_no.modoshi, True) _
                    , pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strUpdTime)


                    End If

                    ' Allergy marks are rewritten in full: every row for the food is deleted, then
                    ' one row is inserted per marked column, with 区分 1 for ○ and 2 for △. Example:
                    ' △ in column 47 inserts pri_intArlCode(1) with 区分 2. Unmarked columns insert
                    ' nothing.
                    If pri_edit_flg_arl(intRow) = "1" Then


                        intArllopto = intArllopto + 1
                        ReDim Preserve updTbl(intArllopto)
                        updTbl(intArllopto) = "DELETE FROM M_アレルギー食品 " & strShnwk
                        For intCol = e_col_no.ary_start To e_col_no.eiyoka_start - 1

                            strMark = .fncGetText(intRow, intCol, True)
                            Select Case strMark
                                Case "○"
                                    intBule = 1
                                Case "△"
                                    intBule = 2
                                Case Else
                                    intBule = 0
                            End Select

                            If intBule > 0 Then
                                strKomokuCod = pri_intArlCode(intCol - e_col_no.ary_start)
                                intArllopto = intArllopto + 1
                                ReDim Preserve updTbl(intArllopto)
                                pcBuler.Length = 0
                                pcBuler.Clear()
                                pcBuler.Append("INSERT INTO  M_アレルギー食品 ")
                                pcBuler.Append("SELECT {0} ")
                                pcBuler.Append(", {1} [アレルギー項目コード] ")
                                pcBuler.Append(", {2} [アレルギー区分] ")
                                pcBuler.Append(", '{3}', '{4}'")

                                updTbl(intArllopto) = String.Format(pcBuler.ToString(), strShn, strKomokuCod, intBule, pro_clsDb.fncStzSql(pro_srtPrmkey.user_nm), strUpdTime)
                            End If
                        Next
                    End If

                Next
            End With

            '更新SQL実行
            If Not IsNothing(updTbl) Then
                ' All statements run in one fncDbExec call, and the grid then reloads from the
                ' database.
                pro_clsDb.fncDbExec(updTbl)

                '更新後再表示
                subDispData(uscShnCode.Prp_uscGunValue, uscShnCode.Prp_uscCodeValue)
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' [概  要] その他メニュー選択処理
    ''' [引  数] strMenuId : メニューID
    ''' [戻 り 値] なし
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrMenuOther(ByVal strMenuId As String)


        ' Does nothing for any menu id; only the error path is present.
        Try

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
#End Region

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'データ表示
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' [概  要] 食品マスタからデータを取り込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subDispData(ByVal intGun As Integer, ByVal intCode As Integer)

        ' Reloads the grid from the food master. It builds the nutrition select list, then fills
        ' one grid row per food with codes, names, list labels and tags, allergy marks and
        ' nutrition values, applies row locks, and finally resets the three edit flag arrays to
        ' one empty slot per row.
        Dim str_SQL_key As String
        Dim intRefColNo As Integer = 0
        Dim strSet As String = ""
        Dim pcSeibunEiyou As String = ""
        Dim strSeibunWhe As String
        Dim strSeibunKomoku As String

        Dim int_eiyouka_No As Integer
        Dim clr_len As Color

        '栄養価列の取得項目を作成
        Using dtSeibun As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, , "栄養価番号>0")
            ' Adds one SELECT term per nutrition number above 0, reading NULL as 0. Example:
            ' number 5 adds ", CASE WHEN 栄養価5 IS NULL THEN 0 ELSE 栄養価5 END [栄養価5] ".
            For idx_1 = 0 To dtSeibun.Rows.Count - 1
                pcSeibunEiyou = pcSeibunEiyou & String.Format(", CASE WHEN 栄養価{0} IS NULL THEN 0 ELSE 栄養価{0} END [栄養価{0}] ", dtSeibun.Rows(idx_1).Item("栄養価番号"))
            Next
        End Using

        '食品群と食品コードのみで検索するため枝番の検索条件は追加しない
        str_SQL_key = "M_食品.食品群=" & Me.uscShnCode.Prp_uscGunValue & " "

        ' The filter reads the group and code from uscShnCode; intCode only decides whether the
        ' code condition is added. With 0, the whole group is loaded, every branch included.
        If Not intCode = 0 Then
            str_SQL_key = str_SQL_key & "AND M_食品.食品コード=" & Me.uscShnCode.Prp_uscCodeValue

        End If

        strSeibunWhe = "食品群={0} AND 食品コード={1} AND 食品枝番='{2}'"

        intRefColNo = 0
        strSet = ""
        Using dtShn As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst1, pcSeibunEiyou, str_SQL_key)

            ' The grid is sized to the row count before filling. Row order follows the query
            ' result, and subOvrUpdate searches upward from a branch row for its parent in that
            ' order.
            spdList.subSetListDataInit(dtShn.Rows.Count)
            For intRow = 0 To dtShn.Rows.Count - 1

                Dim sRow = dtShn.Rows(intRow)

                'キー設定
                spdList.subSetText(intRow, e_col_no.key, String.Format("{0}-{1}-{2}", sRow("食品群"), sRow("食品コード"), sRow("食品枝番")))

                spdList.subSetText(intRow, e_col_no.no, intRow + 1)

                '食品コード設定
                If sRow("食品枝番") = "_" Then
                    spdList.subSetText(intRow, e_col_no.disp_shn_cd, _
                                  String.Format("{0}-{1}  ", sRow("食品群").ToString.PadLeft(3), _
                                                             sRow("食品コード").ToString.PadLeft(3)))
                Else
                    spdList.subSetText(intRow, e_col_no.disp_shn_cd, _
                                    String.Format("{0}-{1}-{2}", sRow("食品群").ToString.PadLeft(3), _
                                                           sRow("食品コード").ToString.PadLeft(3), _
                                                           sRow("食品枝番")))
                End If
                '成分表コード設定
                strSeibunKomoku = String.Format("{0}-{1}-{2}", sRow("食品成分群"), sRow("食品成分コード"), sRow("食品成分枝番"))
                spdList.subSetText(intRow, e_col_no.seibun_cd, strSeibunKomoku)

                '食品名設定
                spdList.subSetText(intRow, e_col_no.shn_nm_sh, sRow("週報用食品名"))
                spdList.subSetText(intRow, e_col_no.shn_nm, sRow("献立表用食品名"))
                spdList.subSetText(intRow, e_col_no.yobina_kanji, sRow("呼び名"))
                spdList.subSetText(intRow, e_col_no.yobina_kana, sRow("ひらがな"))
                spdList.subSetText(intRow, e_col_no.kikaku, sRow("規格"))

                spdList.subSetText(intRow, e_col_no.kanri, sRow("管理コード"))

                ' A code of 0 leaves both the code cell and the name cell empty, which matches the
                ' "0 = none" rule in the edit handler.
                If sRow("週報分類コード") > 0 Then
                    spdList.subSetValue(intRow, e_col_no.syuho_cd, sRow("週報分類コード"))
                    spdList.subSetText(intRow, e_col_no.syuho_nm, sRow("週報分類名"))
                End If

                If sRow("食品構成コード") > 0 Then
                    spdList.subSetValue(intRow, e_col_no.shnkosei_cd, sRow("食品構成コード"))
                    spdList.subSetText(intRow, e_col_no.shnkosei_nm, sRow("食品構成名"))
                End If

                If sRow("支払分類コード") > 0 Then

                    '支払分類コード設定
                    spdList.subSetValue(intRow, e_col_no.shiharai_cd, sRow("支払分類コード"))
                    spdList.subSetText(intRow, e_col_no.shiharai_nm, sRow("支払分類名"))

                End If

                If sRow("産地コード") > 0 Then

                    '産地コード設定
                    '  ｺｰﾄﾞ設定
                    spdList.subSetValue(intRow, e_col_no.sanchi_cd, sRow("産地コード"))
                    '  略称設定
                    spdList.subSetValue(intRow, e_col_no.sanchi_nm, sRow("産地略称"))

                End If


                ' Six basic foods: the tag keeps the stored code, and the text is the label at
                ' that index.
                spdList.subSetTag(intRow, e_col_no.sixshn, sRow("６つの基礎食品"))
                spdList.subSetText(intRow, e_col_no.sixshn, strItems_sixshn(sRow("６つの基礎食品")))

                ' Unit group n (0 to 3) fills columns 25 + 3n, +1 and +2 from 単位, 換算 and 単価 with
                ' the suffix n + 1.
                For Col = 0 To 3
                    spdList.subSetText(intRow, e_col_no.tani_start + (Col * 3), sRow("単位" & (Col + 1)))
                    spdList.subSetValue(intRow, e_col_no.tani_start + (Col * 3) + 1, sRow("換算" & (Col + 1)))
                    spdList.subSetValue(intRow, e_col_no.tani_start + (Col * 3) + 2, sRow("単価" & (Col + 1)))
                Next


                If sRow("発注業者コード") > 0 Then
                    '発注業者コード設定
                    spdList.subSetText(intRow, e_col_no.gyo_cd_hacchu, sRow("発注業者コード"))
                    spdList.subSetText(intRow, e_col_no.gyo_nm_hacchu, sRow("業者略称"))
                End If


                '発注単位
                spdList.subSetTag(intRow, e_col_no.hacchu_tani, sRow("発注単位"))
                If sRow("発注単位") > 0 Then
                    spdList.subSetText(intRow, e_col_no.hacchu_tani, sRow("単位" & sRow("発注単位")))
                End If


                '発注まるめ
                spdList.subSetTag(intRow, e_col_no.marume_houhou, sRow("発注まるめ"))
                spdList.subSetText(intRow, e_col_no.marume_houhou, _
                                strItems_Hachumaru2(sRow("発注まるめ")))

                '発注まるめ桁
                spdList.subSetTag(intRow, e_col_no.marume_keta, sRow("発注まるめ桁"))
                spdList.subSetText(intRow, e_col_no.marume_keta, _
                                strItems_Hachumaru1(sRow("発注まるめ桁")))

                '発注区分
                spdList.subSetTag(intRow, e_col_no.hacchu_kbn, sRow("発注区分"))
                spdList.subSetText(intRow, e_col_no.hacchu_kbn, _
                                strItems_HachuKbn(sRow("発注区分")))

                '課税区分
                spdList.subSetTag(intRow, e_col_no.kazei, sRow("課税区分"))
                spdList.subSetText(intRow, e_col_no.kazei, _
                                strItems_KazeiKbn(sRow("課税区分")))

                '消費税率区分
                spdList.subSetTag(intRow, e_col_no.tax_rate_kbn, sRow("消費税率区分"))
                ' Tax rate codes 1 and 2 map to label indexes 0 and 1.
                spdList.subSetText(intRow, e_col_no.tax_rate_kbn, strItems_TaxRateKbn(sRow("消費税率区分") - 1))

                '納品日指定
                spdList.subSetTag(intRow, e_col_no.nouhinbi, sRow("納品日指定"))

                ' The delivery day is found by value because its codes include -1.
                For i As Integer = 0 To strItemData_NouhinShitei.Length - 1
                    If sRow("納品日指定") = strItemData_NouhinShitei(i) Then
                        spdList.subSetText(intRow, e_col_no.nouhinbi, strItems_NouhinShitei(i))
                        Exit For
                    End If
                Next

                '戻し率
                spdList.subSetValue(intRow, e_col_no.modoshi, sRow("戻し率"))
                '廃棄率
                spdList.subSetValue(intRow, e_col_no.haiki, sRow("廃棄率"))

                spdList.subSetValue(intRow, e_col_no.komugi, sRow("小麦粉フラグ"))
                spdList.subSetValue(intRow, e_col_no.kokurui, sRow("穀類フラグ"))
                spdList.subSetValue(intRow, e_col_no.hozon_nisshi, sRow("保存食日誌フラグ"))
                spdList.subSetValue(intRow, e_col_no.okiniiri, sRow("お気に入りフラグ"))
                '複合食品の場合は週報分類と戻し率をロック
                If sRow("複合フラグ") Then
                    spdList.subSetLock(intRow, e_col_no.syuho_cd, intRow, e_col_no.syuho_nm, True, clr_len, clr_len)
                    spdList.subSetText(intRow, e_col_no.syuho_nm, "複合食品")
                    spdList.subSetLock(intRow, e_col_no.modoshi, intRow, e_col_no.modoshi, True, clr_len, clr_len)
                End If

                'アレルギー設定
                str_SQL_key = String.Format(strSeibunWhe, sRow("食品群"), sRow("食品コード"), sRow("食品枝番"))
                ' Each allergy row of this food is placed through pri_intArlCol; a code with no
                ' mapped column gives 0 and is skipped. 区分 1 shows ○ and 区分 2 shows △.
                Using dtAry As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_arlshn, , str_SQL_key)
                    For idx_2 = 0 To dtAry.Rows.Count - 1
                        intRefColNo = pri_intArlCol(dtAry.Rows(idx_2)("アレルギー項目コード"))

                        Dim lstate As Object = dtAry.Rows(idx_2)("アレルギー区分")

                        If lstate = 1 Then
                            strSet = "○"
                        ElseIf lstate = 2 Then
                            strSet = "△"
                        Else
                            strSet = ""
                        End If

                        If intRefColNo > 0 Then
                            spdList.subSetText(intRow, intRefColNo, strSet)
                        End If

                    Next
                End Using

                ''''''''''''''''''''''''''''''''''''''''''''''
                '栄養価
                ''''''''''''''''''''''''''''''''''''''''''''''
                For idx_3 = 0 To pro_EiyokaCnt - 1
                    ' Nutrition values are placed in pro_eiyoka order, starting at column 96.
                    ' Calories also fill column eiyoka_start + 1 with the kJ value from fncGetKj.
                    int_eiyouka_No = pro_eiyoka(idx_3).no
                    If int_eiyouka_No > 0 Then
                        If int_eiyouka_No = e_eiyouka_no.cal Then
                            spdList.subSetValue(intRow, e_col_no.eiyoka_start + idx_3, sRow("栄養価" & CStr(int_eiyouka_No)))
                            spdList.subSetValue(intRow, e_col_no.eiyoka_start + 1, pro_clsCom.fncGetKj(CInt(sRow("栄養価" & CStr(int_eiyouka_No)))))
                        Else
                            spdList.subSetValue(intRow, e_col_no.eiyoka_start + idx_3, sRow("栄養価" & CStr(int_eiyouka_No)))
                        End If
                    End If
                Next
                '成分表の食品の栄養価入力不可
                If sRow("成分表フラグ") = 1 Then
                    ' For composition-table foods every nutrition column is locked. subOvrUpdate
                    ' reads the lock on the first nutrition column to find a branch's parent.
                    spdList.subSetLock(intRow, e_col_no.eiyoka_start, intRow, spdList.Prp_ColCnt - 1, True, clr_len, clr_len)
                End If

            Next

        End Using
        '食品設定以外では5列目をロックする
        spdList.subSetLock(0, 5, spdList.Prp_RowCnt - 1, 5, uscTglBtn.Prp_BtnSelectedIdx <> 0, clr_len, clr_len)

        '対象フラグの初期化

        pri_edit_flg_shn = Nothing
        pri_edit_flg_eiyoka = Nothing
        pri_edit_flg_arl = Nothing

        ' Fresh flag arrays with one slot per loaded row, all Nothing. With no rows, ReDim to -1
        ' gives empty arrays, so the update loops run zero times.
        ReDim pri_edit_flg_shn(spdList.Prp_RowCnt - 1)
        ReDim pri_edit_flg_eiyoka(spdList.Prp_RowCnt - 1)
        ReDim pri_edit_flg_arl(spdList.Prp_RowCnt - 1)

    End Sub


    ''' <summary>
    ''' [概  要] リスト選択後データコールバック処理
    ''' [引  数] prmCallBack:コールバック種類, strCode:該当コード,strEtc:該当コードに関わる他の項目（配列）
    ''' [戻 り 値] なし
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub dgtCallBack(ByVal prmCallBack As clsEnum.e_callback, ByVal strCode As String, ByVal strEtc As String)

        ' Called back by the master list form. On a pick, the code goes into the code column just
        ' left of the clicked name column, on the active row, and the edit handler then looks up
        ' the name and flags the row. Example: after a click on the area name (column 17), a pick
        ' writes the code into column 16. On close, pri_intGmnNo goes back to 0 so the next click
        ' reopens a form.
        Try
            Dim strText As String
            Dim intEiyoukaCol As Integer
            Dim intEiyoukaRow As Integer

            strText = ""

            'アクティブ行列取得
            intEiyoukaCol = spdList.fncGetActiveColIndex
            intEiyoukaRow = spdList.fncGetActiveRowIndex

            Select Case prmCallBack
                Case clsEnum.e_callback.cllbk_ReadData
                    subSetListData(intEiyoukaRow, pri_intPointCol - 1, strCode)
                    spdList_evtEditModeOff(intEiyoukaRow, pri_intPointCol - 1, strCode)

                Case clsEnum.e_callback.cllbk_Close
                    pro_blnMasVisible = False
                    pri_intGmnNo = 0


            End Select
        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)
        Catch ex As Exception
            Dim exthr As New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            exthr.subErrMsgDisp(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error)
        Finally
            'ボタンを押下するとマウスポインタが砂時計にならない
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Sets a date text in a cell, or, with prm_clr, clears it. subSetCellText resets the cell with
    ''' empty text and a default Color, then subSetText empties the text.
    ''' </summary>
    Private Sub subSetTenkaiDate(ByVal prm_Row As Integer, ByVal prm_Col As Integer, ByVal prm_Date As String, Optional ByVal prm_clr As Boolean = False)
        Dim clr As Color
        If Not prm_clr Then
            '日付を設定
            spdList.subSetText(prm_Row, prm_Col, prm_Date)
        Else
            '日付をクリア
            spdList.subSetCellText(prm_Row, prm_Col, "", clr, 0, , , clr, clr, "", False)
            spdList.subSetText(prm_Row, prm_Col, "")
        End If
    End Sub
    ''' <summary>
    ''' [機  能] メニューリスト用列番号格納
    ''' [引  数] prm_intIndex : BtnColのindex
    '''          prm_colNo : 入力する列No
    ''' </summary>
    Protected Sub subSetBtnCol(ByVal prm_intIndex As Integer, ByVal prm_colNo As Integer)

        ' Appends one column number to a view's list, growing the array by one slot. Example: with
        ' intCnt at 2, the array is resized to three slots, the column goes into slot 2, and
        ' intCnt becomes 3.
        Dim col_idx As Integer
        Try
            col_idx = pro_BtnCol(prm_intIndex).intCnt
            If col_idx = 0 Then ReDim pro_BtnCol(prm_intIndex).intColNo(0) Else ReDim Preserve pro_BtnCol(prm_intIndex).intColNo(col_idx)
            pro_BtnCol(prm_intIndex).intColNo(col_idx) = prm_colNo
            pro_BtnCol(prm_intIndex).intCnt += 1

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' [概  要] 栄養価列を作成する
    ''' </summary>
    ''' <returns>
    ''' 栄養価数
    ''' </returns>
    ''' <remarks></remarks>
    Public Function fncAddColEiyoka(Optional ByVal prm_lock As Boolean = False) As Integer

        ' Adds one numeric column per nutrition master row, in master order. It records each row's
        ' number, abbreviation, decimals, heat loss rate and column (eiyoka_start + row index) in
        ' pro_eiyoka, rebuilding it on every call, and returns the row count.
        Dim intRet As Integer = 0
        Dim clr As Color
        Dim gyou_hanti As Integer
        Dim int_Tani_col As Integer
        Dim str_Head As String
        Dim int_Row As Integer
        Dim ShosuKeta As Integer
        Dim intArrRefColNo() As Integer
        Dim intArrSelKeta() As Integer
        Dim decArrNetuRitu() As Decimal
        Dim def_lch As String
        Dim lng_Value As Double

        Try
            gyou_hanti = 10
            int_Tani_col = 11

            Using dtEiyou As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka)

                str_Head = ""
                def_lch = ""
                pro_EiyokaCnt = dtEiyou.Rows.Count
                intRet = pro_EiyokaCnt
                ReDim pro_eiyoka(dtEiyou.Rows.Count - 1)

                ReDim intArrRefColNo(pro_EiyokaCnt - 1)
                ReDim intArrSelKeta(pro_EiyokaCnt - 1)
                ReDim decArrNetuRitu(pro_EiyokaCnt - 1)

                For int_Row = 0 To pro_EiyokaCnt - 1


                    With pro_eiyoka(int_Row)

                        .no = dtEiyou.Rows(int_Row)("栄養価番号")
                        .name = dtEiyou.Rows(int_Row)("略称")
                        .deci_keta = dtEiyou.Rows(int_Row)("小数桁")
                        .netu_ritu = dtEiyou.Rows(int_Row)("熱損耗率")


                        .col_no = e_col_no.eiyoka_start + int_Row
                        With dtEiyou.Rows(int_Row)

                            str_Head = ""
                            lng_Value = 0
                            '小数桁から入力可能な最大値を決める
                            Select Case .Item("小数桁").ToString.Trim
                                Case 0
                                    str_Head = "9999999"
                                Case 1
                                    str_Head = "99999.9"
                                Case 2
                                    str_Head = "9999.99"

                            End Select
                            If (.Item("成分表番号") = 0) Then
                                str_Head = "9" & str_Head
                            End If
                            lng_Value = Double.Parse(str_Head)
                            ShosuKeta = .Item("小数桁")

                            '栄養価列 ヘッダー 2行化対応
                            str_Head = .Item("略称").ToString.Trim.Replace(" ", Environment.NewLine)
                            spdList.subSetInfNumber(-1, -1, clsEnum.e_spd_inf_act.column_add, str_Head & vbTab & .Item("表示単位").ToString.Trim,
                                                        80, .Item("編集不可"), True, clr,
                                                        clsEnum.e_alm_hzn.right, clsEnum.e_alm_vcl.center, 0, "", False, int_Tani_col, False, clr, .Item("小数桁"), lng_Value, 0, False, 1, "0")

                            spdList.subSetColHeadInf(0, e_col_no.eiyoka_start + int_Row, Nothing, clr, clr, gyou_hanti, 30)
                            spdList.subSetColHeadInf(1, e_col_no.eiyoka_start + int_Row, Nothing, clr, clr, gyou_hanti, 20)
                            intArrRefColNo(int_Row) = int_Row
                            intArrSelKeta(int_Row) = ShosuKeta
                            decArrNetuRitu(int_Row) = .Item("熱損耗率")

                        End With
                    End With
                Next
            End Using
        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
        Return intRet
    End Function

    ''' <summary>
    ''' [概  要] 栄養価マスタのデータから画面の列番号を返す
    ''' [引  数] prm_eiyoka_no:栄養価番号
    ''' </summary>
    ''' <returns>
    ''' 列番号
    ''' </returns>
    ''' <remarks></remarks>
    Private Function fncGetEiyokaColNo(ByVal prm_eiyoka_no As Integer) As Integer
        '列番号を返す
        Dim intRetNo As Integer = 0

        ' Linear search over pro_eiyoka. Returns the column of the first entry with that number,
        ' or 0 when no entry has it.
        For intNo = 0 To pro_eiyoka.Length - 1
            If pro_eiyoka(intNo).no = prm_eiyoka_no Then
                intRetNo = pro_eiyoka(intNo).col_no
                Exit For
            End If
        Next
        Return intRetNo
    End Function

    ''' <summary>
    ''' [概  要] セル位置にリストを割り当てる
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetSelList(ByVal prm_row As Integer, ByVal prm_col As Integer, ByVal prm_set_list() As String, ByVal prm_set_code() As String, ByVal prm_list_width As Integer)
        ' Fills and places the popup list. There is one row per label, with the label's code as
        ' its tag, and the row whose code equals the cell's current tag is preselected. The list
        ' sits to the left of the clicked cell, at the cell's height.
        Dim intSetCd As Integer
        Dim bRect As Rectangle
        Dim intX As Integer
        Dim intY As Integer
        Dim intT As Integer
        Dim intPtsY As Integer

        Try
            intSetCd = spdList.fncGetTag(prm_row, prm_col)

            '選択リスト初期化
            spdList.subSetExecFlg(True)

            spdSel.subSetListDataInit(prm_set_list.Length)
            ' 20 pixels per row plus 4; seven labels give a height of 144.
            spdSel.Height = (prm_set_list.Length * 20) + 4

            spdSel.Width = prm_list_width

            spdSel.subSetColWidth(0, 0, prm_list_width)
            spdSel.subClearSelection()

            For intNo As Integer = 0 To prm_set_list.Length - 1
                spdSel.subSetText(intNo, 0, prm_set_list(intNo))
                spdSel.subSetTag(intNo, 0, prm_set_code(intNo))
                '現在の選択状態の設定
                If intSetCd = prm_set_code(intNo) Then

                    spdSel.subSetSelection(intNo, 0, 1, 1)
                End If
            Next
            'セルの矩形を取得
            bRect = spdList.fncGetCellRectangle(prm_row, prm_col)

            ' The list's right edge overlaps the cell's left edge by 3 pixels.
            intX = spdList.Location.X + bRect.X - spdSel.Width + 3
            intY = spdList.Location.Y + bRect.Y

            intT = spdList.fncGetCellRectangle(spdList.fncGetTopRow, prm_col).Y

            ' intPtsY counts how many 20-pixel rows the cell lies below the top visible row. While
            ' that count plus the list length exceeds 28, the list moves up one row. Example: a
            ' cell 25 rows down with 6 labels (31) moves up 3 rows, or 60 pixels.
            intPtsY = (bRect.Y - intT) / 20


            While (intPtsY + prm_set_list.Length) > 28
                intY -= 20
                intPtsY -= 1
            End While
            spdSel.Location = New Point(intX, intY)
            spdSel.Visible = True

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            spdList.subSetExecFlg(False)
            spdSel.subSetExecFlg(False)
        End Try
    End Sub

    ''' <summary>
    ''' [概  要] リストの該当データを文字列設定する
    ''' [引  数]
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetListText(ByVal prm_row As Integer, ByVal prm_col As Integer, _
                                ByVal prm_list() As String, ByVal prm_set_text As String, ByVal prm_set_tag As String)

        ' Writes the pasted text and tag only when the trimmed text equals a label exactly. The
        ' labels themselves are not trimmed, and text that matches no label is dropped.
        For intNo As Integer = 0 To prm_list.Length - 1
            If prm_list(intNo).Equals(prm_set_text.Trim) Then
                subSetListData(prm_row, prm_col, prm_set_text, prm_set_tag)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' [概  要] リスト値の設定と編集フラグ設定
    ''' [引  数] 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetListData(ByVal prm_row As Integer, ByVal prm_col As Integer, ByVal prm_set_text As String, Optional ByVal prm_set_tag As String = Nothing)
        'リスト値設定

        spdList.subSetText(prm_row, prm_col, prm_set_text)

        ' Writes the text and tag, then flags the row by column range: below 46 the food area, 46
        ' to 95 the allergy area, 96 and above the nutrition area. Example: column 44 (tax rate)
        ' flags the food area.
        spdList.subSetTag(prm_row, prm_col, prm_set_tag)

        Select Case prm_col

            Case Is < e_col_no.ary_start

                'データ変更フラグON
                pri_edit_flg_shn(prm_row) = "1"

            Case Is < e_col_no.eiyoka_start
                'データ変更フラグON
                pri_edit_flg_arl(prm_row) = "1"

            Case Else
                'データ変更フラグON
                pri_edit_flg_eiyoka(prm_row) = "1"
        End Select

        pro_blnEditFlg = True  '編集フラグセット

    End Sub

    ''' <summary>
    ''' [概  要] 栄養価の取得
    ''' [引  数]
    ''' </summary>
    ''' <remarks></remarks>
    Private Function fncGetListEiyoka(ByVal prm_row As Integer) As String()
        ' Returns a row's nutrition texts for the INSERT. Each column's text goes into the slot
        ' numbered by that column's 栄養価番号. The column at position 1 (compared with
        ' e_eiyouka_no.cal) is passed over. Unfilled slots stay Nothing, which the & in
        ' subOvrUpdate reads as empty text.
        Dim strReturn() As String
        ReDim strReturn(pro_EiyokaCnt - 1)
        Dim intTani As Integer
        intTani = 0
        For idx_1 = 0 To pro_EiyokaCnt - 1
            If idx_1 <> e_eiyouka_no.cal Then
                strReturn(pro_eiyoka(idx_1).no) = spdList.fncGetText(prm_row, e_col_no.eiyoka_start + idx_1)
            End If
        Next

        Return strReturn
    End Function

    ''' <summary>
    ''' [概  要] 栄養価の取得(栄養価を比較するため連結して返す)
    ''' [引  数]
    ''' </summary>
    ''' <remarks></remarks>
    Private Function fncGetListEiyokaComp(ByVal prm_row As Integer) As String
        ' Joins the same texts, in column order and without separators, into one string;
        ' subOvrUpdate compares these strings for a branch row and its parent row.
        Dim strReturn As String = ""
        For idx_1 = 0 To pro_EiyokaCnt - 1
            If idx_1 <> e_eiyouka_no.cal Then
                strReturn &= spdList.fncGetText(prm_row, e_col_no.eiyoka_start + idx_1)
            End If
        Next

        Return strReturn
    End Function

    ''' <summary>
    ''' [概  要] マスターリストの表示処理
    ''' [引  数] prm_row : 行, prm_col : 列, prm_gmn_prt_no : 表示するマスター
    ''' [戻 り 値] なし
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subCellClickList(ByVal prm_row As Integer, ByVal prm_col As Integer, ByVal prm_gmn_prt_no As clsEnum.e_gmn_prt_no)
        ' Opens a new master list form for prm_gmn_prt_no with dgtCallBack as its callback, and
        ' sets the master kind in the shared key pro_srtPrmkey. It records the kind in
        ' pri_intGmnNo so that another click on the same kind does not open a second form.
        Try

            pro_clsListSelMas = New frmBaseListSelMas(AddressOf dgtCallBack, True)

            'マスター検索キー情報設定
            pro_srtPrmkey.subSetKey(, , , , , , , , prm_gmn_prt_no)

            pro_clsListSelMas.subShowForm(Me, pro_srtPrmkey, False, False)
            pro_clsListSelMas.Activate()
            pri_intGmnNo = prm_gmn_prt_no

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub
    Protected Overrides Sub subOvrNextCtrl()
        Try
            ' A user control is asked first, through fncNextCtl, whether focus should leave it.
            ' Focus then steps forward past buttons and stops on the first control that is not a
            ' button, or on btnRead.
            Dim bln As Boolean = True

            If TypeOf (Me.ActiveControl) Is UserControl Then
                Dim gad As Object = Me.ActiveControl
                bln = gad.fncNextCtl
            End If

            If bln Then

                Dim tb As Control = Me.ActiveControl
                Do While bln
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    If Me.ActiveControl.Name = "btnRead" Then
                        Exit Do
                    End If
                    If Not (TypeOf (Me.ActiveControl) Is Button) Then
                        bln = False
                    End If
                    tb = Me.ActiveControl
                Loop
            End If


        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    Protected Sub subCloseList(Optional ByVal prm_mstlist_close As Boolean = True)
        ' Closes the master form when prm_mstlist_close is True (the default), and always hides
        ' the popup list; the scroll handlers pass False to keep the form open.
        If prm_mstlist_close Then
            'リスト表示している場合は閉じる
            If (Not IsNothing(pro_clsListSelMas)) Then

                pro_clsListSelMas.Close()
                pro_clsListSelMas = Nothing
                pro_blnMasVisible = False

            End If
        End If

        '選択リストの表示のチェック
        If spdSel.Visible Then spdSel.Visible = False


    End Sub
    Protected Overrides Sub subOvrListEditModeOff()
        ' Ends any active cell edit on the grid.
        Try

            'セルのエディットモードの終了
            spdList.subSetCellEditing(False, True)

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Class
