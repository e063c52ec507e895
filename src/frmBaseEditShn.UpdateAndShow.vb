' Loads, clears and saves one food record on a master edit form, keeping its nutrient-table row,
' composite entries and allergy rows together. subDispData fills the controls from the stored row
' for a group/code/branch key and copies its M_複合食品 rows into a work table under pub_strWkPlace;
' in copy mode it rekeys them to the key entered on the form. subOvrUpdate runs later: it builds
' an ordered array of SQL statements and hands the whole array to fncDbExec. The pri_blnSeibunShn
' flag, set while loading, decides whether saving rewrites nutrient values. subIniCls resets every
' control when no stored row exists.
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard
Imports ComCalLib.clsDb

Partial Public Class frmBaseEditShn
  Inherits ComCalLib.frmBaseEditOrg

#Region "変数定義"

  '--- 成分表フラグ

  Protected WithEvents lblFukugou As ComCalLib.lblLabel
  ''' <summary>
  ''' WithEvents lets event handlers bind to these controls through Handles clauses. subDispData
  ''' fills them, subIniCls resets them and subOvrUpdate reads them.
  ''' </summary>
  Protected WithEvents uscKanriCode As ComCalLib.uscComText
  Protected WithEvents uscKikaku As ComCalLib.uscComText
  Protected WithEvents uscShnNameHiragana As ComCalLib.uscComText
  Protected WithEvents chkFlag As ComCalLib.chkCheckBox
  Protected WithEvents chkHozonFlag As ComCalLib.chkCheckBox
  Protected WithEvents chkKokuFlag As ComCalLib.chkCheckBox
  Protected WithEvents chkKomugiFlag As ComCalLib.chkCheckBox
  Protected WithEvents uscSanchi As ComCalLib.uscComNum12
  Protected WithEvents uscGyosya As ComCalLib.uscComNum12
  Protected WithEvents lblGyosya As ComCalLib.lblLabel
  Protected WithEvents lblSanchi As ComCalLib.lblLabel
  ''' <summary>
  ''' Reset to 1, not 0, by subIniCls. Its value is saved as 戻し率.
  ''' </summary>
  Protected WithEvents uscModoshi As ComCalLib.uscComNum12
  Protected WithEvents uscHaiki As ComCalLib.uscComNum12
  Protected WithEvents uscShiharai As ComCalLib.uscComNum12
  Protected WithEvents uscShnksi As ComCalLib.uscComNum12
  ''' <summary>
  ''' Saved as 週報分類コード only while the control is enabled; otherwise 0 is written.
  ''' </summary>
  Protected WithEvents uscSyuho As ComCalLib.uscComNum12
  ''' <summary>
  ''' Disabled by subDispData when the loaded food is a nutrient-table food (成分表フラグ=1).
  ''' </summary>
  Protected WithEvents uscEiyokaList As ComCalLib.uscEiyokaList
  ''' <summary>
  ''' subOvrUpdate reads only allergy item keys 1 to 50 from this list.
  ''' </summary>
  Protected WithEvents uscAllergyList As ComCalLib.uscAllergyList
  Protected WithEvents lblShnksi As ComCalLib.lblLabel
  Protected WithEvents lblSyuho As ComCalLib.lblLabel
  Protected WithEvents lblShiharai As ComCalLib.lblLabel

#End Region

