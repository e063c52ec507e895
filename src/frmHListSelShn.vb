' Lists food master rows from M_食品 for selection, filtered by management code, name, or group and
' code, and optionally by favourites. pri_blnManufactShnShow is decided in subOvrInitBefore from
' the key array. It then governs both the group list from fncOvrGetGunDt and the rows from
' subRead, which hide groups of 100 and above unless it is set. subRead builds a single WHERE
' string, reads the rows and fills spdList with a key column and a padded sort path.
' subButtonNew_Click opens the food master form for the entered group and code, then reloads the
' groups and rows.
Imports System.Windows.Forms

Public Class frmHListSelShn

    ''' <summary>
    ''' True when the caller passed more than one key element. Groups up to 999 are then allowed and
    ''' listed; otherwise only groups below 100 are.
    ''' </summary>
    Private pri_blnManufactShnShow As Boolean = False
#Region " 'ｺﾝｽﾄﾗｸﾀ "
    ''' <summary>
    ''' 食材選択フォームのコンストラクタ。
    ''' </summary>
    ''' <remarks>コンストラクタ。</remarks>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
#End Region '--- End of New

#Region " 'オーバーライドメソッド "
    Protected Overrides Sub subButtonNew_Click()
        Try
            'New(新規登録ボタンをクリック)ボタンを押した場合
            Dim blnReadSql As Boolean = False
            ' The entered group and code are copied into the key handed to the food master form.
            pro_srtPrmkey.shnGun = uscShnCd.Prp_uscGunValue
            pro_srtPrmkey.shnCode = uscShnCd.Prp_uscCodeValue
            ' Once subShowNextForm returns, the group list and rows are reloaded with the current
            ' filters. An empty management code is passed, so the name filter or the group and
            ' code filter applies.
            Call pro_clsCom.subShowNextForm(Me, clsShard.pub_ClassNameInfo.m_shn, pro_srtPrmkey, blnReadSql, True, True, True)
            Call subSetShnGn()  '食品群の設定の可能性あり
            Call subRead(uscShnCd.Prp_uscGunValue, uscShnCd.Prp_uscCodeValue, "", uscName.Prp_Text, chkUseFlg.Prp_Checked)


        Catch ctEx As clsShard.ThrowException
            ctEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub

    Protected Overrides Sub subOvrInitBefore()
        Try
            pri_blnManufactShnShow = False
            ' More than one element in prm_ary_key switches on the wider group range; Nothing or a
            ' single element keeps it off.
            If Not IsNothing(pro_srtPrmkey.prm_ary_key) AndAlso pro_srtPrmkey.prm_ary_key.Length > 1 Then
                pri_blnManufactShnShow = True
            End If

            If pri_blnManufactShnShow Then
                uscShnCd.Prp_GunMaxValue = 999
            Else
                uscShnCd.Prp_GunMaxValue = 99
            End If

            ' The flag and the group limit are set before the base initialisation runs.
            MyBase.subOvrInitBefore()

        Catch ctEx As clsShard.ThrowException
            ctEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub

    Protected Overrides Function fncOvrGetGunDt() As System.Data.DataTable
        'オーバーライド元にデータテーブルの形でわたしてください
        Dim strWhere As String = ""
        ' Applies the same below-100 rule as subRead, so the group list and the rows agree.
        If Not pri_blnManufactShnShow Then
            strWhere = "A.食品群<100"
        End If

        With pro_clsDb
            fncOvrGetGunDt = _
                 .fncGetTblData(clsEnum.e_data_kind.m_shokuhingun2, "食品群", strWhere, "M_食品", "", "", Nothing)
        End With

    End Function

    Protected Overrides Sub subRead(ByVal intShnGun As Integer, _
                      ByVal intShnCode As Integer, ByVal strKanriCode As String, _
                      ByVal strYobina As String, ByVal bolOkiniiri As Boolean)
        '行を追加する
        '選択パスの表示もする
        Try
            Dim clsCom As New clsCommon       'コモンクラス
            Dim clsDb As New clsDbMain        'DB用
            Dim strWhere As String = ""             'SQL用WH
            Dim strSortPass As String            'ソート用パス 

            strSortPass = ""
            strWhere = ""
            ' Only one filter source applies: a management code takes priority over a name, which
            ' takes priority over group and code.
            If Not (strKanriCode.Trim() = "") Then
                '2014-07-15-----------------------------------------
                strWhere += If(strWhere.Length > 0, " AND ", "") & _
                            "M_食品.管理コード LIKE '" & clsDb.fncStzSql(strKanriCode.Trim()).Replace("%", "％").Replace("_", "＿") & "%'"

            ElseIf Not (strYobina.Trim() = "") Then
                '2014-07-15-----------------------------------------
                strWhere += If(strWhere.Length > 0, " AND ", "")
                ' % and _ are replaced by their full-width forms so that typed input does not act
                ' as LIKE wildcards. The name matches anywhere in 呼び名 or ひらがな, whereas the
                ' management code matches only as a prefix.
                strWhere += String.Format("(M_食品.呼び名 + ' ' LIKE '%{0}%' OR M_食品.ひらがな + ' ' LIKE '%{0}%')", clsDb.fncStzSql(strYobina.Trim()).Replace("%", "％").Replace("_", "＿"))
            Else
                ' A group or code of 0 or less adds no condition. For example, group 3, code 0, no
                ' favourites and the flag off give M_食品.食品群= 3  AND M_食品.食品群 < 100.
                If 0 < intShnGun Then
                    '2014-07-15-----------------------------------------
                    strWhere += If(strWhere.Length > 0, " AND ", "") & _
                                "M_食品.食品群= " & intShnGun & " "
                End If
                If 0 < intShnCode Then
                    '2014-07-15-----------------------------------------
                    strWhere += If(strWhere.Length > 0, " AND ", "") & _
                                "M_食品.食品コード= " & intShnCode & ""
                End If
            End If

            If Not pri_blnManufactShnShow Then
                strWhere += (IIf(strWhere.Length > 0, " AND ", "")) & _
                            "M_食品.食品群 < 100 "
            End If

            ' When ticked, favourites are narrowed to flag 1; when unticked no condition is added,
            ' so rows with either flag are listed.
            If bolOkiniiri Then
                strWhere &= (IIf(strWhere.Length > 0, " AND ", "")) & _
                            "M_食品.お気に入りフラグ= " & _
                            CStr(IIf(bolOkiniiri = True, 1, 0)) & _
                            ""
            End If

            Using dtShn As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnMst3, "", strWhere, "", "", "", Nothing)   'DB読込用(食品パス)
                With spdList
                    ' The grid is sized to the row count and the count label is set before any
                    ' rows are written.
                    .subSetListDataInit(dtShn.Rows.Count, -1, 0, 0, .Prp_ColCnt - 1)
                    lblCnt.Text = "登録件数： " & dtShn.Rows.Count & "件"
                End With


                Dim strShnPass As String = ""                    '食品パス格納用
                For intFor As Integer = 0 To dtShn.Rows.Count - 1            '行数分(行)
                    ' Column 0 holds group, code and branch joined by tabs, serving as the row's
                    ' key.
                    With dtShn.Rows(intFor)
                        'spdListの0行目に引き渡すキー値を設定(開く時）
                        spdList.subSetText(intFor, 0, .Item("食品群") & vbTab & .Item("食品コード") & vbTab & .Item("食品枝番"))

                        '食品群,小間物の名称を設定
                        strSortPass = String.Format("{0,3}", .Item("食品群")) & "-"   '食品群のソート用
                        ' Group and code are right-aligned to width 3. A branch of _ means no
                        ' branch and pads two spaces, so group 4 code 12 gives "  4- 12  ", and
                        ' branch a gives "  4- 12-a".
                        strSortPass += String.Format("{0, 3}", .Item("食品コード"))
                        If .Item("食品枝番") = "_" Then
                            strSortPass += "  "
                        Else
                            strSortPass &= "-" & .Item("食品枝番")
                        End If

                        'パスの設定
                        spdList.subSetText(intFor, 1, strSortPass)
                        spdList.subSetText(intFor, 2, .Item("管理コード"))
                        spdList.subSetText(intFor, 3, .Item("呼び名"))
                        spdList.subSetText(intFor, 4, .Item("規格"))
                    End With
                Next
            End Using

        Catch ctEx As clsShard.ThrowException
            ctEx.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        Finally
            ' Clears the grid's processing flag whether or not the read succeeded.
            spdList.subSetExecFlg(False)                            '処理フラグを解除
        End Try


    End Sub

#End Region '--- End of　オーバーライドメソッド

End Class
