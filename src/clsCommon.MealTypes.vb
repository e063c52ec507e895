' Reads meal-planning headcount and numbering data: a fixed base 個付番号 for a facility category, a
' facility's base 個付番号 from a master table, per-grade headcounts for one facility, meal slot, 食種
' and menu date, and the largest 連番 in detail tables. fncGetShs is the building block.
' fncGetShsKbnSet, subGetShsKbn and fncGetShsKoduke each list the 食種番号 that belong to a 食種区分 and
' call fncGetShs once for each. Each call's array keeps the totals in index 0 and grade rows from
' index 1, and all three callers rely on that layout. All methods except the two 連番 readers turn
' other exceptions into ClsShard.ThrowException, and they add the current class and method to an
' existing one through subAddKeiro before rethrowing.
Option Explicit On

Imports System.Reflection

Partial Public Class clsCommon

#Region " 基準個付取得 "
    ''' <summary>
    ''' 基準個付取得
    ''' </summary>
    ''' <param name="prm_intSisetuKbn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetKijunKodukeNoFromKbn(ByVal prm_intSisetuKbn As clsEnum.e_sisetu_kbn) As Integer
        ' A category with no Case below falls through Case Else and returns this 0.
        Dim intRet As Integer = 0
        Try

            ' Fixed mapping from category to base number, for example Tanki gives 10 and
            ' HayasiKeiyaku gives 18.
            Select Case prm_intSisetuKbn
                Case clsEnum.e_sisetu_kbn.SionHou
                    intRet = 3
                Case clsEnum.e_sisetu_kbn._2SyoKou
                    intRet = 8
                Case clsEnum.e_sisetu_kbn.Tanki 
                    intRet = 10
                Case clsEnum.e_sisetu_kbn.Tousyo
                    intRet = 12
                Case clsEnum.e_sisetu_kbn.Kenkyuu
                    intRet = 14
                Case clsEnum.e_sisetu_kbn.Kainin
                    intRet = 16
                Case clsEnum.e_sisetu_kbn.HayasiKeiyaku
                    intRet = 18
                Case Else
            End Select

            Return intRet

        Catch cte As ClsShard.ThrowException
            ' An exception that is already a ThrowException gets this class and method added
            ' through subAddKeiro and is rethrown as the same object, so its trail grows at each
            ' caller it passes through.
            cte.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            ' Any other exception is wrapped with its message and the original as the inner
            ' exception, so callers only ever receive ThrowException from here.
            Throw New ClsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)

        End Try

    End Function
#End Region
#Region " 基準個付取得 "
    ''' <summary>
    ''' 基準個付取得
    ''' </summary>
    ''' <param name="prm_intSchool"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetKijunKodukeNo(ByVal prm_intSchool As Integer) As Integer
        ' Stays 0 when the facility has no row in the master, or more than one.
        Dim intRet As Integer = 0
        Try

            Dim clsDb As New clsDbMain

            Dim strWhere As String = "施設番号=" & prm_intSchool.ToString
            Using dtTmp As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, , strWhere)
                ' Only a single matching row is accepted; zero or several rows leave the result at
                ' 0 and raise no error.
                If dtTmp.Rows.Count = 1 Then
                    intRet = CInt(dtTmp.Rows(0)("個付番号"))
                End If
            End Using

        Catch cte As ClsShard.ThrowException
            cte.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ClsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)

        End Try
        Return intRet
    End Function
#End Region