#Region "更新時共通ルーチン(上書き)"
  ''' <summary>
  ''' Writes the whole record as one statement array. Delete statements come first, then the M_食品成分,
  ''' M_食品, M_複合食品 and M_アレルギー食品 inserts, and nothing runs until fncDbExec at the end. The M_複合食品
  ''' insert reads the work table that subDispData creates, so subDispData must have run for this
  ''' food first.
  ''' </summary>
  Protected Overrides Sub subOvrUpdate()

    Dim strSql() As String = Nothing
    ' The counter starts at -1 so that the first increment plus ReDim Preserve creates index 0.
    ' Every later statement follows the same increment-then-grow pattern.
    Dim intStrSqlCnt As Integer = -1

    Try
      ' Fetched once so that every inserted row carries the same update time.
      Dim strUpdTime As String = pro_clsDb.fncGetUpdTime()
      ' Holds the key columns of the food being saved. Group and code go in unquoted as numbers
      ' and the branch is quoted. For example, group 1, code 23 and branch a give "1 [食品群], 23
      ' [食品コード],'a' [食品枝番] ". The string leads the SELECT lists of the nutrient, food and allergy
      ' inserts.
      Dim strAlgTxt As String = String.Format("{0} [食品群], {1} [食品コード],'{2}' [食品枝番] ", _
                                              uscShnCode.Prp_uscGunValue, uscShnCode.Prp_uscCodeValue, uscShnCode.Prp_uscEdaValue)
      '------------------------------------------------
      '  3 : 削除文　※主キーあり
      '------------------------------------------------
      subSetDelSql(strSql, intStrSqlCnt, False)
      ' strGun, strCode and strEda form the nutrient-table key stored in M_食品. They start as the
      ' food's own key, and strEda can switch to "_" below.
      Dim strGun As String = uscShnCode.Prp_uscGunValue
      Dim strCode As String = uscShnCode.Prp_uscCodeValue
      Dim strEda As String = uscShnCode.Prp_uscEdaValue

      '--- v2.1.1 ---
      Dim strEiyoka() As String = Nothing
      Dim strUpdKeys() As String = Nothing
      ' Stays True unless a matching pure nutrient row makes a private copy unnecessary.
      Dim blnSeibunShnIns As Boolean = True

      '  ０  ：　新規コード個別処理
      If pri_blnSeibunShn = False Then
        '  成分表食品変更不可の場合

        Dim hstEiyoka As New Hashtable
        ' The hashtable is keyed by nutrient index and read for indexes 1 to pub_MaxEiyokaCnt.
        uscEiyokaList.subGetEiyoVal(hstEiyoka)

        ' The array is sized so indexes 1 to pub_MaxEiyokaCnt can be used directly. Index 0 is
        ' left unused.
        ReDim strEiyoka(pub_MaxEiyokaCnt)
        For intIdx As Integer = 1 To pub_MaxEiyokaCnt
          strEiyoka(intIdx) = "0"
        Next
        For intIdx As Integer = 1 To pub_MaxEiyokaCnt
          strEiyoka(intIdx) = hstEiyoka(intIdx)
        Next

        '--- 栄養価が全て同値の場合、成分表を更新
        Dim strAndTxt As String = "食品成分群={0} AND 食品成分コード={1} AND 食品成分枝番='{2}'"
        ' Selects the nutrient row owned by this food's own key. That row is deleted before any
        ' replacement is inserted.
        Dim strWhere As String = String.Format(strAndTxt, _
                                               uscShnCode.Prp_uscGunValue, _
                                               uscShnCode.Prp_uscCodeValue, _
                                               uscShnCode.Prp_uscEdaValue)

        intStrSqlCnt += 1
        ReDim Preserve strSql(intStrSqlCnt)
        '  削除SQL
        strSql(intStrSqlCnt) = "DELETE FROM M_食品成分 WHERE " & strWhere

        ' Runs only for a non-"_" branch: the values are compared with the pure "_" row of the
        ' same group and code that has 成分表フラグ=1.
        If uscShnCode.Prp_uscEdaValue <> "_" Then
          '--- 元の食品が純正コードの場合
          Dim blnIsSame As Boolean = True
          strWhere = String.Format(strAndTxt, _
                                 uscShnCode.Prp_uscGunValue, _
                                 uscShnCode.Prp_uscCodeValue, _
                                 "_") & " AND 成分表フラグ=1"

          Using dt As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_seibun, "", strWhere)
            ' The comparison happens only when exactly one pure row exists. With none or several,
            ' a private nutrient row is always inserted.
            If dt.Rows.Count = 1 Then
              For intIdx As Integer = 1 To pub_MaxEiyokaCnt
                ' Compares each nutrient value as a string. The first mismatch stops the loop and
                ' keeps the private row.
                If dt.Rows(0)("栄養価" & intIdx).ToString.Equals(strEiyoka(intIdx)) = False Then
                  blnIsSame = False
                  Exit For
                End If
              Next
              ' When every value matches, the food points at the "_" row instead of storing a
              ' duplicate nutrient row.
              If blnIsSame = True Then
                '--- 栄養価が全て同値で上書きの場合、純正の成分表を使用
                strEda = "_"
                blnSeibunShnIns = False
              End If
            End If
          End Using
        End If

        '--- sql文追加 ---
        If blnSeibunShnIns = True Then
          Dim strEiyokaVal As String = ""
          ' Builds ",v1,v2,…" from index 1 up. Later loops pad with ",0" from strEiyoka.Length to
          ' pub_MaxEiyokaColCnt. For example, with pub_MaxEiyokaCnt 3 the array length is 4, so
          ' values 1 to 3 are appended and zeros cover column 4 onward.
          For intIdx As Integer = 1 To strEiyoka.Length - 1
            strEiyokaVal = strEiyokaVal & "," & strEiyoka(intIdx)
          Next
          For intIdx As Integer = strEiyoka.Length To pub_MaxEiyokaColCnt
            strEiyokaVal &= ",0"
          Next

          intStrSqlCnt += 1
          ReDim Preserve strSql(intStrSqlCnt)
          ' INSERT … SELECT has no column list, so the select items must follow the table's column
          ' order. The bracketed names only label them.
          strSql(intStrSqlCnt) = "INSERT INTO M_食品成分 "

          strSql(intStrSqlCnt) &= "SELECT {0} "
          strSql(intStrSqlCnt) &= ", '{1}' [食品名] "
          strSql(intStrSqlCnt) &= ", 0     [成分表フラグ] "
          strSql(intStrSqlCnt) &= "{2}"
          strSql(intStrSqlCnt) &= ", '{3}', '{4}'"

          ' The food name passes through fncStzSql before being embedded. The row is saved with
          ' 成分表フラグ 0 and the current user and update time.
          strSql(intStrSqlCnt) = String.Format(strSql(intStrSqlCnt), strAlgTxt, pro_clsDb.fncStzSql(uscShnNameSyuho.Prp_Text), strEiyokaVal, pro_srtPrmkey.user_nm, strUpdTime)
        End If
      End If

      '------------------------------------------------
      '  食品：M_食品
      '------------------------------------------------
      Dim strUpdate As String = ""

      ' Unit names, conversions and unit prices 1 to 4 are collected here. They are spliced into
      ' the M_食品 template before String.Format runs on it.
      strUpdate &= String.Format(",'{0}' [単位1]", pro_clsDb.fncStzSql(uscUnit1.txtTani1.Text))
      strUpdate &= String.Format(",'{0}' [単位2]", pro_clsDb.fncStzSql(uscUnit1.txtTani2.Text))
      strUpdate &= String.Format(",'{0}' [単位3]", pro_clsDb.fncStzSql(uscUnit1.txtTani3.Text))
      strUpdate &= String.Format(",'{0}' [単位4]", pro_clsDb.fncStzSql(uscUnit1.txtTani4.Text))

      strUpdate &= String.Format(",{0} [換算1]", uscUnit1.uscKanzan1.Prp_Value)
      strUpdate &= String.Format(",{0} [換算2]", uscUnit1.uscKanzan2.Prp_Value)
      strUpdate &= String.Format(",{0} [換算3]", uscUnit1.uscKanzan3.Prp_Value)
      strUpdate &= String.Format(",{0} [換算4]", uscUnit1.uscKanzan4.Prp_Value)

      strUpdate &= String.Format(",{0} [単価1]", uscUnit1.uscEn1.Prp_Value)
      strUpdate &= String.Format(",{0} [単価2]", uscUnit1.uscEn2.Prp_Value)
      strUpdate &= String.Format(",{0} [単価3]", uscUnit1.uscEn3.Prp_Value)
      strUpdate &= String.Format(",{0} [単価4]", uscUnit1.uscEn4.Prp_Value)

      ' Fills table columns that this form does not edit, with empty strings and zeros, so that
      ' positions stay aligned.
      strUpdate &= ",'','','','',0,0,0,0,0,0,0,0"

      intStrSqlCnt += 1
      ReDim Preserve strSql(intStrSqlCnt)
      ' Column order again follows the table, because no column list is given.
      strSql(intStrSqlCnt) = "INSERT INTO M_食品 "
      strSql(intStrSqlCnt) &= "SELECT " & strAlgTxt
      strSql(intStrSqlCnt) &= ",{0} [食品成分群], {1} [食品成分コード], '{2}' [食品成分枝番] "
      strSql(intStrSqlCnt) &= ",'{3}' [週報用食品名],'{4}' [献立表用食品名],'{5}' [呼び名],'{6}' [ひらがな] "
      strSql(intStrSqlCnt) &= ",'{7}' [規格], '{8}' [管理コード] "
      strSql(intStrSqlCnt) &= ",{9} [週報分類コード],{10} [食品構成コード],{11} [支払分類コード] "
      strSql(intStrSqlCnt) &= ",{12} [6つの基礎食品], {13} [産地コード] "
      strSql(intStrSqlCnt) &= strUpdate
      strSql(intStrSqlCnt) &= ",{14} [発注業者コード], {15} [発注業者グループ] "
      strSql(intStrSqlCnt) &= ",{16} [発注単位], {17} [発注まるめ], {18} [発注まるめ桁] "
      strSql(intStrSqlCnt) &= ",{19} [発注区分], {20} [課税区分], {21} [消費税率区分] , {22} [納品日指定] "
      strSql(intStrSqlCnt) &= ",0,0,0 "
      strSql(intStrSqlCnt) &= ",{23} [小麦粉フラグ], {24} [穀類フラグ], {25} [保存食日誌フラグ], {26} [お気に入りフラグ]"
      strSql(intStrSqlCnt) &= ",{27} [廃棄率], {28} [戻し率] "
      strSql(intStrSqlCnt) &= ",0,0,0,0 "
      strSql(intStrSqlCnt) &= ",'{29}' [更新ユーザー名], '{30}' [更新日付]"

      ' Arguments map by position. Group 99 is written as 発注業者グループ. The order-unit combo index is
      ' stored plus 1 (index 1 saves 2), and subDispData subtracts 1 when loading. uscHachu2 fills
      ' 発注まるめ and uscHachu1 fills 発注まるめ桁. Checkbox flags are written as 1 or 0.
      strSql(intStrSqlCnt) = String.Format(strSql(intStrSqlCnt), _
                                           strGun, strCode, strEda _
                                         , pro_clsDb.fncStzSql(uscShnNameSyuho.Prp_Text) _
                                         , pro_clsDb.fncStzSql(uscShnNameKondate.Prp_Text) _
                                         , pro_clsDb.fncStzSql(uscShnNameYobina.Prp_Text) _
                                         , pro_clsDb.fncStzSql(uscShnNameHiragana.Prp_Text) _
                                         , pro_clsDb.fncStzSql(uscKikaku.Prp_Text) _
                                         , pro_clsDb.fncStzSql(uscKanriCode.Prp_Text) _
                                         , If(uscSyuho.Enabled, uscSyuho.Prp_Value, 0) _
                                         , uscShnksi.Prp_Value _
                                         , uscShiharai.Prp_Value _
                                         , uscSixshn.Prp_SelectedIndex _
                                         , uscSanchi.Prp_Value _
                                         , uscGyosya.Prp_Value _
                                         , 99, uscHachuTani.Prp_SelectedIndex + 1 _
                                         , uscHachu2.Prp_SelectedIndex, uscHachu1.Prp_SelectedIndex _
                                         , uscHachuKbn.Prp_SelectedIndex _
                                         , uscKazeiKbn.Prp_SelectedIndex, uscZeirituKbn.Prp_SelectedValue _
                                         , uscNouhinShitei.Prp_SelectedValue _
                                         , If(chkKomugiFlag.Checked, 1, 0) _
                                         , If(chkKokuFlag.Checked, 1, 0) _
                                         , If(chkHozonFlag.Checked, 1, 0) _
                                         , If(chkFlag.Checked, 1, 0) _
                                         , uscHaiki.Prp_Value, uscModoshi.Prp_Value _
                                         , pro_srtPrmkey.user_nm, strUpdTime _
                                         )


      intStrSqlCnt += 1
      ReDim Preserve strSql(intStrSqlCnt)
      ' Copies every composite-food row from the work table built by subDispData. In copy mode
      ' those rows already carry the new key.
      strSql(intStrSqlCnt) = "INSERT INTO M_複合食品 " & _
                             "SELECT * FROM " & pub_strWkPlace & "M_複合食品"

      Dim hstAllergy As New Hashtable
      uscAllergyList.subGetVal(hstAllergy)

      ' Only keys 1 to 50 that are present in the hashtable produce a row. Each row stores the key
      ' as the item code and the mapped value as the category. The keys must be boxed Integers for
      ' ContainsKey to match.
      For intNum As Integer = 1 To 50
        If hstAllergy.ContainsKey(intNum) = True Then
          intStrSqlCnt += 1
          ReDim Preserve strSql(intStrSqlCnt)
          strSql(intStrSqlCnt) = "INSERT INTO M_アレルギー食品 "
          strSql(intStrSqlCnt) &= "SELECT " & strAlgTxt & ", {0} [アレルギー項目コード] "
          strSql(intStrSqlCnt) &= ",{1} [アレルギー区分] "
          strSql(intStrSqlCnt) &= ",'{2}' [更新ユーザー名], '{3}' [更新日付]"

          strSql(intStrSqlCnt) = String.Format(strSql(intStrSqlCnt), intNum, hstAllergy(intNum) _
                                               , pro_srtPrmkey.user_nm, strUpdTime _
                                               )

        End If
      Next

      ' Every statement collected above, including the leading deletes, is passed in one call.
      pro_clsDb.fncDbExec(strSql)

    Catch ex As ThrowException
      ' A ThrowException gets this class and method appended to its route with subAddKeiro and is
      ' rethrown unchanged. Any other exception is wrapped in a new ThrowException carrying the
      ' same location. The other two methods follow the same pattern.
      ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
      Throw
    Catch ex As System.Exception
      Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
    End Try


  End Sub
