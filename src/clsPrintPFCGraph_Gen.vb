' Prints a graph report for one set of conditions. subSetCondition must run before printing,
' because the base class's init step reads the school number it stores and every later step reads
' the stored conditions. The init step then fetches the facility category name. The header step
' writes the date, number, branch name and that facility name. The data step reads T_献立基本料理 rows
' for the conditions and adds up the nutrition array once per distinct 献立番号. It then hands the
' totals and the count to subCalcRation, subSetGraphData and subOutputData. Each method wraps
' errors in clsShard.ThrowException and adds its own class and method to the exception's route.
Option Explicit On
Public Class clsPrintPFCGraph_Gen
    Inherits clsPrintPFCGraph

    'プライベート変数
    Private pri_srtCdtn As srtCdtn
    ''' <summary>
    ''' Stays "" until fncOvrInitBefore succeeds. The header prints it at column 14 of row 4.
    ''' </summary>
    Private pri_strSstKbnNm As String = ""

    ''' <summary>
    ''' 構造体　：検索条件
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtCdtn
        ''' <summary>
        ''' The numbers of srtKonGen and srtEda, together with strDate and intKonNo, filter both the
        ''' SQL and the per-menu nutrition lookup. Of the name fields, only srtEda.strNm reaches the
        ''' header.
        ''' </summary>
        Dim srtKonGen As clsBasePrint.CdtnSub_No
        Dim srtSchool As clsBasePrint.CdtnSub_No
        Dim srtEda As clsBasePrint.CdtnSub_No
        Dim strDate As String
        Dim intKonNo As Integer
    End Structure

    '------------------------------------------------------------------------------------------------------------------------
    '　機能：コンストラクタ
    ' 引数：prm_form   :フォーム
    '     ：prm_Scale  :プレビュ画面の表示倍率
    '     ：pri_paperKind : 用紙種類
    '　戻値：なし
    '------------------------------------------------------------------------------------------------------------------------
    Public Sub New(ByVal prm_form As frmBaseOrg, ByVal prm_scale As Integer, ByVal pri_paperKind As clsEnum.e_youshi, ByVal prm_srtPrmkey As clsShard.srtPrmKey, ByVal prm_clsDb As clsDbMain)
        ' All arguments go unchanged to the base class, which holds the form, DB and key state
        ' used through the pro_ members.
        MyBase.New(prm_form, prm_scale, pri_paperKind, prm_srtPrmkey, prm_clsDb)
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '　機能：条件セット
    ' 引数：
    '　戻値：なし
    '------------------------------------------------------------------------------------------------------------------------
    Public Sub subSetCondition(ByVal prm_intKonGenNo As Integer, ByVal prm_strKonGenNm As String, _
                         ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                         ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                         ByVal prm_strDate As String, ByVal prm_intKonNo As Integer)

        ' Each call overwrites every stored condition, so the last call before printing wins.
        pri_srtCdtn.srtKonGen.intNo = prm_intKonGenNo
        pri_srtCdtn.srtKonGen.strNm = prm_strKonGenNm
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm
        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm
        pri_srtCdtn.strDate = prm_strDate
        pri_srtCdtn.intKonNo = prm_intKonNo

        ' The school number is also copied to the base field pro_intSstNo, which fncOvrInitBefore
        ' reads to find the facility category name.
        pro_intSstNo = prm_intSchoolNo

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '　機能：印刷前の初期設定前クラスの初期設定
    ' 引数：
    '　戻値：True:印刷 False:キャンセル
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            'まず基底クラスの初期処理
            Dim blnRtn As Boolean = MyBase.fncOvrInitBefore
            ' A False from the base means cancel, so it is returned as is and the name lookup is
            ' skipped.
            If blnRtn = False Then
                Return blnRtn
            End If

            ' Runs only after the base init has succeeded, and looks up the name from the school
            ' number set in subSetCondition.
            pri_strSstKbnNm = pro_clsPrintFunc.fncGetSstKbnNm(pro_intSstNo)

            Return True

        Catch exNoProc As clsShard.ThrowException
            ' The exception is already wrapped, so only this class and method are added to its
            ' route before rethrowing it unchanged.
            exNoProc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with its message and kept as the inner exception, so
            ' callers only see clsShard.ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '------------------------------------------------------------------------------------------------------------------------
    '　機能：ヘッダーアイテムセット
    ' 引数：
    '　戻値：なし
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrHeadItemSet()

        Try
            Dim intRow As Integer
            Dim strItemSet As String

            'タイトル
            intRow = 1
            ' The title goes at column 14 of row 1 with empty text.
            subHeadItemSetTitle(14, intRow, "")

            '２行目
            intRow = 3
            '日付
            subHeadItemSetItem(1, intRow, pro_clsDate.fncGetYmdJp(pri_srtCdtn.strDate, True, True), False)
            '回数
            strItemSet = "No:" & CType(pri_srtCdtn.intKonNo, String)
            ' The number is printed with a "No:" prefix, so intKonNo 3 shows "No:3" at column 3 of
            ' row 3.
            subHeadItemSetItem(3, intRow, strItemSet, False)

            '3行目
            intRow = 4
            '原案所有者名
            subHeadItemSetItem(1, intRow, "", False)
            '献立名
            strItemSet = "原案献立"
            ' This header text is fixed and does not depend on the conditions.
            subHeadItemSetItem(7, intRow, strItemSet, False)
            '枝番名
            subHeadItemSetItem(9, intRow, pri_srtCdtn.srtEda.strNm, False)
            '施設
            subHeadItemSetItem(14, intRow, pri_strSstKbnNm, False)
            '印刷日付
            subHeadItemSetPrintDate(25, intRow)

        Catch exNoProc As clsShard.ThrowException
            exNoProc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '　機能：データ取得
    ' 引数：
    '　戻値：取得データ
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            Dim strSql As String = ""

            ' Builds only the conditions part of a query, with {0} to {5} as placeholders that
            ' String.Format fills in below.
            strSql = "T_献立基本料理.献立原案番号 =  {0} " & System.Environment.NewLine
            strSql &= "AND T_献立基本料理.献立年月 = '{1}' " & System.Environment.NewLine
            strSql &= "AND T_献立基本料理.時間区分 = {2} " & System.Environment.NewLine
            strSql &= "AND T_献立基本料理.食種区分 = {3} " & System.Environment.NewLine
            strSql &= "AND T_献立基本料理.献立枝番 = {4} " & System.Environment.NewLine
            strSql &= "AND T_献立基本料理.献立番号 = {5} " & System.Environment.NewLine

            ' Only the date is placed inside quotes, so its single quotes are doubled; for example
            ' O'x becomes O''x. The time and meal-type values come from base fields pro_timeKbn
            ' and pro_shokushuKbn.
            strSql = String.Format(strSql, pri_srtCdtn.srtKonGen.intNo, Replace(pri_srtCdtn.strDate, "'", "''"), pro_timeKbn, pro_shokushuKbn, pri_srtCdtn.srtEda.intNo, pri_srtCdtn.intKonNo)

            ' The conditions and pro_strTblNm_Pre are passed with data kind p_Print6 against the
            ' main DB, and the resulting table is returned directly.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print6, "", strSql, pro_strTblNm_Pre, "", "", clsEnum.e_db_kind.p_Main)

        Catch exNoProc As clsShard.ThrowException
            exNoProc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    '------------------------------------------------------------------------------------------------------------------------
    '　機能：データのセット
    ' 引数：
    '　戻値：なし
    '------------------------------------------------------------------------------------------------------------------------
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try
            Dim intKonCnt As Integer = 0
            Dim intKonNoBackup As Integer = -1

            ' Holds one running total per nutrition item, pro_intEiyoCnt entries, starting at
            ' zero.
            Dim dblTotalNetu(pro_intEiyoCnt - 1) As Double


            For intLoop As Integer = 0 To prm_dt.Rows.Count - 1

                Dim dr As DataRow = prm_dt.Rows(intLoop)

                ' A value that cannot be converted to Integer throws here, and the error is
                ' wrapped by the handler at the end.
                Dim intKonNo As Integer = Integer.Parse(dr("献立番号"))

                ' Totals are added only when 献立番号 changes from the previous row, so rows must be
                ' grouped by number. For example, numbers 5,5,7 add two menus with a count of 2,
                ' but 5,7,5 add three with a count of 3.
                If intKonNo <> intKonNoBackup Then

                    '献立の栄養価取得
                    subGetKonEiyo(intKonNo, dblTotalNetu)

                    '献立数のカウントUP
                    intKonCnt += 1

                    '献立番号の退避
                    intKonNoBackup = intKonNo

                End If


                ' On False the sub returns at once, so ratio, graph and output are all skipped.
                ' With an empty table the loop never runs, and zero totals with a count of 0 go
                ' straight to subCalcRation.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

            '1食当たりの割合を求める
            subCalcRation(dblTotalNetu, intKonCnt)

            'グラフデータセット
            subSetGraphData()

            '出力データ設定
            subOutputData()

        Catch exNoProc As clsShard.ThrowException
            exNoProc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------------------
    '　機能：献立の栄養価取得
    ' 引数：
    '　戻値：なし
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub subGetKonEiyo(ByVal prm_intKonNo As Integer, ByRef prm_dblTotalNetu() As Double)

        ' Fetches one menu's nutrition array using the same conditions as the SQL plus this menu
        ' number. pro_sys_inf.netu and pro_strTblNm_Pre are passed through from the base.
        Try

            ' 栄養価取得
            Dim dblEiyokaArry() As Double = pro_clsCom.fncGetGenEiyoka(pro_srtEiyoInfo,
                                                pri_srtCdtn.srtKonGen.intNo, pri_srtCdtn.strDate, pro_timeKbn, pro_shokushuKbn,
                                                pri_srtCdtn.srtEda.intNo, prm_intKonNo, -1, pro_sys_inf.netu, 0, pro_strTblNm_Pre, 0, 1)

            '１献立当たりの全体の栄養価を加算する
            For intLoop As Integer = 0 To pro_intEiyoCnt - 1
                ' Adds element by element into the caller's array and reads only the first
                ' pro_intEiyoCnt entries of the fetched array, so that array must have at least
                ' that many.
                prm_dblTotalNetu(intLoop) += dblEiyokaArry(intLoop)
            Next

        Catch exNoProc As clsShard.ThrowException
            exNoProc.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub
End Class