#Region " SHS日毎人数取得 "
    ''' <summary>
    ''' SHS日毎人数取得
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_no">食種番号</param>
    ''' <param name="prm_eda_no">献立枝番</param>
    ''' <param name="prm_date">献立日</param>
    ''' <returns>人数情報 の配列</returns>
    ''' <remarks></remarks>
    Public Function fncGetShs(ByVal prm_sisetu_no As Integer, ByVal prm_time_kbn As Integer, ByVal prm_ssyu_no As Integer, ByVal prm_eda_no As Integer, ByVal prm_date As String, Optional ByVal prm_kon_kind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei) As clsShard.srtShs()

        ' The result keeps totals and milk counts in index 0 and one grade per slot from index 1
        ' up.
        Dim retShs() As clsShard.srtShs = Nothing
        Try

            Dim intKondateKoun As Integer = 0
            Dim kanseki_kondateKoun As Decimal = 0

            Dim strSQL As String
            ' Selects rows for this facility, slot, 食種 and branch whose 適応開始日 is not after the
            ' menu date; the date goes in as a quoted literal with single quotes doubled.
            strSQL = " 施設番号={0} AND 時間区分={1} AND 食種番号={2} AND 献立枝番={3} AND 適応開始日 <= '{4}' "
            strSQL = String.Format(strSQL, prm_sisetu_no, prm_time_kbn, prm_ssyu_no, prm_eda_no, Replace(prm_date, "'", "''"))
            ' Further limits rows to クラス番号 of at most 1 and 曜日区分 0.
            strSQL &= " AND クラス番号 <= 1 AND 曜日区分 IN (0)"

            Dim clsDb As New clsDbMain

            ' prm_kon_kind picks the planned or the actual headcount table. The tab-joined key and
            ' the filter are both passed to fncGetTblData.
            Using dtHuzoku As DataTable = clsDb.fncGetTblData(If(prm_kon_kind = clsEnum.e_kon_kind.yotei, clsEnum.e_data_kind.t_yotei_ninzu, clsEnum.e_data_kind.t_jitu_ninzu), prm_sisetu_no & vbTab & prm_time_kbn & vbTab & prm_ssyu_no & vbTab & prm_eda_no & vbTab & prm_date, strSQL)

                Dim kan_ritu As Decimal = 0, kan_nin As Decimal = 0
                Dim bunbo As Integer = 0, bunsi As Integer = 0

                If dtHuzoku.Rows.Count > 0 Then
                    ' The array has one slot per returned row; slot 0 is then overwritten with
                    ' totals and slots 1 and up take rows 1 and up in the same position.
                    ReDim retShs(dtHuzoku.Rows.Count - 1)
                    ' The loop starts at 1, so row 0 fills no grade slot; it only supplies the
                    ' milk counts read after the loop.
                    For intFu As Integer = 1 To dtHuzoku.Rows.Count - 1

                        retShs(intFu).gakunen_no = CInt(dtHuzoku.Rows(intFu)("学年番号"))
                        retShs(intFu).gakunen_name = CStr(dtHuzoku.Rows(intFu)("学年名"))
                        retShs(intFu).shokuin_flg = CBool(dtHuzoku.Rows(intFu)("職員フラグ"))
                        retShs(intFu).base_nin = CInt(dtHuzoku.Rows(intFu)("基本人数"))
                        retShs(intFu).jitu_nin = CInt(If(prm_kon_kind = clsEnum.e_kon_kind.yotei, dtHuzoku.Rows(intFu)("予定人数"), dtHuzoku.Rows(intFu)("実績人数")))
                        ' A negative count is clamped to 0 so it cannot lower the totals.
                        retShs(intFu).jitu_nin = If(retShs(intFu).jitu_nin > 0, retShs(intFu).jitu_nin, 0)
                        ' Staff rows whose 担任食数換算区分 is 0 use 職員換算率; every other row, including
                        ' staff rows with a nonzero 区分, uses 学年換算率.
                        kan_ritu = CDec(If(retShs(intFu).shokuin_flg And dtHuzoku.Rows(intFu)("担任食数換算区分") = 0, dtHuzoku.Rows(intFu)("職員換算率"), dtHuzoku.Rows(intFu)("学年換算率")))
                        ' For example, 25 people at a rate of 1.2 give 30.
                        kan_nin = (retShs(intFu).jitu_nin * kan_ritu)

                        ' The stored kan_ritu is always the grade rate, even when kan_nin above
                        ' was built with the staff rate.
                        retShs(intFu).kan_ritu = CDec(dtHuzoku.Rows(intFu)("学年換算率"))
                        ' The converted count is rounded by fncHasuShori in sisyagonyu mode with
                        ' 2, and the total below adds these rounded values.
                        retShs(intFu).kan_nin = fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, kan_nin, 2)
                        retShs(intFu).koduke_no = CInt(dtHuzoku.Rows(intFu)("個付番号"))

                        ' Totals for slot 0 add up slots 1 and up; for example, grades of 30 and
                        ' 28 people give 58.
                        intKondateKoun += retShs(intFu).jitu_nin
                        kanseki_kondateKoun += retShs(intFu).kan_nin
                    Next

                    ' Milk counts come only from row 0, using the planned or actual columns chosen
                    ' by prm_kon_kind; bunbo goes to milk_only and bunsi to milk_not.
                    bunbo = CInt(If(prm_kon_kind = clsEnum.e_kon_kind.yotei, dtHuzoku.Rows(0)("牛乳のみ"), dtHuzoku.Rows(0)("実績牛乳のみ")))
                    bunsi = CInt(If(prm_kon_kind = clsEnum.e_kon_kind.yotei, dtHuzoku.Rows(0)("牛乳なし"), dtHuzoku.Rows(0)("実績牛乳なし")))
                Else
                    ' With no rows, a single total slot is returned with every count at 0.
                    ReDim retShs(0)
                End If

                ' gakunen_no 0 marks slot 0 as the totals slot.
                retShs(0).gakunen_no = 0
                retShs(0).jitu_nin = intKondateKoun
                retShs(0).kan_nin = kanseki_kondateKoun
                retShs(0).milk_only = bunbo
                retShs(0).milk_not = bunsi

            End Using

        Catch cte As ClsShard.ThrowException
            cte.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ClsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)

        End Try
        ' Because both catches rethrow, a normal return always carries at least the totals slot.
        Return retShs
    End Function