#End Region

#Region "クリア"
  ''' <summary>
  ''' Puts every control back to its empty-record state. subDispData calls it when no stored row
  ''' exists.
  ''' </summary>
  Protected Sub subIniCls()
    Try
      uscShnNameSyuho.Prp_Text = ""
      uscShnNameYobina.Prp_Text = ""
      uscShnNameKondate.Prp_Text = ""
      uscShnNameHiragana.Prp_Text = ""
      uscKikaku.Prp_Text = ""
      uscKanriCode.Prp_Text = ""

      uscSyuho.Prp_Value = 0
      uscShnksi.Prp_Value = 0
      uscSanchi.Prp_Value = 0
      uscShiharai.Prp_Value = 0

      lblSeibun.Text = ""
      lblFukugou.Text = ""
      lblGyosya.Text = ""
      lblShnksi.Text = ""
      lblSanchi.Text = ""
      lblShiharai.Text = ""
      lblSyuho.Text = ""

      chkKomugiFlag.Checked = False
      chkHozonFlag.Checked = False
      chkKokuFlag.Checked = False
      chkFlag.Checked = False

      uscSixshn.Prp_SelectedIndex = 0
      uscHachu1.Prp_SelectedIndex = 0
      ' Unlike the other combos, uscHachu2 defaults to index 1.
      uscHachu2.Prp_SelectedIndex = 1
      uscNouhinShitei.Prp_SelectedIndex = 0
      uscKazeiKbn.Prp_SelectedIndex = 0

      uscZeirituKbn.Prp_SelectedIndex = 0

      uscHachuKbn.Prp_SelectedIndex = 0
      uscHachuTani.Prp_SelectedIndex = 0
      ' subCls runs first, and then unit 1's name and conversion are disabled, so whatever subCls
      ' leaves, those two end up not editable.
      uscUnit1.subCls(True)

      uscGyosya.Prp_Value = 0
      ' The restore ratio resets to 1 while the discard ratio resets to 0.
      uscModoshi.Prp_Value = 1
      uscHaiki.Prp_Value = 0

      uscAllergyList.subSetInit()

      uscUnit1.txtTani1.Enabled = False
      uscUnit1.uscKanzan1.Enabled = False

    Catch ex As ThrowException
      ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
      Throw
    Catch ex As System.Exception
      Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
    End Try
  End Sub
