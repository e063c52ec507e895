' Builds the INSERT statements for saving food data, either for a range of foods (group, code and
' branch) or for all foods. The radio handler keeps pro_JikkouKind and whether the code control is
' enabled in step with each other, and subOvrInitAfter calls it with 0 so the form opens in range
' mode. When the save flow calls fncOverGetMakeInsSql, it builds the range condition twice with
' fncGetShnWhere: first with alias A., then with real table names. It hands each condition to the
' inherited SQL builders and uses it for the count message from fncGetCount.
Option Strict On
Option Explicit On

Imports ComCalLib.clsShard

''' <summary>
''' 食品保存
''' </summary>
''' <remarks></remarks>
Public Class frmBaseDkSaveShn
    Inherits frmBaseDkSaveOrg

#Region "変数"
    ''' <summary>ThrowException発生時の画面名用</summary>
    Private pri_strGmnNm As String = "食品保存"
#End Region

#Region "列挙体"
    ''' <summary>
    ''' 食品指定の種類
    ''' </summary>
    Private Enum e_opt_save As Integer
        ''' <summary>
        ''' Both values are compared with uscSaveSitei's selected button index, so they must equal
        ''' those button positions.
        ''' </summary>
        shn = 0     '食品コード指定
        all = 2     '全ての食品
    End Enum

#End Region