#End Region

#Region " SHS日毎人数取得(食種区分で纏める) "
    ''' <summary>
    ''' SHS日毎人数取得(食種区分で纏める)
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
    ''' <param name="prm_eda_no">献立枝番</param>
    ''' <param name="prm_date">献立日</param>
    ''' <returns>人数情報 の配列</returns>
    ''' <remarks></remarks>
    Public Function fncGetShsKbnSet(ByVal prm_sisetu_no As Integer, ByVal prm_time_kbn As Integer, ByVal prm_ssyu_kbn As Integer, ByVal prm_eda_no As Integer, ByVal prm_date As String, Optional ByVal prm_kon_kind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei) As clsShard.srtShs()

        Dim ret() As clsShard.srtShs = Nothing
        Dim retTemp() As clsShard.srtShs = Nothing
        Try

            Dim intKondateKoun As Integer = 0

            ' prm_ssyu_kbn is an Integer, so formatting it into the filter adds no quotes.
            Dim strWhere As String = String.Format("食種区分={0}", prm_ssyu_kbn)

            Dim clsDb As New clsDbMain
            Using dt As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_shokusyu, , strWhere)

                ReDim ret(dt.Rows.Count - 1)

                For j As Integer = 0 To dt.Rows.Count - 1

                    ' Each 食種 under the 区分 is read in the order the master table returns.
                    ret = Me.fncGetShs(prm_sisetu_no, prm_time_kbn, CInt(dt.Rows(j)("食種番号")), prm_eda_no, prm_date, prm_kon_kind)

                    ' The first result becomes the accumulator and keeps its grade names, flags,
                    ' rates and 個付番号; later 食種 only add their four counts into it.
                    If j = 0 Then
                        retTemp = ret
                    Else
                        ' Adds slot by slot, so index 0 totals combine and grades combine by
                        ' position. A later array longer than the first raises here, and that
                        ' error is wrapped. Example: 120 in the first slot 0 plus 15 in the second
                        ' gives 135.
                        For i As Integer = 0 To ret.Length - 1
                            retTemp(i).jitu_nin += ret(i).jitu_nin
                            retTemp(i).kan_nin += ret(i).kan_nin
                            retTemp(i).milk_not += ret(i).milk_not '分子
                            retTemp(i).milk_only += ret(i).milk_only '分母
                        Next
                    End If


                Next

            End Using

        Catch cte As ClsShard.ThrowException
            cte.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ClsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)

        End Try
        ' Returns Nothing when the 区分 has no 食種 rows, because the loop never assigns retTemp.
        Return retTemp
    End Function
