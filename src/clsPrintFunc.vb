' Collects report data into Hashtables keyed by 食品構成コード or 支払分類コード, adds per-person grams, amounts
' and nutrient values into their entries, and turns the totals into averages and ratios; it also
' offers lookups, counts, WHERE-clause builders and arithmetic helpers for printing. The
' constructor copies the database handle, 時間区分, 食種区分, 献立原案番号, caption, print number and user name
' from a clsBasePrint, and the two WHERE builders reuse those settings. The accumulation methods
' expect a table filled by fncGetShnKsiInfo, fncGetShnKsiInfoFromKbn or fncGetSihiBunInfo, and
' subCalcRation runs after them; compound foods are split over their component foods before
' accumulation.
Imports ComCalLib.clsShard
Imports ComCalLib.clsBasePrint

''' <summary>
''' 印刷用クラス(共通関数)
''' </summary>
''' <remarks>印刷処理に使用する関数群</remarks>
Public Class clsPrintFunc
    '食品構成のWhere句格納用        
    Private Const pri_conWhere_ShnKey As String = "TBL.食品群 = {0} AND TBL.食品コード = {1} AND TBL.食品枝番 = '{2}' "
    ''' <summary>
    ''' Helper object behind every fncHasuShori step in this class, the nutrient lookup fncGetEiyoka
    ''' used by subSumData, and the fncGetKijunKodukeNoFromKbn fallback in fncGetShnKsiInfoData.
    ''' </summary>
    Private pri_clsCom As New clsCommon
    ''' <summary>
    ''' Database handle taken from clsBasePrint in the constructor; every query in this class goes
    ''' through its fncGetTblData.
    ''' </summary>
    Private pri_clsDb As clsDbMain
    ''' <summary>
    ''' Store for the comma-separated 換算率 string, read by fncGetGmnData_KanzanData and written by
    ''' fncUpdGmnData_Kanzan.
    ''' </summary>
    Private pri_clsUserConf As New clsUserConfig
    ''' <summary>
    ''' Used only by fncGetGenSqlWhere, where it fills the 献立原案番号 condition.
    ''' </summary>
    Private pri_konGenNo As Integer
    ''' <summary>
    ''' Placed into every WHERE clause built by fncGetSqlWhere and fncGetGenSqlWhere as the 時間区分
    ''' condition, so all 献立 queries of one instance share it.
    ''' </summary>
    Private pri_timeKbn As Integer
    ''' <summary>
    ''' Placed into every WHERE clause built by fncGetSqlWhere and fncGetGenSqlWhere as the 食種区分
    ''' condition.
    ''' </summary>
    Private pri_shokushuKbn As Integer
    ''' <summary>
    ''' Title passed to fncShowMessage when a master table returns no rows; subSetCaption can fill
    ''' it only while it is empty.
    ''' </summary>
    Private pri_strCaption As String
    ''' <summary>
    ''' Together with pri_userNm, identifies the user configuration entry that holds the 換算率 values.
    ''' </summary>
    Private pri_printNo As clsEnum.e_gmn_prt_no
    Private pri_userNm As String
  ''' <summary>
  ''' Supplies netu to fncGetEiyoka in subSumData and the tax_rate table indexed by rate kbn in
  ''' fncGetTax.
  ''' </summary>
  Private pri_sys_inf As clsShard.srtSystem
  Protected pro_clsDate As New clsDate
    ''' <summary>
    ''' Four entries whose labels sit at indexes 1 to 3, so a 献立 kind number can index it directly.
    ''' </summary>
    Protected pro_strKonKind() As String = {"", "基本", "予定", "実績"}

    ''' <summary>
    ''' Reads every setting from the clsBasePrint once; the Integer and String values are held in
    ''' this instance, so later changes to those settings in that object are not seen here.
    ''' </summary>
    Sub New(ByVal prm_clsBasePrint As clsBasePrint)
        With prm_clsBasePrint
            pri_clsDb = .fncGetClsDb()
            pri_konGenNo = .fncGetKonGenNo()
            pri_timeKbn = .fncGetTimeKbn()
            pri_shokushuKbn = .fncGetShokushuKbn()
            pri_sys_inf = .fncGetSysInf()
            pri_strCaption = .fncGetCaption()
            pri_printNo = .fncGetPrintNo()
            pri_userNm = .fncGetPrmkey_Form.user_nm
        End With
    End Sub

    ''キャプション設定
    ''<param name="prm_strCaption">設定するキャプション</param>
    Public Sub subSetCaption(ByVal prm_strCaption As String)
        'キャプション項目が設定されていない場合、キャプションをセット
        If pri_strCaption = "" Then
            ' Because only an empty caption is replaced, a caption supplied by clsBasePrint wins
            ' over one passed here, and repeated calls keep the first non-empty value.
            pri_strCaption = prm_strCaption
        End If
    End Sub

    ''' <summary>
    ''' 食品構成指定印刷用食品構成コード取得処理(施設番号指定)
    ''' </summary>
    ''' <param name="prm_intShnKsiGrpCd">食品構成グループ</param>
    ''' <param name="prm_intSchoolNo">食品構成コード取得用施設番号</param>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_intBaseKozukeNo">基準とする個付番号</param>
    ''' <param name="prm_intshnKsiCd_Min">SQLで指定する食品構成コードの最小値</param>
    ''' <param name="prm_intshnKsiCd_Max">SQLで指定する食品構成コードの最大値</param>
    ''' <returns>SQL指定された食品構成数</returns>
    ''' <remarks></remarks>
    Public Function fncGetShnKsiInfo(ByVal prm_intShnKsiGrpCd As Integer, ByVal prm_intSchoolNo As Integer, _
                                     ByRef prm_ListShnKsi As Hashtable, ByRef prm_intShnKsiCdList() As Integer, ByRef prm_intBaseKozukeNo As Integer, _
                                     Optional ByVal prm_intshnKsiCd_Min As Integer = -1, Optional ByVal prm_intshnKsiCd_Max As Integer = 9999, Optional ByVal prm_intEiyoMax As Integer = -1) As Integer
        ' Facility-number form: passes type 1 with -1 as the unused 施設区分, so the 施設区分 and base
        ' 個付番号 are read from the masters for that facility.
        Return fncGetShnKsiInfoData(prm_intShnKsiGrpCd, _
                                    1, _
                                    prm_intSchoolNo, _
                                    -1, _
                                    prm_ListShnKsi, _
                                    prm_intShnKsiCdList, _
                                    prm_intBaseKozukeNo, _
                                    prm_intshnKsiCd_Min, _
                                    prm_intshnKsiCd_Max, _
                                    prm_intEiyoMax)
    End Function

    ''' <summary>
    ''' 食品構成指定印刷用食品構成コード取得処理(施設区分指定)
    ''' </summary>
    ''' <param name="prm_intShnKsiGrpCd">食品構成グループ</param>
    ''' <param name="prm_intSchoolKbn">食品構成コード取得用施設区分</param>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_intBaseKozukeNo">基準とする個付番号</param>
    ''' <param name="prm_intshnKsiCd_Min">SQLで指定する食品構成コードの最小値</param>
    ''' <param name="prm_intshnKsiCd_Max">SQLで指定する食品構成コードの最大値</param>
    ''' <returns>SQL指定された食品構成数</returns>
    ''' <remarks></remarks>
    Public Function fncGetShnKsiInfoFromKbn(ByVal prm_intShnKsiGrpCd As Integer, ByVal prm_intSchoolKbn As Integer, _
                                     ByRef prm_ListShnKsi As Hashtable, ByRef prm_intShnKsiCdList() As Integer, ByRef prm_intBaseKozukeNo As Integer, _
                                     Optional ByVal prm_intshnKsiCd_Min As Integer = -1, Optional ByVal prm_intshnKsiCd_Max As Integer = 9999, Optional ByVal prm_intEiyoMax As Integer = -1) As Integer
        ' 施設区分 form: passes type 2 with -1 as the unused facility number, so the given 施設区分 is
        ' used as is and the base 個付番号 comes from that 区分.
        Return fncGetShnKsiInfoData(prm_intShnKsiGrpCd, _
                                    2, _
                                    -1, _
                                        prm_intSchoolKbn, _
                                        prm_ListShnKsi, _
                                        prm_intShnKsiCdList, _
                                        prm_intBaseKozukeNo, _
                                        prm_intshnKsiCd_Min, _
                                        prm_intshnKsiCd_Max, _
                                        prm_intEiyoMax)
    End Function

    ''' <summary>
    ''' 食品構成指定印刷用食品構成コード取得処理(施設区分指定)
    ''' </summary>
    ''' <param name="prm_intShnKsiGrpCd">食品構成グループ</param>
    ''' <param name="prm_intType">　1:施設番号指定　2:施設区分指定</param>
    ''' <param name="prm_intSchoolKbn">食品構成コード取得用施設区分</param>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_intBaseKozukeNo">基準とする個付番号</param>
    ''' <param name="prm_intshnKsiCd_Min">SQLで指定する食品構成コードの最小値</param>
    ''' <param name="prm_intshnKsiCd_Max">SQLで指定する食品構成コードの最大値</param>
    ''' <returns>SQL指定された食品構成数</returns>
    ''' <remarks></remarks>
    Private Function fncGetShnKsiInfoData(ByVal prm_intShnKsiGrpCd As Integer, ByVal prm_intType As Integer, _
                                          ByVal prm_intSchoolNo As Integer, ByVal prm_intSisetuKbn As Integer, _
                                          ByRef prm_ListShnKsi As Hashtable, ByRef prm_intShnKsiCdList() As Integer, ByRef prm_intBaseKozukeNo As Integer, _
                                 Optional ByVal prm_intshnKsiCd_Min As Integer = -1, Optional ByVal prm_intshnKsiCd_Max As Integer = 9999, Optional ByVal prm_intEiyoMax As Integer = -1) As Integer
        ' Resolves a 施設区分 and base 個付番号, then loads every row of the given 食品構成グループ into
        ' prm_ListShnKsi keyed by code and into prm_intShnKsiCdList in row order. The list and
        ' array always hold all rows; only the returned count is limited to codes in Min..Max.
        Try
            Dim strWhere As String
            Dim intSisetuKbn As Integer
            Dim intShnKsiCount As Integer

            ' The count stays 0 unless the loop below finishes; any failure leaves this method
            ' through the catch blocks instead of returning.
            fncGetShnKsiInfoData = 0
            'ヘッダーで設定した個付番号を取得
            prm_intBaseKozukeNo = -1

            ' Type 1 looks the 施設区分 up from the facility master; any other type takes
            ' prm_intSisetuKbn as given.
            If prm_intType = 1 Then
                '施設区分を取得
                strWhere = "施設番号 = {0} "
                ' The same 施設番号 condition is reused for both the facility master and the base 個付
                ' master below.
                strWhere = String.Format(strWhere, prm_intSchoolNo)
                Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, , strWhere)
                    ' Rows(0) needs a matching facility row; with none, DataRowCollection throws
                    ' IndexOutOfRangeException, which the final catch wraps in ThrowException.
                    intSisetuKbn = Integer.Parse(dt.Rows(0).Item("施設区分"))
                End Using

                Using dt2 As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, , strWhere)
                    ' The base 個付 master must also hold a row for this facility; unlike the type 2
                    ' branch there is no fallback here.
                    prm_intBaseKozukeNo = Integer.Parse(dt2.Rows(0).Item("個付番号"))
                End Using
            Else
                ' Type 2 trusts the caller's 施設区分; it also selects the 基準値 column read inside the
                ' loop.
                intSisetuKbn = prm_intSisetuKbn

                Using dtAns As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, , "施設区分 = " & intSisetuKbn)

                    'データが存在しない場合は施設区分に対する基準個付を取得する。
                    If dtAns.Rows.Count > 0 Then
                        ' The first matching row wins when the 区分 has several base 個付 rows.
                        prm_intBaseKozukeNo = dtAns.Rows(0).Item("個付番号")
                    Else
                        ' With no row for the 区分, the number comes from fncGetKijunKodukeNoFromKbn
                        ' instead.
                        prm_intBaseKozukeNo = pri_clsCom.fncGetKijunKodukeNoFromKbn(intSisetuKbn)
                    End If
                End Using
            End If

            ' Reset right before the load so counts and entries left from an earlier call on the
            ' same Hashtable do not mix with this group.
            intShnKsiCount = 0
            prm_ListShnKsi.Clear()

            '食品構成指定印刷用食品構成コード取得処理について
            '食品構成コードMAX20は、食品構成コードは4桁
            '食品構成の採用栄養価番号１～６を取得するとする
            'SQL文作成
            strWhere = "食品構成グループコード = " & prm_intShnKsiGrpCd
            ' Rows are read in the order fncGetTblData returns them, and that order becomes intPos
            ' and the array order.
            Using dt3 As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnksi, , strWhere)
                ' An empty group shows the w_no_save message with 食品構成 as its text and aborts with
                ' PrintException; by then the Hashtable is already cleared and prm_intBaseKozukeNo
                ' already set.
                If dt3.Rows.Count = 0 Then
                    Dim strMessage As String = "食品構成"
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pri_strCaption, , , , , strMessage)
                    Throw New PrintException
                End If

                ' ReDim gives the caller a new array sized to the row count, replacing whatever
                ' array was passed in.
                ReDim prm_intShnKsiCdList(dt3.Rows.Count - 1)
                'データ格納
                For i As Integer = 0 To dt3.Rows.Count - 1
                    Dim dr As DataRow = dt3.Rows(i)
                    Dim shnKsi As New srtShnKsi
                    Dim intShnKsiCd As Integer

                    ' Keys are boxed Integer values, so later lookups with ContainsKey must also
                    ' use Integer codes to match.
                    intShnKsiCd = Integer.Parse(dr("食品構成コード"))

                    ' intPos is 1-based: the first row gets 1, the tenth gets 10.
                    shnKsi.intPos = i + 1
                    shnKsi.strNm = dr("食品構成名").ToString()
                    ' The column name is built from the 施設区分, so 区分 3 reads 基準値3; a 区分 with no
                    ' such column makes the row access throw.
                    shnKsi.decBase = Decimal.Parse(dr("基準値" & intSisetuKbn))

                    ' Nutrient arrays are sized only for a positive maximum; subSumData and
                    ' subCalcRation index them from 0 to their own maximum minus 1, so they must
                    ' be called with a maximum no larger than this one.
                    If prm_intEiyoMax > 0 Then
                        ReDim shnKsi.decEiyoTotal(prm_intEiyoMax - 1)
                        ReDim shnKsi.dblEiyo(prm_intEiyoMax - 1)
                    End If

                    ' Hashtable.Add throws ArgumentException if the group holds the same 食品構成コード
                    ' twice.
                    prm_ListShnKsi.Add(intShnKsiCd, shnKsi)

                    '引き渡された食品構成コードに含まれる場合はカウント数を増やす
                    If prm_intshnKsiCd_Min <= intShnKsiCd And intShnKsiCd <= prm_intshnKsiCd_Max Then
                        ' The range check is inclusive at both ends: codes 1, 5 and 12 with Min 1
                        ' and Max 10 give a count of 2, while the table and array still hold all
                        ' three.
                        intShnKsiCount += 1
                    End If

                    ' Array slot i holds the code of row i, so prm_intShnKsiCdList(intPos - 1)
                    ' gives the key of each entry.
                    prm_intShnKsiCdList(i) = intShnKsiCd
                Next
            End Using
            ' Returned only after every row is stored.
            fncGetShnKsiInfoData = intShnKsiCount
        Catch ex As ThrowException
            ' A ThrowException from a nested call gets this method appended to its route and is
            ' rethrown unchanged; any other exception is wrapped once in the catch below, so each
            ' frame is recorded once.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 食品構成指定印刷用食品横項目番号取得処理(施設番号指定)
    ''' </summary>
    ''' <param name="prm_intSchoolNo">食品構成コード取得用施設番号</param>
    ''' <param name="prm_ListSihiBun">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_intSihiBunCdList">支払分コード配列</param>
    ''' <param name="prm_intBaseKozukeNo">基準とする個付番号</param>
    ''' <param name="prm_intSihiBunCd_Min">SQLで指定する支払分コードの最小値</param>
    ''' <param name="prm_intSihiBunCd_Max">SQLで指定する支払分コードの最大値</param>
    ''' <returns>SQL指定された食品構成数</returns>
    ''' <remarks></remarks>
    Public Function fncGetSihiBunInfo(ByVal prm_intSchoolNo As Integer, ByRef prm_ListSihiBun As Hashtable, ByRef prm_intSihiBunCdList() As Integer, _
                                      Optional ByRef prm_intBaseKozukeNo As Integer = 0, Optional ByVal prm_intSihiBunCd_Min As Integer = -1, Optional ByVal prm_intSihiBunCd_Max As Integer = 9999, _
                                      Optional ByVal prm_intEiyoMax As Integer = -1) As Integer
        ' Same loading pattern as fncGetShnKsiInfoData, but over the whole 支払分類 master with no
        ' group filter; the facility number only drives the two lookups before the load.
        Try
            Dim strWhere As String
            Dim intSisetuKbn As Integer
            Dim intShnKsiCount As Integer

            ' Stays 0 unless the whole load completes.
            fncGetSihiBunInfo = 0
            'ヘッダーで設定した個付番号を取得
            prm_intBaseKozukeNo = -1

            '施設区分を取得
            strWhere = "施設番号 = {0} "
            strWhere = String.Format(strWhere, prm_intSchoolNo)
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, , strWhere)
                ' Requires a facility row; with none, Rows(0) throws and the catch wraps it.
                intSisetuKbn = Integer.Parse(dt.Rows(0).Item("施設区分"))
            End Using

            Using dt2 As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, , strWhere)
                ' Requires a base 個付 row for the facility; there is no fallback here.
                prm_intBaseKozukeNo = Integer.Parse(dt2.Rows(0).Item("個付番号"))
            End Using

            intShnKsiCount = 0
            ' Cleared before loading so only the categories read below remain.
            prm_ListSihiBun.Clear()
            'SQL文作成
            Using dt3 As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shiharai)
                ' An empty master shows the w_no_save message with 支払分類 as its text and aborts
                ' with PrintException.
                If dt3.Rows.Count = 0 Then
                    Dim strMessage As String = "支払分類"
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pri_strCaption, , , , , strMessage)
                    Throw New PrintException
                End If

                ' A new array replaces the caller's, one slot per category row.
                ReDim prm_intSihiBunCdList(dt3.Rows.Count - 1)
                'データ格納
                For i As Integer = 0 To dt3.Rows.Count - 1
                    Dim dr As DataRow = dt3.Rows(i)
                    Dim shiBun As New srtShnKsi
                    Dim intShiBunCd As Integer

                    ' Keys are Integer 支払分類コード values; subCalcKingaku must be given codes of the
                    ' same type to match.
                    intShiBunCd = Integer.Parse(dr("支払分類コード"))

                    ' decBase is not assigned here, unlike the 食品構成 load.
                    shiBun.intPos = i + 1
                    shiBun.strNm = dr("支払分類名").ToString()

                    ' Arrays are sized only when a positive nutrient count is given, matching what
                    ' subSumData needs.
                    If prm_intEiyoMax > 0 Then
                        ReDim shiBun.decEiyoTotal(prm_intEiyoMax - 1)
                        ReDim shiBun.dblEiyo(prm_intEiyoMax - 1)
                    End If

                    ' A duplicate 支払分類コード makes Hashtable.Add throw.
                    prm_ListSihiBun.Add(intShiBunCd, shiBun)

                    '引き渡された食品構成コードに含まれる場合はカウント数を増やす
                    If prm_intSihiBunCd_Min <= intShiBunCd And intShiBunCd <= prm_intSihiBunCd_Max Then
                        ' Counted only when Min <= code <= Max; with the defaults -1 and 9999
                        ' every code from -1 to 9999 counts.
                        intShnKsiCount += 1
                    End If

                    prm_intSihiBunCdList(i) = intShiBunCd
                Next
            End Using
            ' The count of in-range categories, while the table and array hold all of them.
            fncGetSihiBunInfo = intShnKsiCount
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 支払分類指定印刷用金額計算処理
    ''' </summary>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_srtShnKey">食品キー情報</param>
    ''' <param name="prm_decKingaku">単価・栄養素量・3訂食品成分表の微量栄養素(E、B6、B12、ビタミンC)を含まない栄養素項目へ取得した金額を設定する場合</param>
    ''' <param name="prm_intShiharaiBunCd">食品構成コード</param>
    ''' <param name="prm_intFukugouFlg">複合食品計算　1 複合食品しない 2 複合食品する</param>
    ''' <remarks></remarks>
    Public Sub subCalcKingaku( _
                   ByRef prm_ListShnKsi As Hashtable, _
                   ByVal prm_srtShnKey As srtShnKey, _
                   ByVal prm_decKingaku As Decimal, _
                   ByVal prm_intShiharaiBunCd As Integer, _
                   ByVal prm_intFukugouFlg As Integer)

        ' The amount travels in the grams slot; with the shiharaibun group the Exec method skips
        ' the 戻し multiplication, so the amount is added unscaled. Nutrient work is off (-1,
        ' Nothing), and the explicit -1 group code keeps the check that skips code -1.
        subCalcSesshuRyouExec(clsEnum.e_shnkousei_grp.shiharaibun, _
                prm_ListShnKsi, prm_srtShnKey, prm_decKingaku, prm_intShiharaiBunCd, 1, prm_intFukugouFlg, -1, Nothing, True, -1)

    End Sub

    ''' <summary>
    ''' 食品構成指定印刷用摂取量計算処理
    ''' </summary>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_srtShnKey">食品キー情報</param>
    ''' <param name="prm_decHitoriG">ひとり分の食品グラム数</param>
    ''' <param name="prm_intShnKsiCd">食品構成コード</param>
    ''' <param name="prm_decModoshi">正味、廃棄正味算出時の各可食部率</param>
    ''' <param name="prm_intFukugouFlg">複合食品フラグ</param>
    ''' <remarks></remarks>
    Public Sub subCalcSesshuRyou( _
                   ByRef prm_ListShnKsi As Hashtable, _
                   ByVal prm_srtShnKey As srtShnKey, _
                   ByVal prm_decHitoriG As Decimal, _
                   ByVal prm_intShnKsiCd As Integer, _
                   ByVal prm_decModoshi As Decimal, _
                   ByVal prm_intFukugouFlg As Integer)

        ' Nutrient count -1 means subSumData only adds grams to decTotal; the group code parameter
        ' falls back to its default of -1.
        subCalcSesshuRyouExec(clsEnum.e_shnkousei_grp.shnksi, _
                prm_ListShnKsi, prm_srtShnKey, prm_decHitoriG, prm_intShnKsiCd, prm_decModoshi, prm_intFukugouFlg, -1, Nothing, True)

    End Sub

    ''' <summary>
    ''' 食品構成指定印刷用摂取量計算処理
    ''' </summary>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_srtShnKey">食品キー情報</param>
    ''' <param name="prm_decHitoriG">ひとり分の食品グラム数</param>
    ''' <param name="prm_intShnKsiCd">食品構成コード</param>
    ''' <param name="prm_decModoshi">正味、廃棄正味算出時の各可食部率</param>
    ''' <param name="prm_intFukugouFlg">複合食品フラグ</param>
    ''' <remarks></remarks>
    Public Sub subCalcSesshuRyou( _
                   ByRef prm_ListShnKsi As Hashtable, _
                   ByVal prm_srtShnKey As srtShnKey, _
                   ByVal prm_decHitoriG As Decimal, _
                   ByVal prm_intShnKsiCd As Integer, _
                   ByVal prm_decModoshi As Decimal, _
                   ByVal prm_intFukugouFlg As Integer, _
                   ByVal prm_intEiyoMax As Integer, _
                   ByVal prm_srtEiyoInfo() As srtEiyoka, _
                   ByVal prm_blnNetsu As Boolean)

        ' Passes nutrient settings through, so subSumData also adds values into decEiyoTotal; the
        ' arrays in each entry must already be sized by the loader.
        subCalcSesshuRyouExec(clsEnum.e_shnkousei_grp.shnksi, _
                prm_ListShnKsi, prm_srtShnKey, prm_decHitoriG, prm_intShnKsiCd, prm_decModoshi, prm_intFukugouFlg, prm_intEiyoMax, prm_srtEiyoInfo, prm_blnNetsu)

    End Sub

    ''' <summary>
    ''' 食品構成指定印刷用摂取量計算処理
    ''' </summary>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_srtShnKey">食品キー情報</param>
    ''' <param name="prm_decHitoriG">ひとり分の食品グラム数</param>
    ''' <param name="prm_decModoshi">正味、廃棄正味算出時の各可食部率</param>
    ''' <param name="prm_intGrpCd">食品構成グループコード</param>
    ''' <param name="prm_intShnKsiCd">食品構成コード</param>
    ''' <param name="prm_intFukugouFlg">複合食品フラグ</param>
    ''' <remarks></remarks>
    Protected Sub subCalcSesshuRyouExec( _
                   ByVal prm_intGrpCd As clsEnum.e_shnkousei_grp, _
                   ByRef prm_ListShnKsi As Hashtable, _
                   ByVal prm_srtShnKey As srtShnKey, _
                   ByVal prm_decHitoriG As Decimal, _
                   ByVal prm_intShnKsiCd As Integer, _
                   ByVal prm_decModoshi As Decimal, _
                   ByVal prm_intFukugouFlg As Integer, _
                   ByVal prm_intEiyoMax As Integer, _
                   ByVal prm_srtEiyoInfo() As srtEiyoka, _
                   ByVal prm_blnNetsu As Boolean, _
                   Optional ByVal prm_intShnKsiGrpCd As Integer = -1)

        ' Shared worker for all calcs: scales the grams by the 戻し factor for 食品構成 groups, tries
        ' the compound split when the flag is 1, and otherwise adds into the entry for
        ' prm_intShnKsiCd. Codes with no entry in the table are skipped without error.
        Dim decShiyoG As Decimal
        Dim decHonteki As Decimal

        Try
            '0gならば処理を終了
            If prm_decHitoriG = 0 Then
                ' A zero amount ends the call before any lookup, so zero rows never touch the
                ' table or the database.
                Exit Sub
            End If

            '個付食品グループ 構成コードで全てチェックしの呼出の場合は、ここまでとする
            If prm_intShnKsiGrpCd = -1 Then
                ' Because every public caller leaves the group code at -1, a code of -1 from the
                ' caller means the food is not counted at all.
                If prm_intShnKsiCd = -1 Then
                    Exit Sub
                End If
            End If

            decShiyoG = prm_decHitoriG
            'グラム数に基準量を掛ける
            If prm_intGrpCd = clsEnum.e_shnkousei_grp.shnksi Then
                ' Only 食品構成 groups are scaled: 50 g with a 戻し factor of 0.85 gives 42.5, passed
                ' through fncHasuShori with 2 digits; for 支払分類 the amount is used unchanged.
                decShiyoG = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_decHitoriG * prm_decModoshi, 2)
            End If

            decHonteki = 0
            '複合食品の場合
            If prm_intFukugouFlg = "1" Then
                ' A True result becomes a nonzero Decimal, so the single-entry path below runs
                ' only when no compound rows were found. The compound split receives the raw
                ' prm_decHitoriG, not the scaled decShiyoG.
                decHonteki = fucCalcSesshuRyouExec_Fukugou(prm_intGrpCd, prm_ListShnKsi, prm_srtShnKey, prm_decHitoriG, prm_intEiyoMax, prm_srtEiyoInfo, prm_blnNetsu, prm_intShnKsiGrpCd)
            End If

            '複合食品ではない場合
            If decHonteki = 0 Then
                ' A food whose code is not in the loaded table adds nothing; no error is raised.
                If prm_ListShnKsi.ContainsKey(prm_intShnKsiCd) Then

                    Dim shnksi As srtShnKsi

                    shnksi = DirectCast(prm_ListShnKsi(prm_intShnKsiCd), srtShnKsi)

                    '合計値計算処理 (複合食品食品ではないときの処理)
                    '合計値を計算されたリストをハッシュテーブルにセットしなおす
                    subSumData(prm_srtShnKey, decShiyoG, prm_intEiyoMax, prm_srtEiyoInfo, prm_blnNetsu, shnksi)

                    ' The modified entry is stored back under the same key so the Hashtable holds
                    ' the new totals.
                    prm_ListShnKsi(prm_intShnKsiCd) = shnksi

                End If
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>食品構成コード取得処理</summary>
    ''' <param name="prm_intGrpCd">食品グループコード(食品構成のくくり)</param>
    ''' <param name="prm_srtShnKey">食品キー</param>
    ''' <param name="prm_intShnKsiCd">食品構成コード(戻り値)</param>
    ''' <param name="prm_intShnKsiGrpCd">個付食品グループ 構成コードで全てチェックしの場合は食品構成Ｇコードの値</param>
    ''' <returns>処理の成否(成功: TRUE, 失敗: FALSE)</returns>
    ''' <remarks>内部のみで使用。</remarks>
    Protected Overridable Function fncGetShnKsiCd( _
                          ByVal prm_intGrpCd As clsEnum.e_shnkousei_grp, _
                          ByVal prm_srtShnKey As srtShnKey, _
                          ByRef prm_intShnKsiCd As Integer, _
                          ByVal prm_intShnKsiGrpCd As Integer) As Integer

        ' Finds the 食品構成コード or 支払分類コード of one food in the food master. The code is returned
        ' through prm_intShnKsiCd, with -1 when the food is missing; callers test that value.
        Dim blnFind As Boolean = False          '見つかった場合はTRUE
        Dim intShnKsiCd As Integer = -1         '食品構成コード
        Dim strWhere As String = ""
        Dim strItemName As String
        Try
            'SQL文の設定を行う
            strWhere = pri_conWhere_ShnKey
            'SQL文(Where句)の設定
            strWhere = strWhere.Replace("TBL.", "")
            ' The TBL. prefix is removed, so group 1, code 23 yields 食品群 = 1 AND 食品コード = 23 AND
            ' 食品枝番 = '<branch after fncStzSql>'.
            strWhere = String.Format(strWhere, prm_srtShnKey.intGun, prm_srtShnKey.intCode, pri_clsDb.fncStzSql(prm_srtShnKey.strEda))

            'SQLの実行
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shokuhin _
                         , , strWhere)

                '見つかった場合
                If dt.Rows.Count > 0 Then
                    ' The column read depends on the group: 支払分類 groups take 支払分類コード, all others
                    ' 食品構成コード.
                    strItemName = "食品構成コード"

                    If prm_intGrpCd = clsEnum.e_shnkousei_grp.shiharaibun Then
                        strItemName = "支払分類コード"
                    End If
                    '食品コードの取得
                    intShnKsiCd = Integer.Parse(dt.Rows(0).Item(strItemName))
                    ' Only the first matching food row is read.
                    blnFind = True
                End If
            End Using

            '出力項目のセット
            prm_intShnKsiCd = intShnKsiCd
            ' The Boolean becomes an Integer on return: True gives -1 and False gives 0.
            fncGetShnKsiCd = blnFind
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>複合食品を元に食品構成の計算を行う。</summary>
    ''' <param name="prm_intGrpCd">食品グループコード(食品構成のくくり)</param>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <param name="prm_srtShnKey">食品キー</param>
    ''' <param name="decHitoriG">ひとり分の食品グラム数</param>
    ''' <returns>処理の成否(成功: TRUE, 失敗: FALSE)</returns>
    ''' <remarks>内部のみで使用。<br />
    ''' 複合食品に設定されている構成食品を対象に栄養価計算を行う。
    ''' </remarks>
    Private Function fucCalcSesshuRyouExec_Fukugou( _
                         ByVal prm_intGrpCd As clsEnum.e_shnkousei_grp, _
                         ByRef prm_ListShnKsi As Hashtable, _
                         ByVal prm_srtShnKey As srtShnKey, _
                         ByVal decHitoriG As Decimal, _
                         ByVal prm_intEiyoMax As Integer, _
                         ByVal prm_srtEiyoInfo() As srtEiyoka, _
                         ByVal prm_blnNetsu As Boolean, _
                         ByVal prm_intShnKsiGrpCd As Integer) As Boolean

        ' Splits prm_decHitoriG over the components listed for this food in the compound master
        ' and adds each part to the entry of that component's own code. Returns False only when
        ' the food has no compound rows, which lets the caller treat it as a plain food.
        Dim strWhere As String = ""         'Where句
        Dim decSiyobetu As Decimal          '使用量配列
        Dim i As Integer                    'サイクル変数
        Dim decWork As Decimal              '複合食品計算用変数
        Dim decHitoriGram As Decimal        '一個付分のグラム数
        Dim srtKoseiShnKey As srtShnKey     '食品キー情報保持用
        Dim intShnKsiCd As Integer          '食品構成コード
        Dim shiharaibun As srtShnKsi

        Try
            ' Starts False so an early exit on no rows reports not compound.
            fucCalcSesshuRyouExec_Fukugou = False

            'SQL文の設定を行う
            strWhere = pri_conWhere_ShnKey
            'SQL文(Where句)の設定
            strWhere = strWhere.Replace("TBL.", "M_複合食品.")
            ' The template's TBL. prefix becomes M_複合食品., so the key columns are read from the
            ' compound master.
            strWhere = String.Format(strWhere, prm_srtShnKey.intGun, prm_srtShnKey.intCode, pri_clsDb.fncStzSql(prm_srtShnKey.strEda))
            'SQLの実行
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_fukugou _
                            , , strWhere)

                '見つからない場合は終了
                If dt.Rows.Count = 0 Then
                    ' No compound rows: returning False hands the food to the single-entry path in
                    ' subCalcSesshuRyouExec.
                    Exit Function
                End If

                '一振り分の使用量の総計を初期化
                decSiyobetu = 0
                ' Every row but the last gets grams × 構成比率 / 100 through fncHasuShori with 2
                ' digits; the last gets what is left. With 100 g and ratios 30, 50 and 20, the
                ' first two get 100 × 0.30 and 100 × 0.50, and the last gets 100 minus their sum,
                ' so its own ratio is never read.
                For i = 0 To dt.Rows.Count - 1
                    'キー項目の設定
                    srtKoseiShnKey = New srtShnKey
                    ' Component keys come from the 構成 columns, so nutrients and codes below belong
                    ' to the component, not to the compound food.
                    srtKoseiShnKey.intGun = Integer.Parse(dt.Rows(i).Item("構成食品群"))
                    srtKoseiShnKey.intCode = Integer.Parse(dt.Rows(i).Item("構成食品コード"))
                    srtKoseiShnKey.strEda = dt.Rows(i).Item("構成食品枝番").ToString()

                    '使用量の振り分け
                    If i <> dt.Rows.Count - 1 Then
                        '一覧の構成比で振り分ける
                        decHitoriGram = decHitoriG * (Decimal.Parse(dt.Rows(i).Item("構成比率")) / 100)

                        '振り分けたグラム数を四捨五入
                        decHitoriGram = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decHitoriGram, 2)
                        ' Running sum of the parts already handed out, used to compute the last
                        ' row's remainder.
                        decSiyobetu = decSiyobetu + decHitoriGram
                    Else
                        '最後おあまりを適用
                        decHitoriGram = decHitoriG - decSiyobetu

                        'マイナスを防ぐため
                        If decHitoriGram < 0 Then
                            ' If the earlier ratios add up to more than 100, the remainder would
                            ' be negative; it is clamped to 0 instead.
                            decHitoriGram = 0
                        End If
                    End If

                    ' The component's own code decides which entry receives its grams; components
                    ' with no code get -1 and are skipped.
                    decWork = fncGetShnKsiCd(prm_intGrpCd, srtKoseiShnKey, intShnKsiCd, prm_intShnKsiGrpCd)
                    '見つからない場合は処理しない
                    If intShnKsiCd <> -1 Then
                        '構成別にグループ化されている食品リストから
                        '条件に合致する構成食品をピックアップし自日摂取量の計算処理を行う
                        If prm_ListShnKsi.ContainsKey(intShnKsiCd) Then

                            ' Only components whose code is in the loaded table accumulate; others
                            ' are dropped silently, yet the function still returns True.
                            shiharaibun = DirectCast(prm_ListShnKsi(intShnKsiCd), srtShnKsi)
                            '合計値計算処理
                            '合計値を計算されたリストをハッシュテーブルにセットしなおす
                            subSumData(srtKoseiShnKey, decHitoriGram, prm_intEiyoMax, prm_srtEiyoInfo, prm_blnNetsu, shiharaibun)

                            ' Stored back under the component's code so the Hashtable keeps the
                            ' new totals.
                            prm_ListShnKsi(intShnKsiCd) = shiharaibun

                        End If
                    End If
                Next

                '処理成功の場合はTRUEを返す
                fucCalcSesshuRyouExec_Fukugou = True
            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function


    ''' <summary>合計値計算処理</summary>
    ''' <param name="prm_srtShnKey">食品キー</param>
    ''' <param name="prm_decHitoriG">ひとり分の食品グラム数</param>
    ''' <remarks>内部のみで使用。<br />
    ''' </remarks>
    Private Sub subSumData( _
                  ByVal prm_srtShnKey As srtShnKey, _
                  ByVal prm_decHitoriG As Decimal, _
                  ByVal prm_intEiyoMax As Integer, _
                  ByVal prm_srtEiyoInfo() As srtEiyoka, _
                  ByVal prm_blnNetsu As Boolean, _
                  ByRef prm_srtShnKsi As srtShnKsi)

        ' Adds one portion into an entry: grams into decTotal and, when a nutrient count is given,
        ' each nutrient value into decEiyoTotal at the same index.
        Dim dblEiyoValue() As Double
        Dim i As Integer

        Try

            'グラム数を合計に加える
            prm_srtShnKsi.decTotal = prm_srtShnKsi.decTotal + prm_decHitoriG

            '栄養価区間ループ
            If prm_intEiyoMax > 0 Then
                ' Each pass calls fncGetEiyoka with the same food, grams, heat flag and
                ' pri_sys_inf.netu, and uses element i of the returned array, so that array must
                ' have at least prm_intEiyoMax elements.
                For i = 0 To prm_intEiyoMax - 1

                    '栄養価算出処理
                    dblEiyoValue = pri_clsCom.fncGetEiyoka(prm_srtEiyoInfo, prm_srtShnKey.intGun.ToString(), prm_srtShnKey.intCode.ToString(), prm_srtShnKey.strEda, Double.Parse(prm_decHitoriG.ToString()), prm_blnNetsu, pri_sys_inf.netu, "")

                    ' The Double goes through its string form into Decimal; decEiyoTotal must
                    ' already be sized, or indexing it fails.
                    prm_srtShnKsi.decEiyoTotal(i) += Decimal.Parse(dblEiyoValue(i).ToString())
                Next
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 食品構成指定印刷用比率・平均値計算処理(呼び出し後に「subCalcKingaku」又は「subCalcSesshuRyou」によりデータを設定すること)
    ''' </summary>
    ''' <param name="prm_intBaseCnt">　基準値で除算を行うための人数</param>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル)</param>
    ''' <remarks></remarks>
    Public Sub subCalcRation(ByVal prm_intBaseCnt As Integer, ByRef prm_ListShnKsi As Hashtable)
        ' Passes -1 and Nothing, so only the gram average and the ratio are computed and the
        ' nutrient arrays are left alone.
        subCalcRation(prm_intBaseCnt, prm_ListShnKsi, -1, Nothing)

    End Sub


    ''' <summary>
    ''' 食品構成指定印刷用比率・平均値計算処理(呼び出し後に「subCalcSesshuRyou」によりデータを設定すること)
    ''' </summary>
    ''' <param name="prm_intBaseCnt">　基準値で除算を行うための人数</param>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル)</param>
    ''' <param name="prm_srtEiyoInfo"></param>
    ''' <remarks></remarks>
    Public Sub subCalcRation(ByVal prm_intBaseCnt As Integer, ByRef prm_ListShnKsi As Hashtable, _
                             ByVal prm_intEiyoMax As Integer, ByVal prm_srtEiyoInfo() As srtEiyoka)
        ' Turns each entry's totals into a per-person average and a percentage of its base value,
        ' dividing by prm_intBaseCnt. A base count of 0 makes the Decimal division throw
        ' DivideByZeroException, which the catch wraps.
        Dim shnksi As srtShnKsi
        Try

            Dim intShnCoudList() As Integer
            Dim i As Integer

            ReDim intShnCoudList(prm_ListShnKsi.Count - 1)
            ' The keys are copied into an array first, so the loop can write values back without
            ' enumerating the live Hashtable while it changes; an empty table gives an empty array
            ' and no work.
            prm_ListShnKsi.Keys.CopyTo(intShnCoudList, 0)

            For Each intShnCd As Integer In intShnCoudList

                shnksi = DirectCast(prm_ListShnKsi(intShnCd), srtShnKsi)

                '平均値の計算
                shnksi.decAverage = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, shnksi.decTotal / prm_intBaseCnt, 2)
                ' The ratio starts at 0 and stays 0 for entries whose base is 0, avoiding a
                ' division by zero.
                shnksi.decRation = 0

                '比率の計算
                If Not shnksi.decBase = 0 Then
                    ' The ratio uses the already processed average: total 450 over 3 people gives
                    ' 150, and with base 120 the ratio is 150 / 120 × 100 = 125, passed through
                    ' fncHasuShori with 0 digits.
                    shnksi.decRation = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, shnksi.decAverage / shnksi.decBase * 100, 0)
                End If

                '栄養価区間ループ
                If prm_intEiyoMax > 0 Then
                    For i = 0 To prm_intEiyoMax - 1

                        ' Nutrient averages are divided without fncHasuShori, and the Decimal
                        ' result is stored as Double.
                        shnksi.dblEiyo(i) = shnksi.decEiyoTotal(i) / prm_intBaseCnt

                    Next

                End If

                ' The updated entry replaces the old one under its key.
                prm_ListShnKsi(intShnCd) = shnksi
            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 食品構成指定印刷用栄養価値クリア処理
    ''' </summary>
    ''' <param name="prm_ListShnKsi">印刷用栄養合計(ハッシュテーブル:食品群)</param>
    ''' <remarks></remarks>
    Public Sub subClearShnKsiValue(ByRef prm_ListShnKsi As Hashtable)
        ' Zeroes the totals, average and ratio of every entry and sets both nutrient arrays to
        ' Nothing while keeping names, positions and bases.
        Try
            Dim intShnCoudList() As Integer
            Dim shnksi As srtShnKsi

            ReDim intShnCoudList(prm_ListShnKsi.Count - 1)
            prm_ListShnKsi.Keys.CopyTo(intShnCoudList, 0)

            For Each intShnCd As Integer In intShnCoudList

                shnksi = DirectCast(prm_ListShnKsi(intShnCd), srtShnKsi)

                '値クリア
                shnksi.decTotal = 0
                shnksi.decAverage = 0
                shnksi.decRation = 0
                ' After this, the arrays are Nothing; subSumData or subCalcRation with a positive
                ' nutrient count would fail until the arrays are allocated again, as the loaders
                ' do.
                shnksi.decEiyoTotal = Nothing
                shnksi.dblEiyo = Nothing
                ' Written back so the cleared value is what the Hashtable holds.
                prm_ListShnKsi(intShnCd) = shnksi

            Next

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 食品構成コードの数を取得する
    ''' </summary>
    ''' <param name="prm_intShnKsiGrpCd">食品構成グループコード</param>
    ''' <param name="prm_intShnKsiCd_S">食品構成コードの開始値</param>
    ''' <param name="prm_intShnKsiCd_E">食品構成コードの終了値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function funGetShnKsiCdCount( _
                       ByVal prm_intShnKsiGrpCd As Integer, _
                       ByVal prm_intShnKsiCd_S As Integer, _
                       ByVal prm_intShnKsiCd_E As Integer) As Integer
        ' Counts the rows of one 食品構成グループ whose code lies between S and E; SQL BETWEEN includes
        ' both ends.
        Try
            Dim strWhere As String = ""

            funGetShnKsiCdCount = 0

            'SQL文作成
            strWhere = "食品構成グループコード = {0} AND 食品構成コード BETWEEN {1} AND {2}"
            ' Group 2 with S 1 and E 20 gives 食品構成グループコード = 2 AND 食品構成コード BETWEEN 1 AND 20.
            strWhere = String.Format(strWhere, Integer.Parse(prm_intShnKsiGrpCd), prm_intShnKsiCd_S, prm_intShnKsiCd_E)

            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shnksi, , strWhere)
                ' The row count of the query result is the answer; no rows give 0.
                funGetShnKsiCdCount = dt.Rows.Count
            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 支払食品分類件数を取得する
    ''' </summary>
    ''' <param name="prm_intSihiBunCd_S">支払分類コードの開始値</param>
    ''' <param name="prm_intSihiBunCd_E">支払分類コードの終了値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function funGetSihiBunCount(
                       ByVal prm_intSihiBunCd_S As Integer, _
                       ByVal prm_intSihiBunCd_E As Integer) As Integer
        ' Counts 支払分類 rows whose code lies in S..E inclusive, with no group filter.
        Try
            Dim strWhere As String = ""

            funGetSihiBunCount = 0

            'SQL文作成
            strWhere = "支払分類コード BETWEEN {0} AND {1}"
            strWhere = String.Format(strWhere, prm_intSihiBunCd_S, prm_intSihiBunCd_E)

            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_shiharai, , strWhere)
                ' No matching rows give 0.
                funGetSihiBunCount = dt.Rows.Count
            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString(),
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    '''   栄養価 - 小数桁表示
    ''' </summary>
    ''' <param name="prm_dblData">栄養価 (記憶単位).</param>
    ''' <param name="prm_srtEiyoInfo">栄養価情報.</param>
    ''' <returns>栄養価 (表示単位) - 四捨五入.<br/>
    ''' </returns>
    Public Overloads Function fncEiyoDecKetaFormat( _
                        ByVal prm_dblData() As Double, _
                        ByVal prm_srtEiyoInfo() As srtEiyoka, _
                        Optional ByRef prm_dblFormatData() As Double = Nothing) As Double()

        ' Passes each value through fncHasuShori with the 小数桁 of the nutrient at the same index,
        ' producing a new array as long as prm_srtEiyoInfo; prm_dblData must have at least that
        ' many elements.
        Dim intCount As Integer
        Dim strValueWk() As String
        Dim decValueWk As Decimal
        Dim i As Integer
        Dim intKeta As Integer
        Try
            ' Missing nutrient info returns Nothing rather than an empty array.
            If IsNothing(prm_srtEiyoInfo) Then
                Return Nothing
            End If

            intCount = prm_srtEiyoInfo.Length
            ReDim strValueWk(intCount - 1)
            ' The function's own return variable is sized here and filled in the loop.
            ReDim fncEiyoDecKetaFormat(intCount - 1)

            For i = 0 To intCount - 1
                '小数桁に合わせてデータを作成
                intKeta = prm_srtEiyoInfo(i).deci_keta
                ' Value i uses deci_keta of nutrient i, so both arrays must be in the same order,
                ' as subGetEiyoInfo produces.
                decValueWk = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dblData(i), intKeta)
                ' dblRet refers to the same array as the return variable, so writing slot i fills
                ' the result.
                Dim dblRet As Double() = fncEiyoDecKetaFormat : dblRet(i) = Double.Parse(decValueWk.ToString())
            Next

            Return fncEiyoDecKetaFormat

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                     System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 献立内料理数の取得
    ''' </summary>
    ''' <param name="prm_intSchoolNo">施設番号</param>
    ''' <param name="prm_intEda">献立枝番</param>
    ''' <param name="prm_strDateS">献立日開始日</param>
    ''' <param name="prm_strDateE">献立日終了日</param>
    ''' <returns>献立内料理数</returns>
    ''' <remarks></remarks>
    Public Function fncGetKonCnt( _
                        ByVal prm_intSchoolNo As Integer, _
                        ByVal prm_intEda As Integer, _
                        ByVal prm_strDateS As String, _
                        ByVal prm_strDateE As String, _
                        Optional ByVal prm_intKonKind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei) As Integer
        ' Counts how many times 献立日 changes from one result row to the next, over the given
        ' facility, 枝番 and date range.
        Try
            Dim intKonRyoCnt As Integer = 0 '戻り値
            Dim strBeforeDate As String = ""
            Dim strSelect As String
            Dim strWhere As String
            Dim strTblnm As String
            Dim e_dtp_kind As clsEnum.e_data_kind

            'データの取得
            If prm_intKonKind = clsEnum.e_kon_kind.jisseki Then
                ' The 実績 kind reads the 実績 料理 table; every other kind, including the default,
                ' reads the 予定 table.
                e_dtp_kind = clsEnum.e_data_kind.p_Print3_jsk
                strTblnm = "T_献立実績料理"
            Else
                e_dtp_kind = clsEnum.e_data_kind.p_Print3_yti
                strTblnm = "T_献立予定料理"
            End If

            ' The table name is passed so each condition is prefixed with it.
            strWhere = fncGetSqlWhere(strTblnm, prm_intSchoolNo, prm_intEda, prm_strDateS, prm_strDateE)
            Using dt As DataTable = pri_clsDb.fncGetTblData(e_dtp_kind, , strWhere)

                intKonRyoCnt = 0
                For i As Integer = 0 To dt.Rows.Count - 1
                    '前回の献立日と異なる場合にカウント数を増やす
                    strSelect = dt.Rows(i).Item("献立日").ToString()
                    ' A date is counted on every change, so rows for one date must arrive
                    ' together: dates A, A, B give 2, but A, B, A give 3. No rows give 0.
                    If strSelect <> strBeforeDate Then
                        intKonRyoCnt += 1
                        strBeforeDate = strSelect
                    End If
                Next
            End Using
            Return intKonRyoCnt
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 原案内料理数の取得
    ''' </summary>
    ''' <param name="prm_intSchoolNo">施設番号</param>
    ''' <param name="prm_strDate">献立年月</param>
    ''' <param name="prm_intEda">献立枝番</param>
    ''' <returns>原案内料理数</returns>
    ''' <remarks></remarks>
    Public Function fncGetGenKonCnt( _
                        ByVal prm_intSchoolNo As Integer, _
                        ByVal prm_strDate As String, _
                        ByVal prm_intEda As Integer) As Integer
        ' Counts changes of 献立番号 across the draft rows for the facility, 献立年月 and 枝番 filtered by
        ' fncGetGenSqlWhere.
        Try
            Dim intKonRyoCnt As Integer = 0 '戻り値
            Dim intBeforeRecipeNo As Integer = -1
            Dim strWhere As String
            Dim strKey As String

            Dim intRecipeNo As Integer

            ' Facility numbers outside 0 to 8 return 0 without querying.
            If prm_intSchoolNo < 0 Or 8 < prm_intSchoolNo Then
                fncGetGenKonCnt = 0
                Exit Function
            End If

            ' The draft number, 時間区分 and 食種区分 come from the constructor, not from the arguments.
            strWhere = fncGetGenSqlWhere(prm_strDate, prm_intEda)

            ' The facility number goes as a string in the key argument of fncGetTblData rather
            ' than into the WHERE clause.
            strKey = prm_intSchoolNo

            'データの取得
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_gen, , strWhere, , strKey)
                intKonRyoCnt = 0
                For i As Integer = 0 To dt.Rows.Count - 1
                    intRecipeNo = Integer.Parse(dt.Rows(i).Item("献立番号"))
                    ' Starting from -1 makes the first row count; like fncGetKonCnt, only adjacent
                    ' changes are counted, so 1, 1, 2 gives 2.
                    If intRecipeNo <> intBeforeRecipeNo Then
                        intKonRyoCnt += 1
                        intBeforeRecipeNo = intRecipeNo
                    End If
                Next
            End Using
            Return intKonRyoCnt
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 献立内料理数の取得
    ''' </summary>
    ''' <param name="prm_intSchoolNo">施設番号</param>
    ''' <param name="prm_intEda">献立枝番</param>
    ''' <param name="prm_strKonDate">献立日</param>
    ''' <param name="prm_intKonKind">基本/予定/実績 献立 (開始日 - 終了日)</param>
    ''' <returns>献立内料理数</returns>
    ''' <remarks></remarks>
    Public Function fncGetRyoCnt( _
                        ByVal prm_intSchoolNo As Integer, _
                        ByVal prm_intEda As Integer, _
                        ByVal prm_strKonDate As String, _
                        Optional ByVal prm_intKonKind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei) As Integer
        ' Returns the COUNT of 料理番号 for one facility, 枝番 and single 献立日, choosing 実績 or 予定 tables
        ' by kind.
        Try
            Dim intKonRyoCnt As Integer = 0 '戻り値
            Dim strWhere As String
            Dim strTableName As String
            Dim strSelect As String
            Dim e_dtp_kind As clsEnum.e_data_kind
            'データの設定
            Dim intKonRyoShnCnt As Integer = 0

            ' The 実績 kind reads the 実績 table; all other kinds read the 予定 table.
            strTableName = IIf(prm_intKonKind = clsEnum.e_kon_kind.jisseki, "T_献立実績料理", "T_献立予定料理")

            ' The count is requested as the alias 登録料理数, which is read back below.
            strSelect = "COUNT(" + strTableName + ".料理番号) AS 登録料理数"

            ' Start and end are the same date, so the range covers one day.
            strWhere = fncGetSqlWhere(strTableName, prm_intSchoolNo, prm_intEda, prm_strKonDate, prm_strKonDate)

            e_dtp_kind = IIf(prm_intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print8_jsk, clsEnum.e_data_kind.p_Print8_yti)

            intKonRyoShnCnt = 0
            '料理数の取得
            Using rs As DataTable = pri_clsDb.fncGetTblData(e_dtp_kind, strSelect, strWhere)

                ' Row 0 is read directly; a DBNull count becomes 0.
                If IsDBNull(rs.Rows(0).Item("登録料理数")) Then
                    intKonRyoShnCnt = 0
                Else
                    intKonRyoShnCnt = Integer.Parse(rs.Rows(0).Item("登録料理数"))
                End If
            End Using

            intKonRyoCnt = intKonRyoShnCnt

            Return intKonRyoCnt

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 献立内料理明細の存在数の取得
    ''' </summary>
    ''' <param name="prm_intSchoolNo">施設番号</param>
    ''' <param name="prm_intEda">献立枝番</param>
    ''' <param name="prm_strKonDate">献立日</param>
    ''' <param name="prm_intKonKind">基本/予定/実績 献立 (開始日 - 終了日)</param>
    ''' <returns>献立内料理数</returns>
    ''' <remarks></remarks>
    Public Function fncGetKonMeisaiCnt( _
                        ByVal prm_intSchoolNo As Integer, _
                        ByVal prm_intEda As Integer, _
                        ByVal prm_strKonDate As String, _
                        Optional prm_blnKsiShnFlg As Boolean = False, _
                        Optional ByVal prm_intKonKind As clsEnum.e_kon_kind = clsEnum.e_kon_kind.yotei, _
                        Optional ByVal prm_blnRyoriCnt As Boolean = True) As Integer
        ' Counts food rows for one day, optionally adding each row's 複合食品数, and optionally adds
        ' the dish count from fncGetRyoCnt.
        Try
            Dim intKonRyoCnt As Integer = 0 '戻り値
            Dim strWhere As String
            Dim strTableName As String

            Dim intRyoriCnt As Integer
            Dim intKozukeShnCnt As Integer


            Dim e_dtp_kind As clsEnum.e_data_kind

            Dim drwKon As DataRow

            Dim intCnt As Integer

            strTableName = IIf(prm_intKonKind = clsEnum.e_kon_kind.jisseki, "T_献立実績食品", "T_献立予定食品")

            ' The dish count is always queried, even when prm_blnRyoriCnt leaves it out of the
            ' result.
            intRyoriCnt = fncGetRyoCnt(prm_intSchoolNo, prm_intEda, prm_strKonDate, prm_intKonKind)

            intKozukeShnCnt = 0


            ' Same facility, 枝番 and single-day filter as the dish count; the next line adds the 個付
            ' condition.
            strWhere = fncGetSqlWhere(strTableName, prm_intSchoolNo, prm_intEda, prm_strKonDate, prm_strKonDate)
            '個付指定の場合には個付の食品も含められるように修正
            strWhere += " AND ((" + strTableName + ".個付フラグ = 0) OR (" + strTableName + ".個付フラグ = 1 AND " + strTableName + ".個付番号 = 0))"

            ' The 実績 kind selects the 実績 food query, all others the 予定 query.
            e_dtp_kind = IIf(prm_intKonKind = clsEnum.e_kon_kind.jisseki, clsEnum.e_data_kind.p_Print31_jsk, clsEnum.e_data_kind.p_Print31_yti)


            '料理数の取得
            Using rs As DataTable = pri_clsDb.fncGetTblData(e_dtp_kind, , strWhere)
                For intCnt = 0 To rs.Rows.Count - 1
                    drwKon = rs.Rows(intCnt)
                    If prm_blnKsiShnFlg Then
                        intKozukeShnCnt += Integer.Parse(drwKon.Item("複合食品数"))
                    End If
                    ' Each food row counts once, plus its 複合食品数 when prm_blnKsiShnFlg is set.
                    intKozukeShnCnt += 1
                Next
            End Using

            ' With 3 dishes and 5 food rows, one of them holding 2 compound components and the
            ' flag set, the food count is 7 and the result is 10; without prm_blnRyoriCnt it is 7.
            If prm_blnRyoriCnt Then
                '献立内料理数の設定
                fncGetKonMeisaiCnt = intRyoriCnt + intKozukeShnCnt
            Else
                fncGetKonMeisaiCnt = intKozukeShnCnt
            End If
            Return fncGetKonMeisaiCnt
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 共通のSQL文（Where句）を取得する
    ''' </summary>
    ''' <param name="prm_strTblNm">SQL文に使用するテーブル名</param>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_strKonDateS">献立日_開始</param>
    ''' <param name="prm_strKonDateE">献立日_終了</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetSqlWhere(ByVal prm_strTblNm As String, ByVal prm_intShisetsuNo As Integer, ByVal prm_intEda As Integer, _
                                   ByVal prm_strKonDateS As String, ByVal prm_strKonDateE As String) As String
        ' Wraps the single facility and 枝番 in one-element arrays so the array form below builds =
        ' conditions.
        Return fncGetSqlWhere(prm_strTblNm, {prm_intShisetsuNo}, {prm_intEda}, prm_strKonDateS, prm_strKonDateE)

    End Function


    ''' <summary>
    ''' 共通のSQL文（Where句）を取得する
    ''' </summary>
    ''' <param name="prm_strTblNm">SQL文に使用するテーブル名</param>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_strKonDateS">献立日_開始</param>
    ''' <param name="prm_strKonDateE">献立日_終了</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetSqlWhere(ByVal prm_strTblNm As String, ByVal prm_intShisetsuNo As Integer, ByVal prm_intEda() As Integer, _
                                   ByVal prm_strKonDateS As String, ByVal prm_strKonDateE As String) As String
        ' Wraps the single facility so only the 枝番 can produce an IN list.
        Return fncGetSqlWhere(prm_strTblNm, {prm_intShisetsuNo}, prm_intEda, prm_strKonDateS, prm_strKonDateE)

    End Function


    ''' <summary>
    ''' 共通のSQL文（Where句）を取得する
    ''' </summary>
    ''' <param name="prm_strTblNm">SQL文に使用するテーブル名</param>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_strKonDateS">献立日_開始</param>
    ''' <param name="prm_strKonDateE">献立日_終了</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetSqlWhere(ByVal prm_strTblNm As String, ByVal prm_intShisetsuNo() As Integer, ByVal prm_intEda As Integer, _
                                   ByVal prm_strKonDateS As String, ByVal prm_strKonDateE As String) As String
        ' Wraps the single 枝番 so only the facility can produce an IN list.
        Return fncGetSqlWhere(prm_strTblNm, prm_intShisetsuNo, {prm_intEda}, prm_strKonDateS, prm_strKonDateE)
    End Function

    ''' <summary>
    ''' 共通のSQL文（Where句）を取得する
    ''' </summary>
    ''' <param name="prm_strTblNm">SQL文に使用するテーブル名</param>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_strKonDateS">献立日_開始</param>
    ''' <param name="prm_strKonDateE">献立日_終了</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetSqlWhere(ByVal prm_strTblNm As String, _
                                   ByVal prm_intShisetsuNo() As Integer, _
                                   ByVal prm_intEda() As Integer, _
                                   ByVal prm_strKonDateS As String, _
                                   ByVal prm_strKonDateE As String _
                                   ) As String
        ' Builds the shared 献立 WHERE clause: facility and 枝番 use = for one value and IN for
        ' several, 時間区分 and 食種区分 come from the constructor, and the dates become an inclusive
        ' BETWEEN. Every column is prefixed with the table name via placeholder {6}.
        Try

            fncGetSqlWhere = ""

            Dim intSisetuCount As Integer
            Dim intEdaCount As Integer
            Dim strSisetu As String
            Dim strEda As String

            intSisetuCount = prm_intShisetsuNo.Length
            strSisetu = ""
            ' Joins the numbers with commas: {1, 2, 5} becomes 1,2,5.
            For i As Integer = 0 To intSisetuCount - 1
                If i <> 0 Then
                    strSisetu += ","
                End If

                strSisetu &= prm_intShisetsuNo(i)
            Next

            intEdaCount = prm_intEda.Length
            strEda = ""
            ' Same joining as for facilities; an empty array leaves the string empty and takes the
            ' IN branch.
            For i As Integer = 0 To intEdaCount - 1
                If i <> 0 Then
                    strEda += ","
                End If

                strEda &= prm_intEda(i)
            Next

            'SQL文作成
            If intSisetuCount = 1 Then
                ' Exactly one facility gives =, any other count gives IN.
                fncGetSqlWhere += "{6}.施設番号 = {0} " & Environment.NewLine
            Else
                fncGetSqlWhere += "{6}.施設番号 IN ({0}) " & Environment.NewLine
            End If

            fncGetSqlWhere += "AND {6}.時間区分 = {1} " & Environment.NewLine
            fncGetSqlWhere += "AND {6}.食種区分 = {2} " & Environment.NewLine

            If intEdaCount = 1 Then
                fncGetSqlWhere += "AND {6}.献立枝番 = {3} " & Environment.NewLine
            Else
                fncGetSqlWhere += "AND {6}.献立枝番 IN ({3}) " & Environment.NewLine
            End If

            ' Dates are inserted inside quotes exactly as given, so callers pass them in the
            ' format the table stores.
            fncGetSqlWhere += "AND {6}.献立日 BETWEEN '{4}' AND '{5}' " & Environment.NewLine

            ' For table T with facilities {1, 2}, 枝番 {0} and dates S and E, the result is T.施設番号
            ' IN (1,2) AND T.時間区分 = <timeKbn> AND T.食種区分 = <shokushuKbn> AND T.献立枝番 = 0 AND T.献立日
            ' BETWEEN 'S' AND 'E', one condition per line.
            fncGetSqlWhere = String.Format(fncGetSqlWhere, strSisetu, pri_timeKbn, _
                                           pri_shokushuKbn, strEda, _
                                           prm_strKonDateS, prm_strKonDateE, _
                                            prm_strTblNm)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function


    ''' <summary>
    ''' T_献立基本料理に対してSQL文（Where句）を取得する
    ''' </summary>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_strKonDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetGenSqlWhere(ByVal prm_strKonDate As String, ByVal prm_intEda As Integer) As String


        ' WHERE clause for the draft table; the draft number, 時間区分 and 食種区分 come from the
        ' constructor, and the 献立年月 is quoted as given.
        fncGetGenSqlWhere = ""
        fncGetGenSqlWhere = "T_献立基本料理.献立原案番号 =  {0} " & Environment.NewLine
        fncGetGenSqlWhere += "AND T_献立基本料理.献立年月 = '{1}' " & Environment.NewLine

        fncGetGenSqlWhere += "AND T_献立基本料理.時間区分 = {2} " & Environment.NewLine
        fncGetGenSqlWhere += "AND T_献立基本料理.食種区分 = {3} " & Environment.NewLine
        fncGetGenSqlWhere += "AND T_献立基本料理.献立枝番 = {4} " & Environment.NewLine

        fncGetGenSqlWhere = String.Format(fncGetGenSqlWhere, pri_konGenNo, _
                                      prm_strKonDate, pri_timeKbn, _
                                      pri_shokushuKbn, prm_intEda)

    End Function

    ''' <summary>
    ''' 廃棄量の算出処理
    ''' </summary>
    ''' <param name="prm_dblHitoriG">ひとり分のグラム数</param>
    ''' <param name="prm_decZanRitu">廃棄率</param>
    ''' <returns>廃棄量の算出結果</returns>
    ''' <remarks>「ひとり分のグラム数*廃棄率」を計算し、小数第二位を四捨五入する。</remarks>
    Public Function fncGetZanshoku( _
                    ByVal prm_dblHitoriG As Double, _
                    ByVal prm_decZanRitu As Decimal) As Double
        ' Returns grams minus grams × rate / 100, passed through fncHasuShori with 2 digits.
        Dim dblAns As Double

        Try

            ' 80 g with rate 25 gives 80 - 80 × 25 / 100 = 60.
            dblAns = prm_dblHitoriG - prm_dblHitoriG * Convert.ToDouble(prm_decZanRitu) / 100

            dblAns = Convert.ToDouble((pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblAns, 2)))

            Return dblAns
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
    ''' <summary>
    ''' 充足率および残差の算出処理
    ''' </summary>
    ''' <param name="prm_dblEiyo">栄養素量</param>
    ''' <param name="prm_dblKijun">基準量</param>
    ''' <returns>充足率および残差の算出結果</returns>
    ''' <remarks>「(栄養素量 / 基準量) * 100」を計算し、小数第一位を四捨五入する。</remarks>
    Public Function fncGetJusokuRitu( _
                    ByVal prm_dblEiyo As Double, _
                    ByVal prm_dblKijun As Decimal) As Double

        ' Returns nutrient / base × 100 passed through fncHasuShori with 1 digit, or 0 when either
        ' input is 0.
        Dim dblAns As Double

        Try

            '値が設定されていない場合は処理を行わない
            If prm_dblEiyo = 0 Or prm_dblKijun = 0 Then
                Return 0
            End If

            ' Nutrient 45 with base 60 gives 45 / 60 × 100 = 75.
            dblAns = Convert.ToDouble(pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dblEiyo / prm_dblKijun * 100, 1))

            Return dblAns
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 平均値の算出を行う
    ''' </summary>
    ''' <param name="prm_dblTotal">献立日数に対する栄養素量の合計値</param>
    ''' <param name="prm_lngDayCnt">献立日数</param>
    ''' <returns></returns>
    ''' <remarks>「栄養素量の合計値 / 献立日数」の演算を行った後、四捨五入を行う。</remarks>
    Public Function fncGetHeikin( _
                    ByVal prm_dblTotal As Double, _
                    ByVal prm_lngDayCnt As Long, _
                    ByVal prm_decKeta As Decimal) As Double
        ' Divides the total by the day count and passes it through fncHasuShori with prm_decKeta
        ' digits; a zero total or zero day count returns 0.
        Dim dblAns As Double      '計算結果を取得する変数

        Try

            '計算できない場合は処理を行わない
            If prm_dblTotal = 0 Or prm_lngDayCnt = 0 Then
                Return 0
            End If

            ' A total of 1250 over 5 days gives 250 before fncHasuShori.
            dblAns = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dblTotal / prm_lngDayCnt, prm_decKeta)

            Return dblAns
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)


        End Try
    End Function

    ''' <summary>
    ''' 熱量に対する栄養素量の比を算出する
    ''' </summary>
    ''' <param name="prm_dblValue">栄養素量</param>
    ''' <param name="prm_dblCal">熱量</param>
    ''' <returns>熱量に対する栄養素量の算出結果[小数第一位四捨五入]</returns>
    ''' <remarks>「単位熱量当たりの栄養素量 = 栄養素量 / 熱量 * 100」の演算を行った後、四捨五入を行う。</remarks>
    Public Function fncGetCalRatio( _
                    ByVal prm_dblValue As Double, _
                    ByVal prm_dblCal As Double, _
                    ByVal prm_ratiokbn As clsEnum.e_cal_ratio_kbn) As Double
        ' Returns the energy share of a nutrient for the kbn given: Protein uses the value as is,
        ' Iou and Tou multiply it by 4, Iou9 by 9, then × 100 / energy and fncHasuShori with 1
        ' digit. Any other kbn, or a zero input, returns 0.
        Dim dblWork As Double
        Try
            dblWork = 0

            '計算出来ない場合は結果は０
            If prm_dblValue = 0 Or prm_dblCal = 0 Then
                Return 0
            End If

            Select Case prm_ratiokbn
                'たん白質の場合
                Case clsEnum.e_cal_ratio_kbn.Protein
                    dblWork = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dblValue / prm_dblCal * 100, 1)

                    'いおう酸の場合
                Case clsEnum.e_cal_ratio_kbn.Iou
                    ' With Iou, 20 and energy 600 give 80 / 600 × 100 = 13.33…, passed through
                    ' fncHasuShori with 1 digit.
                    dblWork = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (prm_dblValue * 4) / prm_dblCal * 100, 1)
                    'いおう酸の場合
                Case clsEnum.e_cal_ratio_kbn.Iou9
                    ' Same as Iou but with a factor of 9: 10 and energy 600 give 90 / 600 × 100 =
                    ' 15.
                    dblWork = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (prm_dblValue * 9) / prm_dblCal * 100, 1)

                    '糖類の場合
                Case clsEnum.e_cal_ratio_kbn.Tou
                    ' Same factor of 4 as Iou.
                    dblWork = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, (prm_dblValue * 4) / prm_dblCal * 100, 1)

            End Select

            Return dblWork

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try
    End Function

    ''' <summary>
    ''' 栄養価・パーセンテージ計算処理
    ''' </summary>
    ''' <param name="prm_dblValue">値 (栄養素または食品群)</param>
    ''' <param name="prm_dblTotal">栄養素または食品群の計</param>
    ''' <returns>百分比 [小数第１桁四捨五入].</returns>
    ''' <remarks>「 (栄養素または食品群単位熱量 / 栄養素単位熱量の計) * 100」の演算を行った後、小数第一位を四捨五入する。</remarks>
    Public Function fncGetRatio( _
                        ByVal prm_dblValue As Double, _
                        ByVal prm_dblTotal As Double, _
                        Optional ByVal prm_intYuketa As Integer = 1) As Double

        ' Returns value / total × 100 through fncHasuShori with prm_intYuketa digits, default 1; a
        ' zero total returns 0.
        Try
            fncGetRatio = 0

            If Not prm_dblTotal = 0 Then
                '百分比を計算する。
                fncGetRatio = Convert.ToDouble(pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, prm_dblValue / prm_dblTotal * 100, prm_intYuketa))
            End If

            Return fncGetRatio
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function


    ''' <summary>
    ''' 基本個付番号の取得処理
    ''' </summary>
    ''' <param name="prm_intschoolNo">施設番号</param>
    ''' <returns>基本個付番号</returns>
    ''' <remarks></remarks>
    Public Function fncGetBaseKozukeNo(ByVal prm_intschoolNo As Integer) As Integer

        ' Reads the first base 個付 row for the facility; with no row, Rows(0) throws and the catch
        ' wraps it.
        Dim intKozukeBase As Integer
        Dim strWhere As String = ""
        Try

            'SQL文作成
            strWhere = "施設番号 = {0} "
            strWhere = String.Format(strWhere, prm_intschoolNo)


            Using dtKozuke As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, , strWhere)
                '個付番号の取得
                intKozukeBase = Integer.Parse(dtKozuke.Rows(0).Item("個付番号"))
            End Using

            Return intKozukeBase
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 施設区分名を取得する。
    ''' </summary>
    ''' <param name="prm_intschoolNo">施設番号</param>
    ''' <returns>施設区分名</returns>
    ''' <remarks></remarks>
    Public Function fncGetSstKbnNm(ByVal prm_intschoolNo As Integer) As String
        ' Returns the 施設区分名 of the facility, or an empty string when no row matches.
        Dim strSstKbnNm As String = ""
        Dim strWhere As String = ""
        Try
            'SQL文作成           
            strWhere = "M_施設.施設番号 = {0} " & Environment.NewLine
            strWhere = String.Format(strWhere, prm_intschoolNo)

            '施設区分の設定
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print14, , strWhere)
                If dt.Rows.Count > 0 Then
                    ' Only the first matching row is read.
                    strSstKbnNm = dt.Rows(0).Item("施設区分名")
                End If
            End Using
            Return strSstKbnNm
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 使用量単価を再計算する
    ''' </summary>
    ''' <param name="prm_decShiyouKansan">使用量換算データ</param>
    ''' <param name="prm_decOrgTanka">今回の単価</param>
    ''' <param name="prm_decOrgKansan">今回の使用量換算データ</param>
    ''' <param name="prm_intYuketa">有効桁数</param>
    ''' <returns>価格</returns>
    ''' <remarks></remarks>
    Public Function fncGetShiyouRyouTanka(
                               ByVal prm_decShiyouKansan As Decimal,
                               ByVal prm_decOrgTanka As Decimal,
                               ByVal prm_decOrgKansan As Decimal,
                               Optional ByVal prm_intYuketa As Integer = 2) As Decimal

        ' Scales the original price by the ratio of the two 換算 values and passes it through
        ' fncHasuShori with prm_intYuketa digits; -1 in either input counts as 0. This method has
        ' no Try block, so errors reach the caller unwrapped.
        Dim decShiyouKansan As Decimal
        Dim decOrgKansan As Decimal
        Dim decTanka As Decimal

        decTanka = prm_decOrgTanka
        '使用量換算データ
        decShiyouKansan = IIf(prm_decShiyouKansan = -1, 0, prm_decShiyouKansan)
        '今回の使用量換算データ
        decOrgKansan = IIf(prm_decOrgKansan = -1, 0, prm_decOrgKansan)

        ' A zero or -1 original 換算 gives a price of 0 instead of a division by zero.
        If Not decOrgKansan = 0 Then
            ' Price 200 with 使用量換算 500 and original 換算 1000 gives 200 × 0.5 = 100.
            decTanka = decTanka * (decShiyouKansan / decOrgKansan)
            decTanka = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, decTanka, prm_intYuketa)
        Else
            decTanka = 0
        End If

        Return decTanka
    End Function

    ''' <summary>
    ''' 消費税算出処理
    ''' </summary>
    ''' <param name="prm_Kingaku">金額</param>
    ''' <param name="prm_HasuMode">端数処理 1:四捨五入 2:切り捨て 3:切り上げ</param>
    ''' <param name="prm_intYuketa">有効桁数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetTax(ByVal prm_Kingaku As Double, _
                               Optional ByVal prm_HasuMode As clsEnum.e_hasu_mode = clsEnum.e_hasu_mode.kirisute, _
                               Optional ByVal prm_intYuketa As Integer = 2, _
                               Optional ByVal prm_TaxrateKbn As clsEnum.e_tax_rate_kbn = clsEnum.e_tax_rate_kbn.tax1) As Decimal

        ' Multiplies the amount by the rate for the given kbn from pri_sys_inf.tax_rate and by
        ' 0.01, then applies fncHasuShori in the given mode; the default mode is kirisute with 2
        ' digits. No Try block wraps errors here.
        Dim decTokeiTaxMae As Decimal
        Dim decTokeiTax As Decimal

        ' 1000 at a rate of 8 gives 1000 × 8 × 0.01 = 80 before fncHasuShori.
        decTokeiTaxMae = prm_Kingaku * Convert.ToDouble(pri_sys_inf.tax_rate(prm_TaxrateKbn)) * 0.01

        '端数処理
        decTokeiTax = pri_clsCom.fncHasuShori(prm_HasuMode, decTokeiTaxMae, prm_intYuketa)

        Return decTokeiTax
    End Function

    ''' <summary>
    ''' 施設区分を取得する。
    ''' </summary>
    ''' <param name="prm_intschoolNo">施設番号</param>
    ''' <param name="prm_strSstKbnNm">施設名</param>
    ''' <returns>施設区分</returns>
    ''' <remarks></remarks>
    Public Function fncGetSstKbn(ByVal prm_intschoolNo As Integer, _
                                 Optional ByRef prm_strSstKbnNm As String = "") As Integer
        ' Returns the 施設区分 of the facility and, through the optional ByRef, its name; with no row,
        ' Rows(0) throws and the catch wraps it.
        Dim intSstKbn As Integer
        Dim strWhere As String = ""

        Try
            'SQL文作成
            strWhere = "施設番号 = {0} "
            strWhere = String.Format(strWhere, prm_intschoolNo)

            '施設区分の設定
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print14, , strWhere)
                ' Only the first matching row is read for both values.
                intSstKbn = Integer.Parse(dt.Rows(0).Item("施設区分"))
                prm_strSstKbnNm = dt.Rows(0).Item("施設区分名").ToString()
            End Using
            Return intSstKbn
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 施設名を取得する。
    ''' </summary>
    ''' <param name="prm_intschoolNo">施設番号</param>
    ''' <returns>施設名</returns>
    ''' <remarks></remarks>
    Public Function fncGetSstNm(ByVal prm_intschoolNo As Integer) As String
        ' Returns the facility name or an empty string when no row matches.
        Dim strSstNm As String = ""
        Dim strWhere As String = ""
        Try
            'SQL文作成
            strWhere = "施設番号 = {0} "
            strWhere = String.Format(strWhere, prm_intschoolNo)

            '施設名の設定
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, , strWhere)
                If dt.Rows.Count > 0 Then
                    strSstNm = dt.Rows(0).Item("施設名").ToString()
                End If
            End Using
            Return strSstNm
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 献立年月設定処理
    ''' </summary>
    ''' <param name="prm_strYM_S">開始年月</param>
    ''' <param name="prm_strYM_E">終了年月</param>
    ''' <param name="prm_intMonthMax">月最大値</param>
    ''' <param name="prm_Month">月情報(保存用)</param>
    ''' <param name="prm_MonthVal">月情報(取得用)</param>
    ''' <remarks></remarks>
    Public Sub subSetMonthInfo(ByVal prm_strYM_S As String, ByVal prm_strYM_E As String, ByVal prm_intMonthMax As Integer, _
                               ByRef prm_Month As Hashtable, ByRef prm_MonthVal As ArrayList)

        ' Fills prm_Month with one yyyyMM key per month from start to end, each mapped to its
        ' 0-based index, and prm_MonthVal with the month numbers in the same order. At most
        ' prm_intMonthMax + 1 months are added.
        Dim objDate As Date
        Dim objEndDate As Date
        Dim objNowDate As Date
        Dim strYM As String
        Dim intMonth As Integer

        Try
            ' Both collections are cleared first, so earlier contents never carry over.
            prm_Month.Clear()
            prm_MonthVal.Clear()

            ' Both inputs must be yyyyMM; 01 is appended and any other format makes ParseExact
            ' throw, which the catch wraps.
            objDate = Date.ParseExact(prm_strYM_S & "01", "yyyyMMdd", Nothing)
            objEndDate = Date.ParseExact(prm_strYM_E & "01", "yyyyMMdd", Nothing)

            objNowDate = objDate
            ' The loop runs from 0 to prm_intMonthMax inclusive and stops once past the end month:
            ' an end three months after the start with a maximum of 12 adds indexes 0 to 3; an end
            ' before the start adds nothing.
            For i As Integer = 0 To prm_intMonthMax

                If objNowDate > objEndDate Then
                    Exit For
                End If

                strYM = objNowDate.ToString("yyyyMM")
                intMonth = Integer.Parse(objNowDate.ToString("MM"))

                ' The index stored per key is the column position, so looking up a yyyyMM key
                ' gives where that month belongs.
                prm_Month.Add(strYM, i)
                prm_MonthVal.Add(intMonth)

                objNowDate = objNowDate.AddMonths(1)
            Next
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 牛乳としているか否かのチェック処理
    ''' </summary>
    ''' <param name="prm_intschoolNo">施設番号</param>
    ''' <param name="prm_intEdaNo">献立枝番</param>
    ''' <param name="prm_strKonDate">献立日</param>
    ''' <param name="prm_intRyoNo">料理番号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncChkMilkRyo(ByVal prm_intschoolNo As Integer, ByVal prm_intEdaNo As Integer, _
                                  ByVal prm_strKonDate As String, ByVal prm_intRyoNo As Integer) As Boolean
        ' Checks only the 予定 food table for the given facility, 枝番, date and dish with 個付番号 0, and
        ' reports whether the first row's 食品牛乳フラグ equals 1000.
        Dim strWhere As String = ""

        fncChkMilkRyo = False
        Try
            'SQL文の設定を行う
            strWhere = fncGetSqlWhere("T_献立予定食品", prm_intschoolNo, prm_intEdaNo, prm_strKonDate, prm_strKonDate)
            '料理の個付番号に0をセット
            strWhere += "AND (T_献立予定食品.個付番号 = 0)" & Environment.NewLine
            ' The dish number narrows the rows to one dish, so only that dish's foods are checked.
            strWhere += "AND (T_献立予定食品.料理番号 = " & prm_intRyoNo & ")" & Environment.NewLine
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print30 _
                                    , , strWhere)

                '存在しない場合はデータなし
                If dt.Rows.Count > 0 Then
                    '食品牛乳フラグが1000の場合は牛乳の料理とする
                    If dt.Rows(0).Item("食品牛乳フラグ") = 1000 Then
                        ' Only the first returned row decides; no row leaves the result False.
                        fncChkMilkRyo = True
                    End If
                End If

            End Using
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Returns the 枝番 and its name as number:name with a trailing space, or an empty string when
    ''' the 枝番 has no master row.
    ''' </summary>
    Public Function fncGetEdaNm(ByVal prm_intEdaNo As Integer) As String
        Dim strEdaNm As String = ""
        Dim strWhere As String = ""
        Try
            'SQL文作成
            strWhere = "献立枝番 = {0} "
            strWhere = String.Format(strWhere, prm_intEdaNo)

            '枝番名称の設定
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eda, , strWhere)
                If dt.Rows.Count > 0 Then
                    ' For 枝番 2 the result is 2: followed by the name and a space.
                    strEdaNm = "{0}:{1} "
                    strEdaNm = String.Format(strEdaNm, prm_intEdaNo, dt.Rows(0).Item("献立枝番名").ToString())
                End If
            End Using
            Return strEdaNm
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 個付食品の金額を取得する
    ''' </summary>
    ''' <param name="prm_intSchoolNo">施設番号</param>
    ''' <param name="prm_intEdaNo">献立枝番号</param>
    ''' <param name="prm_strDate">採用日</param>
    ''' <param name="prm_intRenban">個付連番</param>
    ''' <returns>(消費税を含まない)個付金額 </returns>
    ''' <remarks></remarks>
    Public Function fncGetKozukeKin(ByVal prm_intSchoolNo As Integer, _
                                    ByVal prm_intEdaNo As Integer, _
                                    ByVal prm_strDate As String, _
                                    ByVal prm_intRenban As Integer, _
                                    ByVal prm_intKonKind As clsEnum.e_kon_kind, _
                                    ByRef prm_dblTax As Decimal) As Decimal
        ' Sums each matching row's 使用量 × 単価, passed through fncHasuShori with 2 digits, for one 連番
        ' on one day among rows with 個付番号 other than 0. Tax for rows with 課税区分 soto_tax is summed
        ' separately into prm_dblTax, which this return value excludes.
        Dim strTable As String
        Dim strWhere As String
        Dim dblTanka As Double
        Dim dblShiyouryo As Double
        Dim dtp_kind As clsEnum.e_data_kind

        fncGetKozukeKin = 0

        Try
            strTable = ""
            'テーブル設定
            If prm_intKonKind = clsEnum.e_kon_kind.jisseki Then
                ' 実績 uses the 実績 food query and table; all other kinds use 予定.
                dtp_kind = clsEnum.e_data_kind.p_Print2_jsk
                strTable = "T_献立実績食品"
            Else
                dtp_kind = clsEnum.e_data_kind.p_Print2_yti
                strTable = "T_献立予定食品"
            End If

            '共通のSQL文（Where句）を取得する
            strWhere = ""
            'SQL文作成
            strWhere = fncGetSqlWhere(strTable, prm_intSchoolNo, prm_intEdaNo, prm_strDate, prm_strDate)
            ' The 連番 narrows the rows to one 個付 line of the day.
            strWhere += "AND " + strTable + ".連番 = " & prm_intRenban & Environment.NewLine
            '個付番号が0以外のデータを対象とする
            strWhere += "AND " + strTable + ".個付番号 <> 0 "

            dblShiyouryo = 0
            dblTanka = 0
            ' Reset before the loop, so tax from an earlier call never carries into this one.
            prm_dblTax = 0

            Using dt As DataTable = pri_clsDb.fncGetTblData(dtp_kind, , strWhere)
                For intCnt As Integer = 0 To dt.Rows.Count - 1
                    dblShiyouryo = Double.Parse(dt.Rows(intCnt).Item("使用量"))
                    ' 使用量 0.5 with 単価 300 gives 150 before fncHasuShori; that row amount is both
                    ' added to the total and the base for its tax.
                    dblTanka = pri_clsCom.fncHasuShori(clsEnum.e_hasu_mode.sisyagonyu, dblShiyouryo * dt.Rows(intCnt).Item("単価"), 2)

                    fncGetKozukeKin += dblTanka

                    '消費税のセット
                    If dt.Rows(intCnt).Item("課税区分") = clsEnum.e_tax_kbn.soto_tax Then
                        ' Each row's tax is computed by fncGetTax with kirisute and 2 digits at
                        ' that row's own rate kbn, then summed.
                        prm_dblTax += fncGetTax(dblTanka, clsEnum.e_hasu_mode.kirisute, 2, dt.Rows(intCnt).Item("消費税率区分"))
                    End If
                Next
            End Using

            Return fncGetKozukeKin
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function


    ''' <summary>
    ''' 発注量の端数丸め
    ''' </summary>
    ''' <param name="prm_HachuRyo">発注量</param>
    ''' <param name="prm_Marume">端数処理</param>
    ''' <returns>発注量 {解説}端数処理（マスタメンテで設定する44項目）の結果を返す</returns>
    ''' <remarks></remarks>
    Public Function fncHachuMarume(ByVal prm_HachuRyo As Double,
                                   ByVal prm_Marume As clsEnum.e_hasu_mode,
                                   ByVal prm_Keta As Integer) As Decimal
        ' Applies fncHasuShori to the order quantity with the given mode and digits; syorinasi is
        ' replaced by sisyagonyu with 2 digits.
        Dim dblAns As Double = prm_HachuRyo
        Try
            ' Only syorinasi overrides the caller's digits; every other mode keeps prm_Keta.
            Dim intYuketa As Integer = IIf(prm_Marume = clsEnum.e_hasu_mode.syorinasi, 2, prm_Keta)
            Dim intHasuMode As clsEnum.e_hasu_mode = IIf(prm_Marume = clsEnum.e_hasu_mode.syorinasi, clsEnum.e_hasu_mode.sisyagonyu, prm_Marume)

            ' The Double goes through its string form into Decimal before fncHasuShori.
            dblAns = pri_clsCom.fncHasuShori(intHasuMode, Decimal.Parse(prm_HachuRyo), intYuketa)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return dblAns
    End Function


    ''' <summary>
    ''' 個付セット基本の施設区分に一致する個付番号カンマ区切り
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <returns>個付番号（カンマ区切り）</returns>
    ''' <remarks></remarks>
    Public Function fncGetTargetKozukeNo(ByVal prm_intShisetsuNo As Integer) As String

        ' Returns, as a comma-separated string, the 個付番号 of every 個付セット基本 row sharing the
        ' facility's 施設区分, or an empty string when there are none.
        Dim intSISETSU_KBN As Integer
        Dim strWork As String
        Dim strWhere As String

        Dim i As Integer

        Try
            '個付けの'施設が一致する施設の個付番号を取得
            fncGetTargetKozukeNo = ""
            ' The 区分 comes from fncGetSstKbn, which throws when the facility has no row.
            intSISETSU_KBN = fncGetSstKbn(prm_intShisetsuNo)


            strWhere = ""
            'SQL文作成           
            strWhere = "施設区分 = " & intSISETSU_KBN

            Using dtKozuke As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_set_base, , strWhere)

                If dtKozuke.Rows.Count > 0 Then

                    For i = 0 To dtKozuke.Rows.Count - 1
                        ' Each number is parsed and turned back into text, so 3, 5 and 7 build
                        ' 3,5,7 in row order.
                        strWork = Integer.Parse(dtKozuke.Rows(i).Item("個付番号"))
                        If i <> 0 Then
                            fncGetTargetKozukeNo += ","
                        End If
                        fncGetTargetKozukeNo += strWork
                    Next
                End If
            End Using
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 栄養価情報取得処理
    ''' </summary>
    ''' <param name="prm_intEiyoNoList">栄養価番号リスト.</param>
    ''' <param name="prm_srtEiyoInfo">栄養価情報.</param>
    ''' <remarks></remarks>
    Public Sub subGetEiyoInfo( _
            ByVal prm_intEiyoNoList() As Integer, _
            ByRef prm_srtEiyoInfo() As srtEiyoka)

        ' Fills prm_srtEiyoInfo with one srtEiyoka per requested nutrient number, placed at the
        ' same index as in prm_intEiyoNoList, so output order follows the request, not the query.
        Dim lstEiyoInd As ArrayList
        Dim srtEiyoInfo As srtEiyoka
        Dim strWhere As String
        Dim strInList As String
        Dim intTempIndex As Integer

        Try
            '栄養価No検索用リスト
            lstEiyoInd = New ArrayList()

            '返り値の最大数を指定する
            prm_srtEiyoInfo = Nothing
            ' The output always has one slot per requested number; numbers with no master row
            ' leave their slot Nothing.
            ReDim prm_srtEiyoInfo(prm_intEiyoNoList.Length - 1)

            'Where句を作成
            strInList = String.Join(",", prm_intEiyoNoList)

            'Listに格納する
            For Each tmpEiyoNo As Integer In prm_intEiyoNoList
                ' Kept as an ArrayList so IndexOf below can map each returned number back to its
                ' requested position.
                lstEiyoInd.Add(tmpEiyoNo)
            Next
            'SQL文作成
            strWhere = ""
            strWhere = "M_栄養価.栄養価番号 IN ({0}) " & Environment.NewLine
            strWhere = String.Format(strWhere, strInList)

            '該当データの取得
            Using dt As DataTable = pri_clsDb.fncGetTblData(clsEnum.e_data_kind.m_eiyoka, , strWhere)
                ' If none of the numbers exist, the w_no_save message is shown with 栄養価 as its
                ' text and PrintException aborts.
                If dt.Rows.Count = 0 Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pri_strCaption, , , , , "栄養価")
                    Throw New PrintException
                End If

                Dim intCount As Integer

                intCount = dt.Rows.Count
                '栄養価情報の作成
                For i As Integer = 0 To intCount - 1
                    srtEiyoInfo = New srtEiyoka
                    srtEiyoInfo.no = CInt(dt.Rows(i).Item("栄養価番号"))
                    ' Spaces are removed from the name as it is stored.
                    srtEiyoInfo.name = dt.Rows(i).Item("名称").ToString().Replace(" ", "")
                    srtEiyoInfo.tani = dt.Rows(i).Item("表示単位").ToString()
                    srtEiyoInfo.deci_keta = CInt(dt.Rows(i).Item("小数桁"))
                    srtEiyoInfo.netu_no = CInt(dt.Rows(i).Item("熱損耗番号"))
                    srtEiyoInfo.netu_ritu = CDec(dt.Rows(i).Item("熱損耗率"))

                    ' IndexOf returns the first match, so if a number is requested twice only its
                    ' first slot is filled.
                    intTempIndex = lstEiyoInd.IndexOf(srtEiyoInfo.no)

                    prm_srtEiyoInfo(intTempIndex) = srtEiyoInfo
                Next
            End Using
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' 画面値保存処理(換算データ)
    ''' </summary>
    ''' <param name="prm_intSisetuKbn">施設区分</param>
    ''' <param name="prm_dblKanzan">換算率</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncUpdGmnData_Kanzan(ByVal prm_intSisetuKbn As Integer, ByVal prm_dblKanzan As Double) As Boolean
        ' Loads the eight saved 換算率 slots, replaces the slot of the given 施設区分 when it is 7 or
        ' less, and writes slots 1 to 7 back as one comma-separated string under 換算率 for this
        ' print number and user.
        Dim dblKanzanData() As Double
        Dim strUpdate As String
        Dim dblKanzan As Double
        Try
            '換算データの取得
            dblKanzanData = fncGetGmnData_KanzanData()

            dblKanzan = 1

            '選択している施設区分が範囲内の場合は値を設定
            If dblKanzanData.Length - 1 >= prm_intSisetuKbn Then
                ' 区分 0 writes slot 0, which the save loop below never includes.
                dblKanzanData(prm_intSisetuKbn) = prm_dblKanzan
            End If

            strUpdate = ""

            ' Slot 0 is skipped, so the saved string always lists slots 1 to 7 in order, e.g.
            ' 1,1,1.2,1,1,1,1.
            For i As Integer = 1 To dblKanzanData.Length - 1
                If Not strUpdate = "" Then
                    strUpdate += ","
                End If

                strUpdate &= dblKanzanData(i)
            Next
            ' The result is whatever fncSetUserConfigGyoumu reports.
            fncUpdGmnData_Kanzan = pri_clsUserConf.fncSetUserConfigGyoumu(pri_printNo, "換算率", 0, strUpdate, pri_userNm)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' Returns the saved 換算率 of a 施設区分, or 1 when the 区分 is above 7; 区分 0 reads slot 0, which
    ''' fncGetGmnData_KanzanData leaves at 0.
    ''' </summary>
    Public Function fncGetGmnData_Kanzan(ByVal prm_intSisetuKbn As Integer) As Double
        Dim dblKanzanData() As Double
        Dim dblKanzan As Double
        Try
            '換算データの取得
            dblKanzanData = fncGetGmnData_KanzanData()

            dblKanzan = 1

            '選択している施設区分が範囲内の場合は値を取得
            If Not dblKanzanData.Length - 1 < prm_intSisetuKbn Then
                ' Slots 1 to 7 hold either a saved number or 1.
                dblKanzan = dblKanzanData(prm_intSisetuKbn)
            End If
            Return dblKanzan

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' 画面値取得処理(換算データ)
    ''' </summary>
    ''' <returns>1施設区分分の換算データ</returns>
    ''' <remarks></remarks>
    Private Function fncGetGmnData_KanzanData() As Double()
        ' Builds an eight-slot array where slot i (1 to 7) takes item i - 1 of the saved
        ' comma-separated string when it is numeric, and 1 otherwise; slot 0 stays 0.
        Dim strGmnData As String
        Dim strKanzan() As String
        Dim intWork As Integer
        Dim i As Integer

        Try
            ' Eight slots, indexed by 施設区分 with 0 not used by the loops.
            Dim dblKanzan(7) As Double

            '前回値の設定
            strGmnData = pri_clsUserConf.fncGetUserConfigGyoumu(pri_printNo, "換算率", 0)

            ' Nothing saved yet means every slot 1 to 7 is 1.
            If Not IsNothing(strGmnData) Then
                strKanzan = strGmnData.Split(","c)

                For i = 1 To dblKanzan.Length - 1
                    dblKanzan(i) = 1
                    ' Slot i reads stored item i - 1, so the first stored value belongs to 区分 1.
                    intWork = i - 1

                    '設定数の範囲内の場合は値を取得
                    If strKanzan.Length - 1 >= intWork Then
                        If IsNumeric(strKanzan(intWork)) Then
                            ' Stored 1.2,abc gives slot 1 = 1.2, slot 2 = 1 because abc is not
                            ' numeric, and slots 3 to 7 = 1 because the string is too short.
                            dblKanzan(i) = Double.Parse(strKanzan(intWork))
                        End If
                    End If
                Next
            Else
                For i = 1 To dblKanzan.Length - 1
                    dblKanzan(i) = 1
                Next
            End If
            Return dblKanzan
        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                           System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString,
                                     System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>タイトル名取得処理</summary>
    ''' <returns>タイトル名</returns>
    Protected Function fncGetCaption() As String

        ' Lets subclasses read the caption, including a value set later by subSetCaption.
        Return pri_strCaption

    End Function

    ''' <summary>共有Where句取得処理</summary>
    ''' <returns>Where句</returns>
    ''' <remarks></remarks>
    Protected Function fncGetWhereShnKey() As String

        ' Returns the template still holding its TBL. prefix and {0} to {2} placeholders; callers
        ' replace the prefix and fill group, code and branch as fncGetShnKsiCd does.
        Return pri_conWhere_ShnKey

    End Function

End Class
