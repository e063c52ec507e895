' Builds SQL WHERE fragments and runs lookups against the main database for print processing:
' food-composition codes and base values, menu day and item counts, meal-count existence checks,
' time-division names, and facility food-type and resident counts. Every query goes through the
' clsDbMain object taken from the clsBasePrint passed to the constructor. Each query picks its
' table or view by a clsEnum.e_data_kind value and receives a WHERE string assembled here. The
' counting methods build on fncGetSqlWhere, whose Integer overload turns a single time division
' into the array form before the shared clause logic runs. fncGetKonMeisaiCnt adds the dish count
' from fncGetRyoCnt to its own food-row count. Every method with a Try block handles errors the
' same way: a clsShard.ThrowException gets the current method appended to its route and is
' rethrown, and any other exception is wrapped in a new one.
Option Explicit On
Option Strict On

Imports System.Windows.Forms

''' <summary>
''' Extends clsPrintFunc with database-backed helpers; the base constructor receives the same
''' clsBasePrint, and inherited members such as fncGetWhereShnKey, pro_strKonKind and
''' subCalcSesshuRyouExec are used by the methods here.
''' </summary>
Public Class clsHPrintFunc
    Inherits clsPrintFunc

    ''' <summary>
    ''' Database access object used by every query in this class; it is assigned only in the
    ''' constructor, so all methods depend on the constructor having run with a clsBasePrint that
    ''' supplies it through fncGetClsDb.
    ''' </summary>
    Private pri_clsDb As clsDbMain

#Region "コンストラクタ"
    ''' <summary>
    '''  コンストラクタ
    ''' </summary>
    ''' <param name="prm_clsBasePrint"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_clsBasePrint As clsBasePrint)
        MyBase.New(prm_clsBasePrint)
        ' Taken after the base constructor has run and never reassigned afterwards.
        Me.pri_clsDb = prm_clsBasePrint.fncGetClsDb()
    End Sub
#End Region

#Region "栄養秤量量計算処理 Sub subCalcSesshuRyou()"
    ''' <summary>
    ''' 栄養秤量量計算
    ''' </summary>
    ''' <param name="prm_ListShnKsi"></param>
    ''' <param name="prm_srtShnKey"></param>
    ''' <param name="prm_decHitoriG"></param>
    ''' <param name="prm_intShnKsiCd"></param>
    ''' <param name="prm_decModoshi"></param>
    ''' <remarks></remarks>
    Public Sub subCalcSesshuRyou(ByRef prm_ListShnKsi As Hashtable _
                               , ByVal prm_srtShnKey As clsBasePrint.srtShnKey _
                               , ByVal prm_decHitoriG As Decimal _
                               , ByVal prm_intShnKsiCd As Integer _
                               , ByVal prm_decModoshi As Decimal _
                               , ByVal prm_intFukugouFlg As Integer _
                               , ByVal prm_intShnKsiGrpCd As Integer _
                               )
        ' Forwards to subCalcSesshuRyouExec with the food-composition group fixed to shnksi and
        ' with -1, Nothing and True for the arguments this wrapper does not expose; the hashtable
        ' is passed on by reference, so whatever that routine does to it is seen by the caller.
        Call subCalcSesshuRyouExec(clsEnum.e_shnkousei_grp.shnksi, prm_ListShnKsi, prm_srtShnKey _
                          , prm_decHitoriG, prm_intShnKsiCd, prm_decModoshi, prm_intFukugouFlg _
                          , -1, Nothing, True, prm_intShnKsiGrpCd)
    End Sub
#End Region

#Region "食品構成コード取得"
    ''' <summary>
    ''' 食品構成コード取得
    ''' </summary>
    ''' <param name="prm_intGrpCd"></param>
    ''' <param name="prm_srtShnKey"></param>
    ''' <param name="prm_intShnKsiCd"></param>
    ''' <param name="prm_intShnKsiGrpCd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncGetShnKsiCd(ByVal prm_intGrpCd As clsEnum.e_shnkousei_grp _
                                                , ByVal prm_srtShnKey As clsBasePrint.srtShnKey _
                                                , ByRef prm_intShnKsiCd As Integer _
                                                , ByVal prm_intShnKsiGrpCd As Integer _
                                                ) As Integer
        ' Looks up the food-composition code assigned to a food key within one composition group
        ' and writes it to prm_intShnKsiCd, or -1 when no assignment row exists. The found flag is
        ' returned as an Integer, and VB converts True to -1 and False to 0. A match therefore
        ' returns -1 and no match returns 0, so callers must test for non-zero rather than for 1.
        Try
            Dim W_blnFindFlg As Boolean = False
            Dim W_intRtnCd As Integer = -1
            Dim W_strWhere As String = ""

            W_strWhere = fncGetWhereShnKey()
            ' The shared key condition is written with a TBL. qualifier; stripping it leaves bare
            ' column names for the m_shnksi_wariate query.
            W_strWhere = W_strWhere.Replace("TBL.", "")
            ' Placeholders 0, 1 and 2 receive the key's group number, code and branch in that
            ' order; only the string branch is passed through fncStzSql before insertion.
            W_strWhere = String.Format(W_strWhere _
                              , prm_srtShnKey.intGun _
                              , prm_srtShnKey.intCode _
                              , pri_clsDb.fncStzSql(prm_srtShnKey.strEda))

            Dim W_strWhereGrp As String = " AND 食品構成グループコード = {0} "
            ' The group condition is appended after the key condition, narrowing the match to one
            ' composition group; for example group 3 appends " AND 食品構成グループコード = 3 ".
            W_strWhere += String.Format(W_strWhereGrp, prm_intShnKsiGrpCd)

            Using W_dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnksi_wariate, "", W_strWhere, "", "", "", clsEnum.e_db_kind.main)
                If W_dt.Rows.Count > 0 Then
                    Dim W_strCol As String = "食品構成コード"
                    ' Only the first row is read; if several assignment rows match, the rest are
                    ' ignored, and which one comes first depends on the order the query returns.
                    W_intRtnCd = Integer.Parse(CStr(W_dt.Rows(0).Item(W_strCol)))
                    W_blnFindFlg = True
                End If
            End Using
            prm_intShnKsiCd = W_intRtnCd
            Return CInt(W_blnFindFlg)

        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' Rethrowing with a bare Throw keeps the original stack, while the route list grows by
            ' one entry for each method the exception passes through.
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped once here, with the original kept as the inner
            ' exception, so callers further up only have to handle clsShard.ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex _
                                                    , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                                    , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function