#End Region


    ''' <summary>
    ''' Builds the combined 区分 totals of fncGetShsKbnSet and the per-個付 tally of fncGetShsKoduke in
    ''' a single pass over the 食種, returning both through the ByRef arrays. They are assigned only
    ''' after the Try block completes, so on an exception the caller's arrays are left as they were.
    ''' </summary>
    Public Sub subGetShsKbn(ByVal prm_sisetu_no As Integer, _
                            ByVal prm_time_kbn As Integer, _
                            ByVal prm_ssyu_kbn As Integer, _
                            ByVal prm_eda_no As Integer, _
                            ByVal prm_date As String, _
                            ByRef prm_shs() As clsShard.srtShs, _
                            ByRef prm_koduke() As clsShard.srtShsKoduke, _
                            Optional ByVal prm_kon_kind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei)

        Dim clsDb As New clsDbMain

        Dim ret() As clsShard.srtShs = Nothing
        Dim retTemp() As clsShard.srtShs = Nothing
        Dim retKoduke() As clsShard.srtShsKoduke = Nothing

        Try

            Dim intKoduke As Integer = 0 '個付番号
            Dim intShokumei As Integer = 0
            Dim strWhere As String

            Using dtK As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_set)

                ' The array is one longer than the row count and indexed directly by 個付番号, so
                ' every 個付番号 must lie between 0 and the row count; with 5 rows, 0 to 5 fit. Slots
                ' for unlisted numbers stay at zero.
                ReDim retKoduke(dtK.Rows.Count)
                '----------全部初期化-----------------------------
                For i As Integer = 0 To dtK.Rows.Count - 1
                    intKoduke = CInt(dtK.Rows(i)("個付番号"))
                    retKoduke(intKoduke).koduke_no = intKoduke
                    ' This is where staff headcounts for this 個付番号 are redirected in the tally
                    ' below.
                    retKoduke(intKoduke).shokuin_koduke_no = CInt(dtK.Rows(i)("職員個付番号"))
                Next

            End Using


            strWhere = String.Format("食種区分={0}", prm_ssyu_kbn)
            Using dt As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_shokusyu, , strWhere)

                ReDim ret(dt.Rows.Count - 1)

                For j As Integer = 0 To dt.Rows.Count - 1
                    ' The 食種 list comes from the master in its returned order, and the first one
                    ' is the base 食種.
                    ret = Me.fncGetShs(prm_sisetu_no, prm_time_kbn, CInt(dt.Rows(j)("食種番号")), prm_eda_no, prm_date, prm_kon_kind)

                    ' 0 : 基準食種
                    ' 1 以降 : 加算食種
                    If j = 0 Then
                        ' Same positional accumulation as fncGetShsKbnSet: the first 食種's array
                        ' becomes the accumulator.
                        retTemp = ret
                    Else
                        For i As Integer = 0 To ret.Length - 1
                            retTemp(i).jitu_nin += ret(i).jitu_nin
                            retTemp(i).kan_nin += ret(i).kan_nin
                            retTemp(i).milk_not += ret(i).milk_not '分子
                            retTemp(i).milk_only += ret(i).milk_only '分母
                        Next
                    End If

                    '個付用
                    For intFu As Integer = 1 To ret.Length - 1
                        ' Starts at 1 so the totals slot is never counted under a 個付番号.
                        intKoduke = ret(intFu).koduke_no

                        If ret(intFu).shokuin_flg Then
                            ' A staff row is counted under the staff number of its own 個付; for
                            ' example, if 3 maps to 7, staff in 個付 3 add to slot 7. The redirect
                            ' is applied once, and slot 7's own mapping is not followed.
                            intKoduke = retKoduke(intKoduke).shokuin_koduke_no
                        End If
                        '----------集計--------------
                        retKoduke(intKoduke).jitu_nin += ret(intFu).jitu_nin

                    Next

                Next

            End Using


        Catch cte As ClsShard.ThrowException
            cte.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ClsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)

        End Try

        ' Reached only when no exception was thrown.
        prm_shs = retTemp
        prm_koduke = retKoduke

    End Sub


#Region " SHS日毎人数取得（個付別) "
    ''' <summary>
    ''' SHS日毎人数取得（個付別)
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    ''' <param name="prm_time_kbn">時間区分</param>
    ''' <param name="prm_ssyu_kbn">食種区分</param>
    ''' <param name="prm_eda_no">献立枝番</param>
    ''' <param name="prm_date">献立日</param>
    ''' <returns>人数情報 の配列</returns>
    ''' <remarks></remarks>
    Public Function fncGetShsKoduke(ByVal prm_sisetu_no As Integer, ByVal prm_time_kbn As Integer, ByVal prm_ssyu_kbn As Integer, ByVal prm_eda_no As Integer, ByVal prm_date As String, Optional ByVal prm_kon_kind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei) As clsShard.srtShsKoduke()

        Dim ret() As clsShard.srtShs = Nothing
        Dim retKoduke() As clsShard.srtShsKoduke = Nothing
        Try

            Dim intKoduke As Integer = 0 '個付番号
            Dim strWhere As String

            Dim clsDb As New clsDbMain

            Using dtK As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_set)

                ' Sized and indexed by 個付番号 in the same way as subGetShsKbn, with the same range
                ' requirement.
                ReDim retKoduke(dtK.Rows.Count)
                '----------全部初期化-----------------------------
                For i As Integer = 0 To dtK.Rows.Count - 1
                    intKoduke = CInt(dtK.Rows(i)("個付番号"))
                    retKoduke(intKoduke).koduke_no = intKoduke
                    retKoduke(intKoduke).shokuin_koduke_no = CInt(dtK.Rows(i)("職員個付番号"))
                Next

            End Using


            strWhere = String.Format("食種区分={0}", prm_ssyu_kbn)
            Using dt As DataTable = clsDb.fncGetTblData(clsEnum.e_data_kind.m_shokusyu, , strWhere)

                For j As Integer = 0 To dt.Rows.Count - 1
                    ' Only the per-個付 tally is kept here; totals and milk counts from each call
                    ' are dropped.
                    ret = Me.fncGetShs(prm_sisetu_no, prm_time_kbn, CInt(dt.Rows(j)("食種番号")), prm_eda_no, prm_date, prm_kon_kind)

                    '個付用
                    For intFu As Integer = 1 To ret.Length - 1
                        intKoduke = ret(intFu).koduke_no

                        If ret(intFu).shokuin_flg Then
                            ' Staff headcounts are moved to the staff 個付番号 of their 個付 before they
                            ' are added.
                            intKoduke = retKoduke(intKoduke).shokuin_koduke_no
                        End If
                        '----------集計--------------
                        retKoduke(intKoduke).jitu_nin += ret(intFu).jitu_nin

                    Next

                Next

            End Using


        Catch cte As ClsShard.ThrowException
            cte.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ClsShard.ThrowException(ex.Message, ex, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)

        End Try
        ' Returns the tally after every 食種 of the 区分 has been added in.
        Return retKoduke
    End Function
#End Region

#Region " 最大連番取得（予定食品・不可食部・調理済み食品・給食実施記録・様式９－１０Ｄ用） "
    ''' <summary>
    ''' 最大連番取得
    ''' <para>予定食品・不可食部・調理済み食品・給食実施記録・様式９－１０Ｄ用</para>
    ''' </summary>
    ''' <param name="prm_sisetu_no"></param>
    ''' <param name="prm_time_kbn"></param>
    ''' <param name="prm_ssyu_kbn"></param>
    ''' <param name="prm_eda_no"></param>
    ''' <param name="prm_date"></param>
    ''' <param name="prm_tbl_name"></param>
    ''' <returns>採番した連番</returns>
    ''' <remarks></remarks>
    Public Function fncGetMaxMeiNo(ByVal prm_sisetu_no As Integer, _
                                   ByVal prm_time_kbn As Integer, _
                                   ByVal prm_ssyu_kbn As Integer, _
                                   ByVal prm_eda_no As Integer, _
                                   ByVal prm_date As String, _
                                   Optional ByVal prm_tbl_name As String = "T_献立予定食品") As Integer

        ' There is no Try block here, so errors from fncGetQueryData reach the caller without
        ' being wrapped.
        Dim clsDb As New clsDbMain
        Dim rev As Integer = 0

        Dim strSQL As String
        ' The CASE turns a NULL MAX into 0, so 0 means no row matches the key. The table name is
        ' inserted into the SQL text exactly as given.
        strSQL = String.Format("SELECT CASE WHEN MAX(連番) IS NULL THEN 0 ELSE MAX(連番) END [最大連番] FROM {0} ", prm_tbl_name)

        Dim strWHERE As String = "WHERE 施設番号={0} AND 時間区分={1} AND 食種区分={2} AND 献立枝番={3} AND 献立日='{4}' "
        ' The date has its single quotes doubled; the other keys are Integers.
        strWHERE = String.Format(strWHERE, prm_sisetu_no, prm_time_kbn, prm_ssyu_kbn, prm_eda_no, Replace(prm_date, "'", "''"))

        Using dt As DataTable = clsDb.fncGetQueryData(strSQL & strWHERE)
            ' An aggregate query without GROUP BY returns exactly one row, so this check normally
            ' passes.
            If dt.Rows.Count = 1 Then
                rev = CInt(dt.Rows(0)("最大連番"))
            End If
        End Using

        Return rev

    End Function
#End Region

#Region " 最大連番取得（基本食品名用） "
    ''' <summary>
    ''' 最大連番取得（基本食品名用)
    ''' </summary>
    ''' <param name="prm_kon_gen_no"></param>
    ''' <param name="prm_kon_ym"></param>
    ''' <param name="prm_time_kbn"></param>
    ''' <param name="prm_ssyu_kbn"></param>
    ''' <param name="prm_eda_no"></param>
    ''' <param name="prm_kon_no"></param>
    ''' <param name="prm_tbl_name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetMaxMeiNoGen(ByVal prm_kon_gen_no As Integer, _
                                      ByVal prm_kon_ym As String, _
                                      ByVal prm_time_kbn As Integer, _
                                      ByVal prm_ssyu_kbn As Integer, _
                                      ByVal prm_eda_no As Integer, _
                                      ByVal prm_kon_no As Integer, _
                                      Optional ByVal prm_tbl_name As String = "T_献立基本食品") As Integer

        Dim clsDb As New clsDbMain
        Dim rev As Integer = 0

        Dim strSQL As String
        ' Same NULL-to-0 handling as fncGetMaxMeiNo, with the table name again inserted as given.
        strSQL = String.Format("SELECT CASE WHEN MAX(連番) IS NULL THEN 0 ELSE MAX(連番) END [最大連番] FROM {0} ", prm_tbl_name)

        Dim strWHERE As String = "WHERE 献立原案番号={0} AND 献立年月='{1}' AND 時間区分={2} AND 食種区分={3} AND 献立枝番={4} AND 献立番号={5} "
        ' Only 献立年月 is text, and its single quotes are doubled; the other five keys are Integers.
        strWHERE = String.Format(strWHERE, prm_kon_gen_no, Replace(prm_kon_ym, "'", "''"), prm_time_kbn, prm_ssyu_kbn, prm_eda_no, prm_kon_no)


        ' There is no Try block here either, so query errors propagate unchanged.
        Using dt As DataTable = clsDb.fncGetQueryData(strSQL & strWHERE)
            If dt.Rows.Count = 1 Then
                rev = CInt(dt.Rows(0)("最大連番"))
            End If
        End Using

        Return rev

    End Function
#End Region


End Class
