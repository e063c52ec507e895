''' <summary>
''' Collects a From/To range over two levels of classification (uscChoriDai, uscChoriSho) and, when
''' both uscChoriSho selectors agree, a range of ryori numbers, then generates SQL strings that copy
''' the matching ryori, food, nutrient and allergy rows to another database. The selection handlers
''' cascade: a uscChoriDai change reloads the uscChoriSho lists, and equal uscChoriSho values load
''' the uscRyori lists. A reversed range is repaired by copying From into To and re-running the same
''' handler. The handlers leave selector values and visibility behind, and fncGetRyoriWhere reads
''' them. The pre-execution check and the SQL builder both filter through fncGetRyoriWhere, so they
''' select the same rows.
''' </summary>
Public Class frmBaseDkSaveRyo

    ''' <summary> ﾌｫｰﾑ名称 </summary>
    Private pri_strGmnNm As String = "料理保存"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm
        ' pro_JikkouKind is cast to Integer and passed to subGetInsSqlVerTbl in
        ' fncOverGetMakeInsSql, so the version record carries this save kind.
        pro_JikkouKind = clsEnum.e_save_kind.ryo

    End Sub

    ''' <summary>
    ''' 「調理形態大分類」のComSelectedIndexChanged
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uscChoriDai_evtSelectedIndexChanged() Handles uscChoriDaiFrom.evtSelectedIndexChanged, uscChoriDaiTo.evtSelectedIndexChanged

        Try
            Dim intChoriDaiFrom As Integer = -1
            Dim intChoriDaiTo As Integer = -1
            Dim strChoriShoCmb As String = ""

            ' The values are compared as ordered positions; only a single-value range lets the
            ' uscChoriSho selectors show.
            If uscChoriDaiFrom.Prp_SelectedValue = uscChoriDaiTo.Prp_SelectedValue Then

                '同じ表示順の場合のみ、小を設定
                subSetEnabledChoriSho(True)

            ElseIf uscChoriDaiFrom.Prp_SelectedValue > uscChoriDaiTo.Prp_SelectedValue Then

                ' For a reversed range, To is raised to From (From 3, To 1 makes To 3) and the
                ' handler re-enters, taking the equal branch. The Exit Sub that follows stops this
                ' outer call from repeating that work.
                uscChoriDaiTo.Prp_SelectedValue = uscChoriDaiFrom.Prp_SelectedValue

                Call uscChoriDai_evtSelectedIndexChanged()

                Exit Sub

            Else

                '複数選択の場合は調理形態小分類が選択不可、料理も非表示


                subSetEnabledChoriSho(False)

                ' Hiding the ryori selectors matters later: fncGetRyoriWhere drops the
                ' ryori-number filter and fncOverGetMakeInsSql leaves the ryori texts out of the
                ' comment when uscRyoriFrom is not visible.
                subSetVisibleRyori(False)

            End If

            ' Element 0 of the fncGetChoriDaiSho result is parsed to Integer and set as the key
            ' that uscChoriShoFrom is loaded from.
            Dim strChoriDaiSho() As String = pro_clsCom.fncGetChoriDaiSho(uscChoriDaiFrom.Prp_SelectedValue)

            intChoriDaiFrom = Integer.Parse(strChoriDaiSho(0))

            pro_srtPrmkey.subSetPrmKey(intChoriDaiFrom)

            Call uscChoriShoFrom.subSetInit(pro_srtPrmkey)

            ' When the two values differ, the key is reset from the To value so uscChoriShoTo
            ' lists that category; when they are equal, both lists come from the same key.
            If uscChoriDaiFrom.Prp_SelectedValue <> uscChoriDaiTo.Prp_SelectedValue Then

                strChoriDaiSho = pro_clsCom.fncGetChoriDaiSho(uscChoriDaiTo.Prp_SelectedValue)

                intChoriDaiTo = CInt(strChoriDaiSho(0))

                pro_srtPrmkey.subSetPrmKey(intChoriDaiTo)

            End If

            Call uscChoriShoTo.subSetInit(pro_srtPrmkey)

            ' Setting To to its last item makes the range run to the end of the To list. Even
            ' while hidden, these uscChoriSho values become the BETWEEN bounds in
            ' fncGetRyoriWhere.
            Call uscChoriShoTo.cmbCom.subSelectedLastItem()

            ' If From and To now agree, for example when the list has one entry, the uscChoriSho
            ' handler is called directly so the ryori lists get loaded.
            If uscChoriShoFrom.Prp_SelectedValue = uscChoriShoTo.Prp_SelectedValue Then

                Call uscChoriSho_evtSelectedIndexChanged()

            End If

        Catch ex As clsShard.ThrowException
            ' A ThrowException passing through gains this type and method name through subAddKeiro
            ' and is rethrown; any other exception is wrapped into a new ThrowException with the
            ' same pair. Every method here follows this pattern.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 「調理形態小分類」のComSelectedIndexChanged
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uscChoriSho_evtSelectedIndexChanged() Handles uscChoriShoFrom.evtSelectedIndexChanged, uscChoriShoTo.evtSelectedIndexChanged

        Try

            Dim strChoriShoCmb As String = ""

            ' Only a single uscChoriSho value narrows to ryori: both parts returned by
            ' fncGetChoriDaiSho go into the two-argument subSetPrmKey, and both ryori lists load
            ' from it.
            If uscChoriShoFrom.Prp_SelectedValue = uscChoriShoTo.Prp_SelectedValue Then

                '同じ表示順の場合のみ、料理を設定

                Dim strChoriDaiSho() As String = pro_clsCom.fncGetChoriDaiSho(uscChoriShoFrom.Prp_SelectedValue)

                pro_srtPrmkey.subSetPrmKey(strChoriDaiSho(0), strChoriDaiSho(1))

                Call uscRyoriFrom.subSetInit(pro_srtPrmkey)

                Call uscRyoriTo.subSetInit(pro_srtPrmkey)

                ' With no ryori for that value, the w_no_ryori warning is shown and the method
                ' returns without touching ryori visibility.
                If uscRyoriFrom.cmbCom.Items.Count > 0 Then
                    Call subSetVisibleRyori(True)
                    ' To defaults to the last ryori, so the initial range runs to the end of the
                    ' list.
                    Call uscRyoriTo.cmbCom.subSelectedLastItem()
                Else
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_ryori, pro_strGmnNm)
                    Exit Sub
                End If

            ElseIf uscChoriShoFrom.Prp_SelectedValue > uscChoriShoTo.Prp_SelectedValue Then

                ' Same reversed-range repair as for uscChoriDai: To takes From's value and the
                ' handler re-runs with equal values.
                uscChoriShoTo.Prp_SelectedValue = uscChoriShoFrom.Prp_SelectedValue

                Call uscChoriSho_evtSelectedIndexChanged()

                Exit Sub

            Else

                '複数選択の場合は料理が非表示

                subSetVisibleRyori(False)

            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 「料理」のComSelectedIndexChanged
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub uscRyori_evtSelectedIndexChanged() Handles uscRyoriFrom.evtSelectedIndexChanged, uscRyoriTo.evtSelectedIndexChanged

        Try
            ' A reversed ryori range is only corrected here and nothing is reloaded, because
            ' fncGetRyoriWhere reads these values when execution starts.
            If uscRyoriFrom.Prp_SelectedValue > uscRyoriTo.Prp_SelectedValue Then
                uscRyoriTo.Prp_SelectedValue = uscRyoriFrom.Prp_SelectedValue
                Exit Sub
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 初期処理　ロード時の処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()

        Try

            ' The base initialisation runs first; both lower levels then start hidden until the
            ' uscChoriDai handler decides what to show.
            MyBase.subOvrInitBefore()

            Call subSetEnabledChoriSho(False)
            Call subSetVisibleRyori(False)

            ' Both uscChoriDai selectors load from the same pro_srtPrmkey. Putting To on its last
            ' item makes the default range cover the whole list.
            Call uscChoriDaiFrom.subSetInit(pro_srtPrmkey)
            Call uscChoriDaiTo.subSetInit(pro_srtPrmkey)
            Call uscChoriDaiTo.cmbCom.subSelectedLastItem()
            ' 大分類が1件のみの場合は選択変更イベントが起きないため、ここで小分類（抽出範囲）を設定
            If uscChoriDaiTo.cmbCom.Items.Count = 1 Then
                Call uscChoriDai_evtSelectedIndexChanged()
            End If

            uscFolderName.Prp_Text &= "の料理"

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 調理形態小分類の表示、非表示の制御
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetEnabledChoriSho(ByVal blnVisible As Boolean)

        Try

            ' This sets Visible rather than Enabled. fncOverGetMakeInsSql reads
            ' uscChoriShoFrom.Visible to decide whether the uscChoriSho texts go into the comment.
            uscChoriShoFrom.Visible = blnVisible
            uscChoriShoTo.Visible = blnVisible
            lblChoriShoKara.Visible = blnVisible

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 料理の表示、非表示の制御
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSetVisibleRyori(ByVal blnVisible As Boolean)

        Try

            ' fncGetRyoriWhere and fncOverGetMakeInsSql both read uscRyoriFrom.Visible, so this
            ' flag decides whether the ryori-number range filters the data and appears in the
            ' comment.
            uscRyoriFrom.Visible = blnVisible
            uscRyoriTo.Visible = blnVisible
            lblRyoriKara.Visible = blnVisible

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' 処理実行チェック　各フォームに記述する
    ''' </summary>
    ''' <returns>True：処理継続　False:処理中断</returns>
    ''' <remarks></remarks>
    Protected Overrides Function subOverExecBeforeChk() As Boolean

        ' A result of False stops execution. It stays False unless the query finds at least one
        ' row, and an exception is rethrown instead of returning.
        Dim blnRtn As Boolean = False

        Try

            Dim blnExist As Boolean = False

            Dim strSql As String = ""

            ' The M_料理 query uses the same join and filter as the save, so an empty result means
            ' nothing would be copied; the user then gets the w_no_ryori warning.
            strSql = "SELECT * FROM M_料理 " & System.Environment.NewLine
            strSql &= fncGetRyoriWhere("M_料理")

            Using dtb As DataTable = pro_clsDb.fncGetQueryData(strSql)

                If dtb.Rows.Count > 0 Then
                    blnExist = True
                End If

            End Using

            If blnExist Then
                blnRtn = True
            Else
                clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_ryori, pro_strGmnNm)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return blnRtn

    End Function

    ''' <summary>
    ''' バッチ実行時にINSERT文の配列を返す　各フォームに記述する
    ''' </summary>
    ''' <param name="prm_strDbConnTo">DB接続文字列</param>
    ''' <returns>INSERT文の配列</returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOverGetMakeInsSql(ByVal prm_strDbConnTo As String) As String()

        ' This stays Nothing when the total row count is zero.
        Dim strReturn() As String = Nothing

        Try

            Dim strMakeSql() As String = Nothing

            ' The statement array starts as Nothing and the index as -1. Both go to every helper
            ' below in call order, which sets the order of the generated statements.
            Dim intIndex As Integer = -1

            'コメント用文字列
            Dim strComment As String = ""

            '------保存テーブル準備処理------

            '開始調理形態大分類
            strComment = uscChoriDaiFrom.fncGetSelectedText

            '終了調理形態大分類
            strComment &= vbTab & uscChoriDaiTo.fncGetSelectedText

            '調理形態小分類が表示されていた場合
            If uscChoriShoFrom.Visible Then

                '開始調理形態小分類
                strComment &= vbTab & uscChoriShoFrom.fncGetSelectedText

                '終了調理形態小分類
                strComment &= vbTab & uscChoriShoTo.fncGetSelectedText

                '料理が表示されていた場合
                If uscRyoriFrom.Visible Then

                    '開始料理番号名
                    strComment &= vbTab & uscRyoriFrom.fncGetSelectedText

                    '終了料理番号名
                    strComment &= vbTab & uscRyoriTo.fncGetSelectedText

                End If

            End If

            ' strComment is tab-joined selector text: the two uscChoriDai texts, then the two
            ' uscChoriSho texts if visible, then the two ryori texts if those are also visible,
            ' giving 2, 4 or 6 fields. It goes to the version-table helper with uscComment's text
            ' and the save kind.
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.ver, strMakeSql, intIndex, CInt(pro_JikkouKind), uscComment.Prp_Text, strComment)
            Call subGetInsSqlSystemMst(prm_strDbConnTo, strMakeSql, intIndex)

            '------保存テーブル作成------
            Dim intAddCnt As Integer = 0 '追加件数
            Dim intCnt As Integer = 0 '保存レコード件数

            Dim strWhere As String = ""

            '料理
            strWhere = fncGetRyoriWhere("A")
            ' Each table call copies from pro_strDbConn toward prm_strDbConnTo with the given
            ' condition and returns a row count. Only this first count is appended to
            ' pro_strSaveCntMsg, while intCnt totals all of them.
            intAddCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ryo, strMakeSql, intIndex, strWhere)
            pro_strSaveCntMsg &= System.Environment.NewLine & "処理件数　：[" & intAddCnt & "] 件"
            intCnt += intAddCnt

            ' After a table's rows, the three-argument subGetInsSqlVerTbl is called with that
            ' table's id.
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_ryo, strMakeSql, intIndex)

            '料理名・説明
            strWhere = fncGetRyoriWhere("A")
            intAddCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ryo_mei, strMakeSql, intIndex, strWhere)
            intCnt += intAddCnt

            Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_ryo_mei, strMakeSql, intIndex)

            Dim strInnerBase As String = ""

            '食品、複合食品取得抽出条件
            strInnerBase = ""
            ' fncGetRyoriWhere returns text that is already formatted, so the only placeholders
            ' left in this template are the three {0} in the ON clause. The subquery yields
            ' distinct (食品群, 食品コード, 食品枝番) keys used by the selected ryori in M_料理明細.
            strInnerBase = "INNER JOIN ("
            strInnerBase &= "    SELECT DISTINCT 食品群, 食品コード, 食品枝番 "
            strInnerBase &= "    FROM M_料理明細 "
            strInnerBase &= "    " & fncGetRyoriWhere("M_料理明細")
            strInnerBase &= ") SH "
            strInnerBase &= "ON  {0}.食品群 = SH.食品群  "
            strInnerBase &= "AND {0}.食品コード = SH.食品コード "
            strInnerBase &= "AND {0}.食品枝番 = SH.食品枝番 "

            '複合食品
            '食品名・食品重量
            Dim strShnUnionSql1 As String = String.Format(strInnerBase, "A")
            ' String.Format with "A" turns the ON clause into "A.食品群 = SH.食品群" and so on, so
            ' m_shn_fukugo keeps only foods that the selected ryori reference.
            strWhere = strShnUnionSql1
            intAddCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn_fukugo, strMakeSql, intIndex, strWhere)
            intCnt += intAddCnt

            '食品
            '食品名・栄養成分
            Dim strShnUnionSql2 As String = String.Format(strInnerBase, "M_食品")

            Dim strShnUnionSql3 As String = String.Format(strInnerBase, "M_複合食品")
            ' The join is built twice, on M_食品 and on M_複合食品. fncGetArlJoinSql combines the pair,
            ' and the result filters m_shn. The same pair later feeds the nutrient and allergy
            ' tables.
            strWhere = fncGetArlJoinSql(strShnUnionSql2, strShnUnionSql3)
            intAddCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn, strMakeSql, intIndex, strWhere)
            intCnt += intAddCnt

            '栄養成分値
            Dim strSeibunSql As String = fncGetSeibunJoinSql(strShnUnionSql2, strShnUnionSql3)
            intAddCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn_sei, strMakeSql, intIndex, strSeibunSql)
            intCnt += intAddCnt

            'アレルギー
            strWhere = fncGetArlJoinSql(strShnUnionSql2, strShnUnionSql3)
            intAddCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ary_shn, strMakeSql, intIndex, strWhere)
            intCnt += intAddCnt

            '換算
            intAddCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ary_km, strMakeSql, intIndex, "")
            intCnt += intAddCnt

            ' A zero total returns Nothing, even though the version and system-master statements
            ' were already generated.
            If intCnt = 0 Then
                '保存件数が０件ならば配列をクリア
                strReturn = Nothing
            Else
                strReturn = strMakeSql
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return strReturn

    End Function

    ''' <summary>
    ''' データ抽出条件を返す
    ''' </summary>
    ''' <param name="prm_strTblNm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetRyoriWhere(ByVal prm_strTblNm As String) As String

        Dim strReturn As String = ""

        Try

            Dim strWhere As String = ""

            ' {0} is the caller's table name or alias, and {1}/{2} are the uscChoriSho From/To
            ' values. Rows must join to an M_調理形態 entry whose 表示順 is in that range and whose
            ' 調理形態小分類 is not 0. They must also match pro_srtPrmkey.shokusyu_kbn and have 代替番号 0.
            strWhere = "INNER JOIN " & System.Environment.NewLine
            strWhere &= "    (SELECT 調理形態大分類,調理形態小分類 FROM M_調理形態" & System.Environment.NewLine
            strWhere &= "         WHERE 表示順 BETWEEN {1} AND {2} " & System.Environment.NewLine
            strWhere &= "           AND 調理形態小分類 <> 0) TY" & System.Environment.NewLine
            strWhere &= " ON {0}.調理形態大分類 = TY.調理形態大分類 " & System.Environment.NewLine
            strWhere &= "AND {0}.調理形態小分類 = TY.調理形態小分類 " & System.Environment.NewLine
            strWhere &= "WHERE {0}.食種区分 = " & pro_srtPrmkey.shokusyu_kbn & System.Environment.NewLine
            strWhere &= "  AND {0}.代替番号 = 0" & System.Environment.NewLine

            If uscChoriShoFrom.Prp_SelectedValue = uscChoriShoTo.Prp_SelectedValue AndAlso _
               uscRyoriFrom.Visible Then

                ' The ryori filter is added only when the two uscChoriSho values agree and the
                ' ryori selectors are visible. From 101, To 105 appends "AND {0}.料理番号 BETWEEN 101
                ' AND 105", and {0} is filled in below.
                strWhere &= "AND {0}.料理番号 BETWEEN " & CStr(uscRyoriFrom.Prp_SelectedValue) & _
                            " AND " & uscRyoriTo.Prp_SelectedValue & System.Environment.NewLine

            End If

            ' With prm_strTblNm "A" and uscChoriSho values 3 and 7, the result contains "表示順
            ' BETWEEN 3 AND 7" and "A.調理形態大分類 = TY.調理形態大分類". The ryori numbers were concatenated
            ' earlier, so this call does not touch them.
            strWhere = String.Format(strWhere, prm_strTblNm, uscChoriShoFrom.Prp_SelectedValue, uscChoriShoTo.Prp_SelectedValue)

            strReturn = strWhere

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return strReturn

    End Function

End Class