#End Region

#Region "テーブル更新用使用日Where句作成"
    ''' <summary>
    ''' Builds a WHERE clause on the use date (使用日) for the table named in prm_strTblNm, with every
    ''' column qualified by that name and every fragment ending in a newline. The optional filters
    ''' use sentinels: -2 drops the condition, and a real value (1 or more for food type, 0 or more
    ''' for branch) gives an equality. Any other value, including the default -1, gives a catch-all
    ''' range test. Dates are inserted between quotes exactly as given, so they must already be in
    ''' the form the database compares.
    ''' </summary>
    Public Function fncGetSqlWhereUseDate(ByVal prm_strTblNm As String _
                                        , ByVal prm_strUseDateS As String _
                                        , ByVal prm_strUseDateE As String _
                                        , ByVal prm_intShisetsuNo As Integer _
                                        , Optional ByVal prm_intShokushuKbn As Integer = -1 _
                                        , Optional ByVal prm_intEda As Integer = -1 _
                                        , Optional ByVal prm_intTimeKbn() As Integer = Nothing _
                                        ) As String
        Try
            Dim W_strWhere As String = ""
            Dim W_strEach As String = ""

            W_strEach = "{2}.使用日 BETWEEN '{0}' AND '{1}' " & System.Environment.NewLine
            W_strWhere += String.Format(W_strEach, prm_strUseDateS, prm_strUseDateE, prm_strTblNm)

            W_strEach = "AND {1}.施設番号 = {0} " & System.Environment.NewLine
            W_strWhere += String.Format(W_strEach, prm_intShisetsuNo, prm_strTblNm)

            ' Example: 3 adds "食種区分 = 3", -1 or 0 adds "食種区分 > 0", and -2 adds nothing.
            If prm_intShokushuKbn <> -2 Then
                If prm_intShokushuKbn >= 1 Then
                    W_strEach = "AND {1}.食種区分 = {0} " & System.Environment.NewLine
                    W_strWhere += String.Format(W_strEach, prm_intShokushuKbn, prm_strTblNm)
                Else
                    W_strEach = "AND {0}.食種区分 > 0 " & System.Environment.NewLine
                    W_strWhere += String.Format(W_strEach, prm_strTblNm)
                End If
            End If

            ' Branch 0 is a real value here, so 0 gives "献立枝番 = 0" while -1 gives "献立枝番 > -1",
            ' which matches every non-negative branch.
            If prm_intEda <> -2 Then
                If prm_intEda >= 0 Then
                    W_strEach = "AND {1}.献立枝番 = {0} " & System.Environment.NewLine
                    W_strWhere += String.Format(W_strEach, prm_intEda, prm_strTblNm)
                Else
                    W_strEach = "AND {0}.献立枝番 > -1 " & System.Environment.NewLine
                    W_strWhere += String.Format(W_strEach, prm_strTblNm)
                End If
            End If

            ' A missing array and an empty array behave differently: Nothing adds 使用時間区分 > 0,
            ' while an empty array joins to an empty string and adds no time condition.
            If Not IsNothing(prm_intTimeKbn) Then
                Dim W_strTimeKbn = String.Join(",", prm_intTimeKbn)
                ' Only an array holding the single value -2 suppresses the filter; {-2, 1} joins
                ' to "-2,1" and ends up inside an IN list. Example: {1, 3} gives "使用時間区分 IN
                ' (1,3)".
                If W_strTimeKbn <> "-2" Then
                    If W_strTimeKbn <> "" Then
                        W_strEach = "AND {1}.使用時間区分 IN ({0}) " & System.Environment.NewLine
                        W_strWhere += String.Format(W_strEach, W_strTimeKbn, prm_strTblNm)
                    End If
                End If
            Else
                '文書管理時使用
                W_strEach = "AND {0}.使用時間区分 > 0 " & System.Environment.NewLine
                W_strWhere += String.Format(W_strEach, prm_strTblNm)
            End If
            Return W_strWhere
        Catch ex As clsShard.ThrowException
            'Keiro出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

#End Region

#Region "実行Where句生成処理"
    ''' <summary>
    ''' Array form of the execution WHERE builder, using the same sentinel rules as
    ''' fncGetSqlWhereUseDate. It starts with the facility number, ranges over the menu date (献立日)
    ''' and filters the 時間区分 column. Callers passing a single time division reach it through the
    ''' Integer overload below.
    ''' </summary>
    Public Function fncGetSqlWhere(ByVal prm_strTblNm As String _
                                    , ByVal prm_intShisetsuNo As Integer _
                                    , ByVal prm_strKonDateS As String _
                                    , ByVal prm_strKonDateE As String _
                                    , Optional ByVal prm_intShokushuKbn As Integer = -1 _
                                    , Optional ByVal prm_intEda As Integer = -1 _
                                    , Optional ByVal prm_intTimeKbn() As Integer = Nothing _
                                    ) As String
        Try
            Dim W_strWhere As String = ""
            Dim W_strEach As String = ""

            W_strEach = "{1}.施設番号 = {0} " & System.Environment.NewLine
            W_strWhere += String.Format(W_strEach, prm_intShisetsuNo, prm_strTblNm)

            W_strEach = "AND {2}.献立日 BETWEEN '{0}' AND '{1}' " & System.Environment.NewLine
            W_strWhere += String.Format(W_strEach, prm_strKonDateS, prm_strKonDateE, prm_strTblNm)

            If prm_intShokushuKbn <> -2 Then
                If prm_intShokushuKbn >= 1 Then
                    W_strEach = "AND {1}.食種区分 = {0} " & System.Environment.NewLine
                    W_strWhere += String.Format(W_strEach, prm_intShokushuKbn, prm_strTblNm)
                Else
                    W_strEach = "AND {0}.食種区分 > 0 " & System.Environment.NewLine
                    W_strWhere += String.Format(W_strEach, prm_strTblNm)
                End If
            End If

            If prm_intEda <> -2 Then
                If prm_intEda >= 0 Then
                    W_strEach = "AND {1}.献立枝番 = {0} " & System.Environment.NewLine
                    W_strWhere += String.Format(W_strEach, prm_intEda, prm_strTblNm)
                Else
                    W_strEach = "AND {0}.献立枝番 > -1 " & System.Environment.NewLine
                    W_strWhere += String.Format(W_strEach, prm_strTblNm)
                End If
            End If

            ' Nothing gives 時間区分 > 0, an empty array adds no time condition, and an array holding
            ' only -2 adds none either.
            If Not IsNothing(prm_intTimeKbn) Then
                Dim W_strTimeKbn = String.Join(",", prm_intTimeKbn)
                If W_strTimeKbn <> "-2" Then
                    If W_strTimeKbn <> "" Then
                        W_strEach = "AND {1}.時間区分 IN ({0}) " & System.Environment.NewLine
                        W_strWhere += String.Format(W_strEach, W_strTimeKbn, prm_strTblNm)
                    End If
                End If
            Else
                '文書管理時使用
                W_strEach = "AND {0}.時間区分 > 0 " & System.Environment.NewLine
                W_strWhere += String.Format(W_strEach, prm_strTblNm)
            End If

            '2020/03/23 ランダムチェック考慮
            If prm_strTblNm = "T_献立予定食品" Or prm_strTblNm = "T_献立実績食品" Then
                W_strEach = "AND {0}.個付番号 = 0 " & System.Environment.NewLine
                W_strWhere += String.Format(W_strEach, prm_strTblNm)
            End If

            Return W_strWhere
        Catch ex As clsShard.ThrowException
            'Keiro出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary>
    ''' 実行Where句生成処理
    ''' </summary>
    ''' <param name="prm_strTblNm"></param>
    ''' <param name="prm_intShisetsuNo"></param>
    ''' <param name="prm_strKonDateS"></param>
    ''' <param name="prm_strKonDateE"></param>
    ''' <param name="prm_intShokushuKbn"></param>
    ''' <param name="prm_intEda"></param>
    ''' <param name="prm_intTimeKbn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetSqlWhere(ByVal prm_strTblNm As String _
                                    , ByVal prm_intShisetsuNo As Integer _
                                    , ByVal prm_strKonDateS As String _
                                    , ByVal prm_strKonDateE As String _
                                    , ByVal prm_intShokushuKbn As Integer _
                                    , ByVal prm_intEda As Integer _
                                    , ByVal prm_intTimeKbn As Integer _
                                    ) As String
        ' Adapts a single time division to the array overload: -1 leaves the array as Nothing,
        ' which produces 時間区分 > 0, and any other value becomes a one-element array. So 2 gives
        ' "時間区分 IN (2)", while -2 gives {-2}, which adds no time condition at all. A call whose
        ' last argument is an Integer binds to this overload.
        Try
            Dim W_intTimeKbn() As Integer = Nothing
            If prm_intTimeKbn <> -1 Then
                ReDim W_intTimeKbn(0)
                W_intTimeKbn(0) = prm_intTimeKbn
            End If

            Dim W_strSqlWhere As String
            W_strSqlWhere = fncGetSqlWhere(prm_strTblNm _
                                            , prm_intShisetsuNo _
                                            , prm_strKonDateS _
                                            , prm_strKonDateE _
                                            , prm_intShokushuKbn _
                                            , prm_intEda _
                                            , W_intTimeKbn _
                                            )
            Return W_strSqlWhere

        Catch ex As clsShard.ThrowException
            'Keiro出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                    , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                    , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

#End Region

#Region "献立数取得処理"
    ''' <summary>
    ''' 献立数を取得依頼
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設NO</param>
    ''' <param name="prm_strDateS">日付From</param>
    ''' <param name="prm_strDateE">日付To</param>
    ''' <param name="prm_intShokushuKbn">食種区分</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_intKonKind">献立種別</param>
    ''' <returns>献立数</returns>
    ''' <remarks>献立データに対し献立日数を数える。
    ''' その際、where句を設定する</remarks>
    Public Function fncGetKonDayCnt(ByVal prm_intShisetsuNo As Integer _
                                  , ByVal prm_strDateS As String _
                                  , ByVal prm_strDateE As String _
                                  , ByVal prm_intShokushuKbn As Integer _
                                  , ByVal prm_intEda As Integer _
                                  , Optional ByVal prm_intTimeKbn As Integer = -1 _
                                  , Optional ByVal prm_intKonKind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei _
                                  ) As Integer
        ' Counts the menu days between prm_strDateS and prm_strDateE that have dish rows matching
        ' the facility, food type, branch and time filters, reading planned or actual data
        ' according to prm_intKonKind.
        Try
            Dim W_intCnt As Integer

            Dim W_strOldKonDate As String = ""
            '--- DBアクセス
            Dim W_dtKonDB As DataTable = Nothing
            Dim W_strVal As String
            Dim W_strSql As String

            Dim W_intDB As clsEnum.e_data_kind
            ' IIf evaluates both branches, which does no harm here because both are enum
            ' constants; only jisseki selects the actual-data query, and every other kind uses the
            ' planned one.
            W_intDB = CType(IIf(prm_intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print3_jsk, clsEnum.e_data_kind.p_Print3_yti), clsEnum.e_data_kind)
            ' The table name comes from pro_strKonKind indexed by the kind's integer value, and
            ' the WHERE clause qualifies its columns with this same name.
            Dim W_strTbl As String = "T_献立" & pro_strKonKind(CInt(prm_intKonKind)) & "料理"

            '日付別に食事区分・食種区分を満たすものを検索
            W_strSql = fncGetSqlWhere(W_strTbl _
                                     , prm_intShisetsuNo, prm_strDateS, prm_strDateE _
                                     , prm_intShokushuKbn, prm_intEda, prm_intTimeKbn)

            W_dtKonDB = pri_clsDb.fncGetTblData(W_intDB, "", W_strSql, "", "", "", clsEnum.e_db_kind.main)

            Using W_dtKonDB
                W_intCnt = 0

                For W_intLoopCnt As Integer = 0 To W_dtKonDB.Rows.Count - 1
                    W_strVal = W_dtKonDB.Rows(W_intLoopCnt).Item("献立日").ToString

                    ' A day is counted whenever its date differs from the previous row's, so the
                    ' result equals the number of distinct dates only if rows of the same date are
                    ' adjacent. Example: dates A, A, B, C, C give 3, but A, B, A also gives 3,
                    ' counting A twice. No rows gives 0.
                    If W_strVal <> W_strOldKonDate Then
                        W_intCnt += 1
                        W_strOldKonDate = W_strVal
                    End If
                Next
            End Using
            Return W_intCnt
        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' 券数取得処理
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設NO</param>
    ''' <param name="prm_strKonDate">献立日付</param>
    ''' <param name="prm_intShokushuKbn">食種区分</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <param name="prm_intKonKind">献立種別</param>
    ''' <returns>券数</returns>
    ''' <remarks></remarks>
    Public Function fncGetRyoCnt(ByVal prm_intShisetsuNo As Integer _
                               , ByVal prm_strKonDate As String _
                               , ByVal prm_intShokushuKbn As Integer _
                               , ByVal prm_intEda As Integer _
                               , ByVal prm_intTimeKbn As Integer _
                               , Optional ByVal prm_intKonKind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei _
                               ) As Integer
        ' Returns the number of dish rows (COUNT of 料理番号) for one menu date, passing that date as
        ' both ends of the range so the BETWEEN matches a single day.
        Try
            Dim W_dtKonDB As DataTable = Nothing
            Dim W_intDB As clsEnum.e_data_kind
            Dim W_intCnt As Integer

            Dim W_strTmpSql As String
            Dim W_strTbl As String = "T_献立" & pro_strKonKind(CInt(prm_intKonKind)) & "料理"
            ' Passed as the select-column argument, so the query returns one aggregate column
            ' named 登録料理数 instead of the table's rows.
            W_strTmpSql = "COUNT(" & W_strTbl & ".料理番号) AS 登録料理数"

            Dim W_strSql As String
            W_strSql = fncGetSqlWhere(W_strTbl, prm_intShisetsuNo _
                                        , prm_strKonDate, prm_strKonDate _
                                        , prm_intShokushuKbn, prm_intEda _
                                        , prm_intTimeKbn _
                                        )

            W_intDB = CType(IIf(prm_intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print8_jsk, clsEnum.e_data_kind.p_Print8_yti), clsEnum.e_data_kind)

            W_intCnt = 0
            W_dtKonDB = pri_clsDb.fncGetTblData(W_intDB, W_strTmpSql, W_strSql, "", "", "", clsEnum.e_db_kind.main)

            Using W_dtKonDB
                ' The aggregate query is expected to return one row; a DBNull count is read as 0.
                If IsDBNull(W_dtKonDB.Rows(0).Item("登録料理数")) Then
                    W_intCnt = 0
                Else
                    W_intCnt = Integer.Parse(CStr(W_dtKonDB.Rows(0).Item("登録料理数")))
                End If
            End Using
            Return W_intCnt
        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function


    ''' <summary>
    '''  献立明細数取得処理
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設NO</param>
    ''' <param name="prm_strKonDate">献立日付</param>
    ''' <param name="prm_intShokushuKbn">食種区分</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <param name="prm_blnKsiShnFlg">セット食品を含むか</param>
    ''' <param name="prm_intKonKind">献立種別</param>
    ''' <returns>献立明細数</returns>
    ''' <remarks></remarks>
    Public Function fncGetKonMeisaiCnt(ByVal prm_intShisetsuNo As Integer _
                                            , ByVal prm_strKonDate As String _
                                            , ByVal prm_intShokushuKbn As Integer _
                                            , ByVal prm_intEda As Integer _
                                            , ByVal prm_intTimeKbn As Integer _
                                            , Optional ByVal prm_blnKsiShnFlg As Boolean = False _
                                            , Optional ByVal prm_intKonKind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei _
                                            , Optional ByVal prm_blnRyoriCnt As Boolean = True _
                                            ) As Integer
        ' Counts the entries a menu day contributes: the dish count from fncGetRyoCnt when
        ' prm_blnRyoriCnt is True, plus one per matching food row, plus each row's 複合食品数 when
        ' prm_blnKsiShnFlg is True. Example: 4 dishes and three food rows with composite counts 0,
        ' 2 and 0 give 4 + 3 + 2 = 9 with both flags set, 4 + 3 = 7 without the composite flag,
        ' and 3 with neither.
        Try
            Dim W_intCnt As Integer = 0
            Dim W_intRyoCnt As Integer = 0
            '--- 複合食品の場合は内容品数分とする対応
            Dim W_intTblCnt As Integer
            Dim W_strCnt() As String
            '----------------------------------------------------------------

            If prm_blnRyoriCnt = True Then
                W_intRyoCnt = fncGetRyoCnt(prm_intShisetsuNo _
                                           , prm_strKonDate _
                                           , prm_intShokushuKbn _
                                           , prm_intEda _
                                           , prm_intTimeKbn _
                                           , prm_intKonKind)
            End If

            '----------------------------------------------------------------
            W_intTblCnt = 0

            '●献立食品数取得
            Dim W_intDB As clsEnum.e_data_kind
            Dim W_dtKonDB As DataTable = Nothing

            ' Uses the food table of the same planned or actual kind as the dish count, so both
            ' parts of the sum read the same kind of data.
            Dim W_strTbl As String = "T_献立" & pro_strKonKind(CInt(prm_intKonKind)) & "食品"
            Dim W_strSql As String
            W_strSql = fncGetSqlWhere(W_strTbl _
                                      , prm_intShisetsuNo, prm_strKonDate, prm_strKonDate _
                                      , prm_intShokushuKbn, prm_intEda, prm_intTimeKbn)
            ' Keeps loose food rows (個付フラグ = 0) and, among individually packed rows (個付フラグ = 1),
            ' only those with 個付番号 = 0. Rows with any other flag value are excluded.
            W_strCnt = New String() {W_strSql, " AND ((", W_strTbl _
                                        , ".個付フラグ = 0) OR (", W_strTbl, ".個付フラグ = 1 AND " _
                                        , W_strTbl, ".個付番号 = 0))"}
            W_strSql = String.Concat(W_strCnt)
            ' 2018.11.07 非喫食情報は計算件数に関係させない Add Start ----------------->
            'ロット番号＝０のみ
            W_strCnt = New String() {W_strSql, " AND (", W_strTbl, ".ロット番号 = 0) ", System.Environment.NewLine}
            ' Restricting the rows to ロット番号 = 0 means rows stored under any other lot number never
            ' add to the count, whatever their flags.
            W_strSql = String.Concat(W_strCnt)
            ' 2018.11.07 非喫食情報は計算件数に関係させない Add End <------------------

            W_intDB = CType(IIf(prm_intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print31_jsk, clsEnum.e_data_kind.p_Print31_yti), clsEnum.e_data_kind)

            W_dtKonDB = pri_clsDb.fncGetTblData(W_intDB, "", W_strSql, "", "", "", clsEnum.e_db_kind.main)
            Using W_dtKonDB
                For W_intTblRowCnt As Integer = 0 To W_dtKonDB.Rows.Count - 1
                    Dim W_dr As DataRow = W_dtKonDB.Rows(W_intTblRowCnt)
                    '複合食品の場合は内容品数分とする対応
                    If prm_blnKsiShnFlg = True Then
                        ' 複合食品数 is converted through its text form, so a DBNull there makes the
                        ' conversion fail, and the error is wrapped like any other.
                        W_intTblCnt += Integer.Parse(CStr(W_dr.Item("複合食品数")))
                    End If
                    ' Each row counts once whether or not its composite count was added.
                    W_intTblCnt += 1
                Next
            End Using

            W_intCnt = W_intRyoCnt + W_intTblCnt
            Return W_intCnt

        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

#End Region

#Region "衛生データ抽出処理群"
#Region "食品構成基準値情報取得処理"
    ''' <summary>
    ''' 食品構成基準値 情報取得処理
    ''' </summary>
    ''' <param name="prm_intShnKsiGrpCd">食品構成グループコード</param>
    ''' <param name="prm_intShisetsuNo">施設NO</param>
    ''' <param name="prm_intShokushuKbn">食種区分</param>
    ''' <param name="prm_ListShnKsi">(OUT)食品構成基準値情報</param>
    ''' <param name="prm_intShnKsiCdList">食品構成コードリスト</param>
    ''' <param name="prm_intshnKsiCd_Min">抽出する最小食品構成コード</param>
    ''' <param name="prm_intshnKsiCd_Max">抽出する最大食品構成コード</param>
    ''' <param name="prm_intEiyoMax">栄養素数</param>
    ''' <returns>処理件数</returns>
    ''' <remarks></remarks>
    Public Function fncGetShnKsiInfo(ByVal prm_intShnKsiGrpCd As Integer _
                               , ByVal prm_intShisetsuNo As Integer _
                               , ByVal prm_intShokushuKbn As Integer _
                               , ByRef prm_ListShnKsi As Hashtable _
                               , ByRef prm_intShnKsiCdList() As Integer _
                               , Optional ByVal prm_intshnKsiCd_Min As Integer = -1 _
                               , Optional ByVal prm_intshnKsiCd_Max As Integer = 9999 _
                               , Optional ByVal prm_intEiyoMax As Integer = -1 _
                               ) As Integer
        ' Loads the base values of one food-composition group for a facility and food type into
        ' prm_ListShnKsi, keyed by composition code, and into prm_intShnKsiCdList, holding the
        ' codes in row order. It returns how many of those codes fall within prm_intshnKsiCd_Min
        ' to prm_intshnKsiCd_Max inclusive. With no matching rows it shows a message and throws
        ' PrintException instead of returning 0.
        Try
            Dim W_intCnt As Integer = 0
            Dim W_intChkCnt As Integer = 0
            ' The caller's hashtable is cleared, not replaced, so it must already exist; its
            ' earlier contents are lost even if the query then fails.
            prm_ListShnKsi.Clear()

            Dim W_where As String
            Dim w_strValue As String = ""

            w_strValue = "M_食品構成基準値.施設番号 = {0} "
            w_strValue += "AND M_食品構成基準値.食品構成グループコード = {1} "
            w_strValue += "AND M_食品構成基準値.食種区分 = {2} "
            ' The two conditions are separated by a tab character rather than joined with AND; the
            ' second restricts M_食品構成 to the same group code.
            W_where = String.Format(w_strValue, prm_intShisetsuNo, prm_intShnKsiGrpCd, prm_intShokushuKbn) & vbTab

            w_strValue = "M_食品構成.食品構成グループコード = {0}"
            W_where += String.Format(w_strValue, prm_intShnKsiGrpCd)

            Using W_dt = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnksi_base_val, "", W_where, "", "", "", clsEnum.e_db_kind.main)
                If W_dt.Rows.Count = 0 Then
                    Dim w_strTblNm = "食品構成"
                    '更新データなし
                    Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, fncGetCaption _
                                              , "" _
                                              , MessageBoxButtons.YesNo _
                                              , MessageBoxIcon.Error _
                                              , MessageBoxDefaultButton.Button1 _
                                              , w_strTblNm _
                                              , False)
                    ' Raised after the message so the print stops here; it leaves through the
                    ' catch blocks below like any other error.
                    Throw New PrintException()
                End If

                ' The code array is sized to exactly the row count, so its indexes line up with
                ' the loop index and with intPos - 1.
                ReDim prm_intShnKsiCdList(W_dt.Rows.Count - 1)
                For W_intLoopCnt As Integer = 0 To W_dt.Rows.Count - 1
                    Dim w_dr As DataRow = W_dt.Rows(W_intLoopCnt)
                    Dim W_shnKsi As clsBasePrint.srtShnKsi = Nothing
                    Dim W_intCd As Integer = Integer.Parse(CStr(w_dr.Item("食品構成コード")))

                    ' intPos is 1-based: the first row gets 1.
                    W_shnKsi.intPos = W_intLoopCnt + 1
                    W_shnKsi.strNm = w_dr.Item("食品構成名").ToString
                    W_shnKsi.decBase = Decimal.Parse(CStr(w_dr.Item("基準値")))

                    ' The nutrient arrays get prm_intEiyoMax elements only when that value is
                    ' positive; with the default -1 they stay Nothing, so callers that accumulate
                    ' nutrients must pass the count.
                    If prm_intEiyoMax > 0 Then
                        ReDim W_shnKsi.decEiyoTotal(prm_intEiyoMax - 1)
                        ReDim W_shnKsi.dblEiyo(prm_intEiyoMax - 1)
                    End If

                    ' Hashtable.Add throws on a duplicate key, so two rows with the same
                    ' composition code end the load with an error rather than one overwriting the
                    ' other.
                    prm_ListShnKsi.Add(W_intCd, W_shnKsi)

                    ' Every row is stored whatever the range, and the range only affects the
                    ' returned count. Example: codes 5, 10 and 20 with min 6 and max 20 store all
                    ' three but return 2.
                    If prm_intshnKsiCd_Min <= W_intCd And W_intCd <= prm_intshnKsiCd_Max Then
                        W_intChkCnt += 1
                    End If
                    prm_intShnKsiCdList(W_intLoopCnt) = W_intCd

                Next
            End Using
            W_intCnt = W_intChkCnt

            Return W_intCnt

        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region
#End Region

#Region "適用した食数が存在するかの確認"
    ''' <summary>
    ''' Reports whether any meal-count data applies to the facility and period. It checks three
    ''' sources in order and stops at the first hit: the s_shs2 data with a start of application
    ''' (適応開始日) on or before the end date, then planned meal counts, then actual meal counts, the
    ''' last only when prm_intKonKind is jisseki.
    ''' </summary>
    Public Function fncChkShsDataExist(ByVal prm_intKonKind As clsEnum.e_kon_kind _
                                     , ByVal prm_intShisetsuNo As Integer _
                                     , ByVal prm_strDateS As String _
                                     , ByVal prm_strDateE As String _
                                     , ByVal prm_intShokushuKbn As Integer _
                                     ) As Boolean
        Try
            Dim W_dt As DataTable = Nothing

            Dim W_strWhere As String = ""
            Dim W_strEach As String = ""

            W_strEach = "施設番号 = {0} AND 適応開始日 <= '{1}'"
            ' Only the end date is compared in this first check, so any row for the facility whose
            ' start is on or before the period's end makes the whole result True.
            W_strWhere = String.Format(W_strEach, prm_intShisetsuNo, prm_strDateE)
            W_dt = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.s_shs2, "", W_strWhere, "", "", "", clsEnum.e_db_kind.main)
            Using W_dt
                If W_dt.Rows.Count > 0 Then
                    Return True
                End If
            End Using

            ' 食数（予定）テーブルに対してデータチェック
            If fncChkShsTable(clsEnum.e_kon_kind.yotei _
                            , prm_intShisetsuNo _
                            , prm_strDateS _
                            , prm_strDateE _
                            , prm_intShokushuKbn _
                             ) = True Then
                Return True
            End If

            ' 献立種別が実績の場合、実績でもデータを確認
            If prm_intKonKind = clsEnum.e_kon_kind.jisseki Then
                If fncChkShsTable(clsEnum.e_kon_kind.jisseki _
                              , prm_intShisetsuNo _
                              , prm_strDateS _
                              , prm_strDateE _
                              , prm_intShokushuKbn _
                               ) = True Then
                    Return True
                End If
            End If

            Return False
        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
    ''' <summary>
    ''' Checks one meal-count table, T_食数 plus the kind name, for rows of the facility whose menu
    ''' date lies in the range; a food type other than -1 narrows the check further.
    ''' </summary>
    Private Function fncChkShsTable(ByVal prm_intKonKind As clsEnum.e_kon_kind _
                                  , ByVal prm_intShisetsuNo As Integer _
                                  , ByVal prm_strDateS As String _
                                  , ByVal prm_strDateE As String _
                                  , ByVal prm_intShokushuKbn As Integer _
                                  ) As Boolean
        Try
            Dim W_strWhere As String = ""
            Dim W_strEach As String = ""
            Dim W_strKonKind As String = ""
            Dim W_dt As DataTable = Nothing

            W_strKonKind = "T_食数" & pro_strKonKind(CInt(prm_intKonKind))

            W_strEach = "{0}.施設番号 = {1} AND {0}.献立日 BETWEEN '{2}' AND '{3}' "
            W_strWhere = String.Format(W_strEach, W_strKonKind, prm_intShisetsuNo, prm_strDateS, prm_strDateE)
            ' Unlike fncGetSqlWhere, -1 here means no food-type condition at all. The condition is
            ' qualified with M_施設食種 rather than the meal-count table, so the query selected below
            ' has to include that table.
            If prm_intShokushuKbn <> -1 Then
                W_strEach = "AND M_施設食種.食種区分 = {0} " & System.Environment.NewLine
                W_strWhere += String.Format(W_strEach, prm_intShokushuKbn)
            End If

            Dim W_intDB As clsEnum.e_data_kind
            W_intDB = CType(IIf(prm_intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print104_jsk, clsEnum.e_data_kind.p_Print104_yti), clsEnum.e_data_kind)
            W_dt = pri_clsDb.fncGetTblData(W_intDB, "", W_strWhere, "", "", "", clsEnum.e_db_kind.main)

            Using W_dt
                '存在 True を設定
                If W_dt.Rows.Count > 0 Then
                    Return True
                End If
            End Using

            '存在しない False を設定
            Return False
        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region

#Region "時間区分を名称取得"
    ''' <summary>
    ''' Maps every time division (時間区分) in the time-division master to the text of the column named
    ''' by prm_strItemNm. A column name not present in the table, or two rows with the same time
    ''' division, raises an error that is wrapped like any other.
    ''' </summary>
    Public Function fncGetTimeKbnNmList(prm_strItemNm As String) As Hashtable
        Try
            '時間区分名称リスト生成
            Dim W_ht As New Hashtable
            ' All rows are read, because no condition is passed.
            Using w_dt = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_timekbn, "", "", "", "", "", clsEnum.e_db_kind.main)
                For W_count As Integer = 0 To w_dt.Rows.Count - 1
                    Dim W_intKey As Integer = Integer.Parse(CStr(w_dt.Rows(W_count).Item("時間区分")))
                    Dim W_strValue As String = w_dt.Rows(W_count).Item(prm_strItemNm).ToString
                    W_ht.Add(W_intKey, W_strValue)

                Next W_count
            End Using
            Return W_ht
        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region