#Region "■■■ 初期処理 ■■■"

    ''' <summary>
    ''' コンストラクタ　：　初期処理
    ''' </summary>
    Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pro_strGmnNm = pri_strGmnNm
        ' Range mode is the starting kind; the radio handler switches between shn1 and shn2
        ' afterwards, and this value is written into the ver record.
        pro_JikkouKind = clsEnum.e_save_kind.shn1

    End Sub

#End Region

#Region "■■■ Controlイベント ■■■"

    ''' <summary>
    ''' 食品コードボタンイベント
    ''' </summary>
    ''' <param name="fromTo"></param>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscShnCode_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscShnCode.evtBtnClick
        Try
            ' Only the clicked side is copied into prmkey. A group of 0 leaves prmkey untouched,
            ' and a code is copied only together with a positive group.
            If fromTo = clsEnum.e_from_to.date_from Then
                If Me.uscShnCode.Prp_FromGunValue > 0 Then
                    prmkey.shnGun = uscShnCode.Prp_FromGunValue
                    If Me.uscShnCode.Prp_FromCodeValue > 0 Then
                        prmkey.shnCode = uscShnCode.Prp_FromCodeValue
                    End If
                End If
            Else
                If Me.uscShnCode.Prp_ToGunValue > 0 Then
                    prmkey.shnGun = uscShnCode.Prp_ToGunValue
                    If Me.uscShnCode.Prp_ToCodeValue > 0 Then
                        prmkey.shnCode = uscShnCode.Prp_ToCodeValue
                    End If
                End If
            End If
        Catch ex As ThrowException
            ' ThrowExceptions are shown with their own class, method and note; any other exception
            ' is first wrapped for this method and shown with "なし" as the note.
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim objEx As New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            objEx.subErrMsgDisp(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")

        Finally
            ' Runs whether or not an error was shown, so the cursor is never left in another state
            ' by this handler.
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    ''' <summary>
    ''' 食品コードリストイベント
    ''' </summary>
    ''' <param name="prmkey"></param>
    ''' <remarks></remarks>
    Private Sub uscShnCode_evtSelected(ByRef prmkey As clsShard.srtPrmKey) Handles uscShnCode.evtSelected
        Try

        Catch ex As ThrowException
            ex.subErrMsgDisp(ex.strClassName, ex.strMethodName, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, ex.strBiko)

        Catch ex As Exception
            Dim objEx As New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            objEx.subErrMsgDisp(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, pro_strGmnNm, ex.Message, MessageBoxIcon.Error, "なし")

        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub
    ''' <summary>
    ''' 保存対象条件ラジオボタンイベント
    ''' </summary>
    ''' <param name="prm_Index"></param>
    ''' <remarks></remarks>
    Private Sub uscSaveSitei_evtCheckedChanged(ByVal prm_Index As Integer) Handles uscSaveSitei.evtCheckedChanged
        ' Index 0 selects a code range (shn1); any other index gives shn2.
        pro_JikkouKind = If(prm_Index = 0, clsEnum.e_save_kind.shn1, clsEnum.e_save_kind.shn2)
        pro_clsCom.subRedraw(Me, True)
        Select Case prm_Index
            Case e_opt_save.shn
                Me.uscShnCode.Enabled = True
            Case e_opt_save.all
                Me.uscShnCode.Enabled = False
        End Select
        pro_clsCom.subRedraw(Me, False)
    End Sub

#End Region

#Region "■■■ オーバーライド ■■■"


    ''' <summary>
    ''' 前処理：　画面初期化
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitBefore()
        Try
            MyBase.subOvrInitBefore()

            ' Base initialization has already run, and this hands pro_srtPrmkey to the code
            ' control.
            Call Me.uscShnCode.subSetInit(Me.pro_srtPrmkey)

            ' &= appends, so the suffix would repeat if this ran more than once on the same form.
            Me.uscFolderName.Prp_Text &= "の食品"

        Catch ex As ThrowException
            ' ThrowExceptions get this method added to their route and are rethrown; other
            ' exceptions are wrapped into a ThrowException for this method, leaving display to the
            ' caller.
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' 後処理：　画面初期化
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrInitAfter()
        'フォームの表示
        Call uscSaveSitei_evtCheckedChanged(0)
    End Sub

    ''' <summary>
    ''' オーバライドエラーチェック
    ''' </summary>
    ''' <returns>True:正常　False:エラー</returns>
    ''' <remarks></remarks>
    Protected Overrides Function subOverExecBeforeChk() As Boolean
        subOverExecBeforeChk = False
        Try

            ' No checks are made here: reaching this line reports success, and failures leave as
            ' exceptions rather than as False.
            subOverExecBeforeChk = True

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        Finally
        End Try
    End Function

    ''' <summary>
    ''' オーバーライドinsert文作成処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOverGetMakeInsSql(ByVal prm_strDbConnTo As String) As String()
        fncOverGetMakeInsSql = Nothing
        Try
            'ローカル変数宣言
            Dim strRets() As String = Nothing   '返却用insert文
            ' -1 together with a Nothing array means no statements yet; the same array and index
            ' go to every builder call below.
            Dim intRetsCnt As Integer = -1      '返却用insert文INDEX
            Dim rtnCnt As Integer               '1テーブルでのinsert件数
            Dim CntTotal As Integer             '処理トータル件数
            ' Stays "" in all-foods mode, so the ver record then carries no range.
            Dim strPrmKey As String = ""        '各ディレクトリ）作成する情報
            Dim strShnWhere As String = ""      '食品群・食品コード条件
            Dim strFkShnWhere As String = ""    '食品群・食品コード条件
            Dim strArlWhere As String = ""      '食品群・食品コード条件
            Dim strSeibunWhere As String = ""   '成分値群・食品コード条件
            rtnCnt = 0
            CntTotal = 0

            '食品群・食品コード条件作成
            If Me.uscSaveSitei.Prp_BtnSelectedIdx = e_opt_save.shn Then

                '食品保存時：各ディレクトリ）用作成Where条件
                strPrmKey = Me.uscShnCode.Prp_FromGunValue & vbTab &
                            Me.uscShnCode.Prp_FromCodeValue & vbTab &
                            Me.uscShnCode.Prp_FromEdaValue & vbTab &
                            Me.uscShnCode.Prp_ToGunValue & vbTab &
                            Me.uscShnCode.Prp_ToCodeValue & vbTab &
                            Me.uscShnCode.Prp_ToEdaValue


                '食品のWHERE作成
                strShnWhere = fncGetShnWhere("A.")
                ' Only strFkShnWhere is used with the A. alias, by the m_shn_fukugo copy; both
                ' conditions are rebuilt with table names before the other copies.
                strFkShnWhere = fncGetShnWhere("A.")

            End If

            'INSERT対象:ver
            Call subGetInsSqlSystemMst(prm_strDbConnTo, strRets, intRetsCnt)

            '各ディレクトリ）data.agpの【ver】テーブルレコード作成
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.ver, strRets, intRetsCnt, CType(Me.pro_JikkouKind, Integer), Me.uscComment.Prp_Text, strPrmKey)

            'INSERT対象:m_shn
            '各ディレクトリ）data.agpの【m_shn】テーブルレコード作成
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn, strRets, intRetsCnt, 0, "", "")

            'INSERT対象:m_shn_fukugo
            '各ディレクトリ）data.agpの【m_shn_fukugo】テーブルレコード作成
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn_fukugo, strRets, intRetsCnt, 0, "", "")
            'INSERT対象:m_shn_sei
            '各ディレクトリ）data.agpの【m_shn_sei】テーブルレコード作成
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_shn_sei, strRets, intRetsCnt, 0, "", "")

            'INSERT対象:m_ary_shn
            '各ディレクトリ）data.agpの【m_ary_shn】テーブルレコード作成
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_ary_shn, strRets, intRetsCnt, 0, "", "")
            'INSERT対象:m_ary_km
            '各ディレクトリ）data.agpの【m_ary_km】テーブルレコード作成
            Call subGetInsSqlVerTbl(clsEnum.e_tblId.m_ary_km, strRets, intRetsCnt, 0, "", "")

            'INSERT対象:m_shn_fukugo
            rtnCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn_fukugo, strRets, intRetsCnt, strFkShnWhere, False, "")
            ' Only counts from fncGetInsSqlAnyTbl are summed; the system-master and ver statements
            ' do not add to CntTotal.
            CntTotal += rtnCnt

            ' The count query reads FROM M_食品 without an alias, so the prefix must be the table
            ' name. In all-foods mode both conditions stay "", so nothing is filtered.
            If Me.uscSaveSitei.Prp_BtnSelectedIdx = e_opt_save.shn Then
                '食品保存時：食品マスタのWHERE作成
                strShnWhere = fncGetShnWhere("M_食品.")
                strFkShnWhere = fncGetShnWhere("M_複合食品.")
            End If
            Me.pro_strSaveCntMsg = Me.pro_strSaveCntMsg & System.Environment.NewLine & "処理件数　：[" & fncGetCount(strShnWhere) & "] 件"
            ' Built the same way as strArlWhere below, so m_shn and m_ary_shn are filtered by the
            ' same joined condition.
            Dim strArlKmWhere As String = fncGetArlJoinSql(strShnWhere, strFkShnWhere)
            'INSERT対象:m_shn
            rtnCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn, strRets, intRetsCnt, strArlKmWhere, False, "")
            CntTotal += rtnCnt

            'INSERT対象:m_shn_sei
            strSeibunWhere = fncGetSeibunJoinSql(strShnWhere, strFkShnWhere)
            rtnCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_shn_sei, strRets, intRetsCnt, strSeibunWhere, False, "")
            CntTotal += rtnCnt

            'INSERT対象:m_ary_shn
            strArlWhere = fncGetArlJoinSql(strShnWhere, strFkShnWhere)
            rtnCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ary_shn, strRets, intRetsCnt, strArlWhere, False, "")
            CntTotal += rtnCnt
            'INSERT対象:m_ary_km
            rtnCnt = fncGetInsSqlAnyTbl(pro_strDbConn, prm_strDbConnTo, clsEnum.e_tblId.m_ary_km, strRets, intRetsCnt, "", False, "")
            ' m_ary_km is copied with an empty condition, so it is never narrowed to the chosen
            ' foods.
            CntTotal += rtnCnt

            ' If every table copy reports zero rows, Nothing is returned and the statements
            ' already collected are dropped as well.
            If CntTotal = 0 Then
                Return Nothing
            Else
                Return strRets
            End If


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        Finally
        End Try

    End Function