#End Region

#Region "画面表示"
  ''' <summary>
  ''' Shows the food with the given key. In copy mode (blnCopy) the stored row of the given key is
  ''' still read, but composite rows are rekeyed to the key currently typed in uscShnCode.
  ''' pri_blnSeibunShn and the nutrient list carry over from the previous display.
  ''' </summary>
  Protected Sub subDispData(ByVal intShnGun As Integer, ByVal intShnCode As Integer, ByVal strEda As String, Optional ByVal blnCopy As Boolean = False)

    '   [機能]  食品コード画面表示処理

    Try


      '----------------------------------------------
      '   単独食品表示 
      '----------------------------------------------
      Dim strWhere As String

      ' {0} is an optional table prefix, filled with an empty string in both uses below. {1} to
      ' {3} take group, code and quoted branch.
      strWhere = "{0}食品群={1} AND {0}食品コード={2} AND {0}食品枝番='{3}'"

      Dim strMstTbl As String
      Dim strWkMstTbl As String

      Dim strShnGun As String = intShnGun.ToString.Trim
      Dim strCode As String = intShnCode.ToString.Trim
      Dim strEda1 As String = strEda.Trim

      '--- v2.5.0 ADD STR
      Dim intIdx As Integer
      Dim strShnEiyoka As String
      strShnEiyoka = ""
      ' Builds one select item per nutrient number above 0, turning NULL into 0. For example,
      ' numbers 1 and 2 give ", CASE WHEN 栄養価1 IS NULL THEN 0 ELSE 栄養价1 END [栄養価1] , CASE WHEN
      ' 栄養価2 …". The fragment is passed with the m_shnMst1 query below.
      Using dtE As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_eiyoka, "", "栄養価番号>0")
        For intIdx = 0 To dtE.Rows.Count - 1
          strShnEiyoka &= String.Format(", CASE WHEN 栄養価{0} IS NULL THEN 0 ELSE 栄養価{0} END [栄養価{0}] ", _
                                        dtE.Rows(intIdx).Item("栄養価番号"))
        Next
      End Using
      '--- v2.5.0 ADD END

      If blnCopy = False Then
        ' The flag and nutrient list are reset only for a fresh display, which is why copy mode
        ' keeps them.
        pri_blnSeibunShn = False
        uscEiyokaList.subSetInit(pro_srtPrmkey)
      End If

      strMstTbl = String.Format(strWhere, "", strShnGun, strCode, strEda1)
      strWkMstTbl = "M_複合食品"

      ' Prepares the work copy of this food's M_複合食品 rows, which subOvrUpdate later inserts back.
      pro_clsDb.fncMakeWkTbl(strWkMstTbl, pub_strWkPlace & strWkMstTbl, strMstTbl, "")

      If blnCopy = True Then
        Dim strSQL As String() = New String(0) {}
        ' No WHERE clause is needed, because the work table only holds the source food's composite
        ' rows. All of them are moved to the key typed on the form.
        strSQL(0) = String.Format("UPDATE {0} SET 食品群={1} , 食品コード={2}, 食品枝番='{3}'", _
                                  pub_strWkPlace & strWkMstTbl, _
                                  uscShnCode.Prp_uscGunValue, uscShnCode.Prp_uscCodeValue, uscShnCode.Prp_uscEdaValue)
        pro_clsDb.fncDbExec(strSQL)
        subSetFukugouLabel(uscShnCode.Prp_uscGunValue, uscShnCode.Prp_uscCodeValue, uscShnCode.Prp_uscEdaValue)
      Else
        subSetFukugouLabel(CInt(strShnGun), CInt(strCode), strEda1)
      End If

      ' 画面クリア
      Using dtFuk As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_shnMst1, strShnEiyoka, strMstTbl)
        ' With no stored row the form is cleared. Composite label and allergy loading still run
        ' below.
        If dtFuk.Rows.Count = 0 Then
          subIniCls()
        Else
          With dtFuk.Rows(0)


            '--------------------------------------------------
            lblSeibun.Text = String.Format("{0}-{1}-{2}", .Item("食品成分群"), .Item("食品成分コード"), .Item("食品成分枝番"))
            uscShnNameSyuho.Prp_Text = .Item("週報用食品名").ToString
            uscShnNameKondate.Prp_Text = .Item("献立表用食品名").ToString
            uscShnNameYobina.Prp_Text = .Item("呼び名").ToString
            uscShnNameHiragana.Prp_Text = .Item("ひらがな").ToString
            uscKikaku.Prp_Text = .Item("規格").ToString
            uscKanriCode.Prp_Text = .Item("管理コード").ToString

            chkFlag.Checked = .Item("お気に入りフラグ").ToString
            '#004 ADD START
            If lblSyuho.Text <> "複合食品" Then
              ' Skipped when lblSyuho already shows 複合食品, so that text is not overwritten by the
              ' stored weekly classification.
              uscSyuho.Prp_Value = .Item("週報分類コード")
              lblSyuho.Text = .Item("週報分類名")
            End If
            '#004 ADD END
            uscShnksi.Prp_Value = .Item("食品構成コード")
            lblShnksi.Text = .Item("食品構成名")

            uscSixshn.Prp_SelectedIndex = .Item("６つの基礎食品")
            uscSanchi.Prp_Value = .Item("産地コード")
            lblSanchi.Text = .Item("産地名")
            uscShiharai.Prp_Value = .Item("支払分類コード")
            lblShiharai.Text = .Item("支払分類名")

            chkKomugiFlag.Checked = .Item("小麦粉フラグ").ToString
            chkKokuFlag.Checked = .Item("穀類フラグ").ToString
            chkHozonFlag.Checked = .Item("保存食日誌フラグ").ToString

            '単位1が栄養計算値のためことによる追加
            uscUnit1.txtTani1.Enabled = False
            ' Unit 1's text and conversion are not loaded from the row and stay disabled.
            uscUnit1.txtTani2.Text = .Item("単位2")
            uscUnit1.txtTani3.Text = .Item("単位3")
            uscUnit1.txtTani4.Text = .Item("単位4")
            uscUnit1.uscKanzan1.Enabled = False
            uscUnit1.uscKanzan2.Prp_Value = .Item("換算2")
            uscUnit1.uscKanzan3.Prp_Value = .Item("換算3")
            uscUnit1.uscKanzan4.Prp_Value = .Item("換算4")

            uscUnit1.uscEn1.Prp_Value = .Item("単価1")
            uscUnit1.uscEn2.Prp_Value = .Item("単価2")
            uscUnit1.uscEn3.Prp_Value = .Item("単価3")
            uscUnit1.uscEn4.Prp_Value = .Item("単価4")

            uscGyosya.Prp_Value = .Item("発注業者コード")
            lblGyosya.Text = .Item("業者名")

            ' The order-unit combo is rebuilt from the four unit names, so index 0 to 3 matches
            ' 単位1 to 4. Stored 発注単位 is 1-based, hence the -1 below; a stored 2 selects 単位2.
            uscHachuTani.cmbCom.Items.Clear()
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani1.Text)
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani2.Text)
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani3.Text)
            uscHachuTani.cmbCom.Items.Add(uscUnit1.txtTani4.Text)

            uscHachuTani.Prp_SelectedIndex = .Item("発注単位") - 1
            uscHachu1.Prp_SelectedIndex = .Item("発注まるめ桁")
            uscHachu2.Prp_SelectedIndex = .Item("発注まるめ")
            uscHachuKbn.Prp_SelectedIndex = .Item("発注区分")
            uscKazeiKbn.Prp_SelectedIndex = .Item("課税区分")
            '消費税率区分セット
            uscZeirituKbn.Prp_SelectedValue = CInt(.Item("消費税率区分"))

            ' A negative stored value selects combo index 5.
            uscNouhinShitei.Prp_SelectedIndex = If(.Item("納品日指定") < 0, 5, .Item("納品日指定"))

            uscModoshi.Prp_Value = .Item("戻し率")
            uscHaiki.Prp_Value = .Item("廃棄率")

            '　栄養価が代入される
            If Not (pri_blnSeibunShn AndAlso blnCopy) Then
              ' Nutrient values are loaded unless a nutrient-table food is being copied, in which
              ' case the values already shown are kept.
              uscEiyokaList.subSetEiyoData(dtFuk.Rows(0))
            End If

            '　複合食品の場合に成分コードが更新される
            If .Item("成分表フラグ") = 1 AndAlso blnCopy = False Then
              '　複合食品でない場合は成分コードが代入されない
              pri_blnSeibunShn = True
            End If
          End With
        End If
      End Using 'dttFuk



      ' A nutrient-table food's values cannot be edited. subOvrUpdate then skips rewriting its
      ' nutrient row.
      uscEiyokaList.Enabled = Not pri_blnSeibunShn
      If pri_blnSeibunShn = True Then
        uscEiyokaList.subSetEnableForeColor(Not pri_blnSeibunShn)
      End If
      '----------------------------------------------

      '   アレルギーリスト
      '----------------------------------------------
      uscAllergyList.subMarkCls()
      ' strWhere still holds the unformatted template, so formatting it again yields the source
      ' food's key. Allergy rows therefore come from the source even in copy mode.
      strWhere = String.Format(strWhere, "", strShnGun, strCode, strEda1)
      Using dtFuk As DataTable = pro_clsDb.fncGetTblData(e_data_kind.m_arlshn, "", strWhere)
        For idx As Integer = 0 To dtFuk.Rows.Count - 1
          uscAllergyList.subSetData(dtFuk.Rows(idx))
        Next
      End Using
      '----------------------------------------------
      subLblDisp()

    Catch ex As ThrowException
      ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
      Throw
    Catch ex As System.Exception
      Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
    End Try

  End Sub
#End Region

End Class