#Region "施設食種数取得"
    ''' <summary>
    ''' Returns the number of food-type rows registered for the facility; the table is disposed as
    ''' the Return leaves the Using block.
    ''' </summary>
    Public Function fncGetShokushuCnt(ByVal prm_intShisetsuNo As Integer) As Integer
        Try
            '施設食種数取得
            Dim W_strWhere As String = "施設番号=" & prm_intShisetsuNo
            Using w_dt = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetu_shokusyu, "", W_strWhere, "", "", "", clsEnum.e_db_kind.main)
                Return w_dt.Rows.Count
            End Using
        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
    ''' <summary>
    ''' Counts resident rows for the facility whose staff flag equals prm_intShokuinFlg. The default
    ''' 0 counts only rows with flag 0, so a caller must pass the other flag value explicitly to
    ''' count the rest, and no single call counts both.
    ''' </summary>
    Public Function fncGetNyushoshaCnt(ByVal prm_intShisetsuNo As Integer, Optional ByVal prm_intShokuinFlg As Integer = 0) As Integer
        Try
            '施設入所者数取得
            Dim W_strWhere As String = "施設番号={0} and 職員フラグ={1}"
            Dim w_strSearchWhere = String.Format(W_strWhere, prm_intShisetsuNo, prm_intShokuinFlg)
            Using w_dt = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetu_nyuusyosya, "", w_strSearchWhere, "", "", "", clsEnum.e_db_kind.main)
                Return w_dt.Rows.Count
            End Using
        Catch ex As clsShard.ThrowException
            'ログ出力
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex _
                                            , System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString _
                                            , System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function
#End Region

End Class