#End Region

#Region "■■■ 機能 ■■■"


    ''' <summary>
    ''' 食品コードWHERE条件
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetShnWhere(Optional ByVal prm_strAsTblNm As String = "") As String
        fncGetShnWhere = ""

        Try
            '食品コード条件作成
            Dim strShnCode As String = ""
            ' Pads each number to three digits in SQL. Group 1 gives '0001', LEN is 1, and
            ' SUBSTRING from 2 for 3 gives '001'. Code 23 gives '00023', and from 3 it gives
            ' '023'. The branch text is appended, giving '001023' plus the branch.
            strShnCode = "(SUBSTRING('000' + CAST({0}食品群 AS nvarchar(3)), LEN({0}食品群) + 1, 3) " & System.Environment.NewLine
            strShnCode &= "+ SUBSTRING('000' + CAST({0}食品コード AS nvarchar(3)), LEN({0}食品コード) + 1, 3)  " & System.Environment.NewLine
            strShnCode &= "+ {0}食品枝番) " & System.Environment.NewLine

            ' Padding must match the SQL side: group 1, code 23 gives '001023', then the branch
            ' text. PadLeft never truncates, so group or code must stay within three digits for
            ' the keys to line up.
            ' 開始側の枝番 "_"（枝番なし）は最も小さい枝番なので、開始キーには付けない（枝番が空の食品も範囲に入る）
            Dim strStartKey As String = Me.uscShnCode.Prp_FromGunValue.ToString.PadLeft(3, "0"c) &
                        Me.uscShnCode.Prp_FromCodeValue.ToString.PadLeft(3, "0"c) &
                        Me.uscShnCode.Prp_FromEdaValue.Replace("'", "''").Replace("_", "")
            ' Unlike the start key, the end key keeps "_". With from and to both 1/23/"_", the
            ' start is '001023' and the end is '001023_', so a food whose branch is empty falls
            ' inside the range. Doubling single quotes keeps the branch inside one SQL string
            ' literal.
            Dim strEndKey As String = Me.uscShnCode.Prp_ToGunValue.ToString.PadLeft(3, "0"c) &
                        Me.uscShnCode.Prp_ToCodeValue.ToString.PadLeft(3, "0"c) &
                        Me.uscShnCode.Prp_ToEdaValue.Replace("'", "''")

            Dim strShnWhere As String = ""
            strShnWhere = " WHERE " & System.Environment.NewLine
            ' The key is compared as a string, not a number, which is why both sides need the same
            ' fixed-width padding.
            strShnWhere &= strShnCode & " >= '" & strStartKey & "' " & System.Environment.NewLine
            strShnWhere &= " AND " & System.Environment.NewLine
            strShnWhere &= strShnCode & " <= '" & strEndKey & "' " & System.Environment.NewLine

            'テーブル別名を付加
            strShnWhere = String.Format(strShnWhere, prm_strAsTblNm)

            ' String.Format has filled every {0} with the prefix, so "M_食品." yields M_食品.食品群; the
            ' default "" leaves the bare column names.
            Return strShnWhere
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        Finally
        End Try

    End Function

    ''' <summary>
    ''' 件数カウント
    ''' </summary>
    ''' <param name="prm_strWhere"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetCount(ByVal prm_strWhere As String) As Integer
        ' Stays 0 only if the query never runs; errors are rethrown rather than returned as 0.
        fncGetCount = 0
        Try
            Dim strSQL As String = ""
            strSQL &= "SELECT COUNT(*) AS 件数 " & System.Environment.NewLine
            strSQL &= " FROM M_食品 " & System.Environment.NewLine
            strSQL &= " {0}"
            ' prm_strWhere must be "" or a complete " WHERE ..." clause whose columns resolve
            ' against M_食品.
            Using ds As DataTable = pro_clsDb.fncGetQueryData(String.Format(strSQL, prm_strWhere))
                ' COUNT(*) with no GROUP BY always returns exactly one row, so Rows(0) exists even
                ' when nothing matches (the value is then 0).
                fncGetCount = CInt(ds.Rows(0)("件数"))
            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")

        End Try
    End Function

#End Region

End Class
