' Builds the header and query conditions for a printed meal-count summary report, extending
' clsBasePrint. A caller first passes the report conditions to subSetCondition, which stores them
' in pro_srtCdtn and works out the start and end of the period. The overridden init hook then
' reads the facility's standard meal-count setting for the stored facility. The overridden header
' hook writes the title, seal box, facility, period, admission class and print date into three
' rows starting at pro_row_start_h, then calls an overridable hook for list-specific items.
' fncGetSqlWhere adds a menu sub-number filter to the where clause built by clsHPrintFunc.
Option Explicit On

Imports System.Data.SqlClient
Imports FarPoint.Win.Spread

Public Class clsHPrintRyoShokusuuList
    Inherits clsBasePrint

#Region "クラス変数"
    ''' <summary>
    ''' Created in the constructor with this object passed in, and used by fncGetSqlWhere to build
    ''' the shared part of the where clause.
    ''' </summary>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    '料飲食数集計表 ヘッダ項目インデックス
    Protected pro_intCol_h_title As Integer         '表タイトル
    Protected pro_intCol_h_shisetsu As Integer      '施設
    Protected pro_intCol_h_date_YMD As Integer      '期間(年月日) YYYY年MM月DD日
    Protected pro_intCol_h_print_date As Integer    '印刷日付
    Protected pro_intCol_h_ouin As Integer          '押印欄
    ''' <summary>
    ''' Horizontal offset for the seal mark, passed with the seal column to subHeadItemSetOuin.
    ''' </summary>
    Protected pro_intCol_h_ouin_offx As Integer     '　印x補正
    Protected pro_intCol_h_Key As Integer           '検索キー
    Protected pro_intCol_h_nyuushokbn As Integer    '食種 入所区分ラベル

    '施設基準食数
    Protected pro_e_SisetuKijunSsu As clsEnum.e_kijun_shokusuu

    '表示条件  
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' Header rows are placed relative to this value, so the default of 1 puts the header on rows
    ''' 1, 2 and 3.
    ''' </summary>
    Protected pro_row_start_h As Integer = 1        'ヘッダースタートrow
#End Region


#Region "構造体"
    ''' <summary>表示条件</summary>
    Protected Structure srtCdtn
        Public srtShisetsu As CdtnSub_No        '施設
        Public srtShokushu As CdtnSub_No        '食種
        ''' <summary>
        ''' Holds yyyyMMdd strings in strS and strE, set by subSetCondition and shown in the third
        ''' header row.
        ''' </summary>
        Public srtDate As CdtnSub_RangeDt       '期間
        ''' <summary>
        ''' Arrays are reference types, so this field and the two below share the caller's arrays
        ''' rather than holding copies.
        ''' </summary>
        Public intTimeKbn() As Integer          '時間区分ColArr   
        Public strTimeNm() As String            '時間区分名称ColArr
        Public intEda() As Integer              '枝番ColArr
        Public srtNyusho As CdtnSub_No          '入所区分
        ''' <summary>
        ''' subSetCondition compares this value to the monthly screen number to choose how the
        ''' period end is worked out.
        ''' </summary>
        Public gmn_prt_no As clsEnum.e_gmn_prt_no          '画面(or 帳票)No
        Public PrintKind As clsEnum.e_print_kind

    End Structure
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="prm_form"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' Passes this print object to the helper so the helper can work against it.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

#Region "条件セット"
    ''' <summary>
    ''' 条件セット
    ''' </summary>
    ''' <param name="prm_intShisetsuNo"></param>
    ''' <param name="prm_intShokushuNo"></param>
    ''' <param name="prm_strShokushuNm"></param>
    ''' <param name="prm_strDate"></param>
    ''' <param name="prm_intTimeKbn"></param>
    ''' <param name="prm_strTimeNm"></param>
    ''' <param name="prm_intSelNo"></param>
    ''' <param name="prm_intNyusyoNo"></param>
    ''' <param name="prm_strNyuusyoNm"></param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer _
                               , ByVal prm_strShisetsuNm As String _
                               , ByVal prm_intShokushuNo As Integer _
                               , ByVal prm_strShokushuNm As String _
                               , ByVal prm_strDate As String _
                               , ByVal prm_intTimeKbn() As Integer _
                               , ByVal prm_strTimeNm() As String _
                               , ByVal prm_intSelNo() As Integer _
                               , ByVal prm_intNyusyoNo As Integer _
                               , ByVal prm_strNyuusyoNm As String _
                               , ByVal prm_gmn_prt_no As clsEnum.e_gmn_prt_no _
                               , ByVal prm_PrintKind As clsEnum.e_print_kind)

        Dim clsDate As New clsDate
        ' This parse runs before the mode check, so prm_strDate must be in a form fncCnvDateTime
        ' accepts in every mode, including the shorter month form.
        Dim d As DateTime = pro_clsDate.fncCnvDateTime(prm_strDate)
        Dim str_StartDate As String = ""
        Dim str_EndDate As String = ""

        ' Only the monthly screen number takes this branch. Every other screen number is treated
        ' as weekly or daily.
        If prm_gmn_prt_no = clsEnum.e_gmn_prt_no.p_hRyobetuShokusuuList3 Then
            'モード:月間の場合
            str_StartDate = prm_strDate & "01"
            ' The period ends on the last day of the month that contains d, formatted yyyyMMdd to
            ' match the start date.
            str_EndDate = clsDate.fncGetMonthLastDay(d, clsEnum.e_date_type.text, "yyyyMMdd")
        Else
            '週間,日次の場合
            str_StartDate = prm_strDate
            ' Adds six days to the start date, giving a seven-day period that includes both ends.
            ' The daily mode also uses this seven-day span.
            str_EndDate = d.AddDays(6).ToString("yyyyMMdd")
        End If

        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm
        pro_srtCdtn.srtDate.strS = str_StartDate
        pro_srtCdtn.srtDate.strE = str_EndDate
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn
        pro_srtCdtn.strTimeNm = prm_strTimeNm
        pro_srtCdtn.intEda = prm_intSelNo
        pro_srtCdtn.srtNyusho.intNo = prm_intNyusyoNo
        pro_srtCdtn.srtNyusho.strNm = prm_strNyuusyoNm
        pro_srtCdtn.gmn_prt_no = prm_gmn_prt_no
        pro_srtCdtn.PrintKind = prm_PrintKind
    End Sub

#End Region

    ''' <summary>
    ''' Calls the base implementation first and returns its result. subSetCondition must already
    ''' have run, or the facility number is still 0.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try
            'プロパティ → 変数 変換
            Dim bolRet As Boolean = MyBase.fncOvrInitBefore()

            ' Reads the standard meal-count setting for the facility chosen in the conditions,
            ' with 0 as the second argument.
            pro_e_SisetuKijunSsu = pro_clsCom.fncGetSisetuKijunSsu(pro_srtCdtn.srtShisetsu.intNo, 0)

            Return bolRet

        Catch ex As clsShard.ThrowException
            ' A ThrowException that is already wrapped gets this method added to its call path and
            ' is rethrown unchanged. Any other exception is wrapped below with the same class and
            ' method names.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function


    ''' <summary>
    ''' Where条件作成
    ''' </summary>
    ''' <param name="prm_strTblNm">テーブル名</param>
    ''' <param name="prm_intShisetusNo">施設No</param>
    ''' <param name="prm_strDate_From">日付　期間開始</param>
    ''' <param name="prm_strDate_To">日付　期間終了</param>
    ''' <param name="prm_intShokushu">食種No</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetSqlWhere(ByVal prm_strTblNm As String, ByVal prm_intShisetusNo As Integer, ByVal prm_strDate_From As String, _
                                   ByVal prm_strDate_To As String, ByVal prm_intShokushu As Integer, ByVal prm_intEda() As Integer, ByVal prm_intTimeKbn() As Integer) As String
        Try
            Dim strWhereText As String = ""
            Dim strOutput As String = ""

            ' Passes the fixed value -2 to the helper in the argument after the meal type. Menu
            ' sub-numbers are filtered here instead, from prm_intEda.
            strWhereText = pro_clsHPrintFunc.fncGetSqlWhere(prm_strTblNm, prm_intShisetusNo, prm_strDate_From, prm_strDate_To, _
                                                            prm_intShokushu, -2, prm_intTimeKbn)

            '枝番
            strOutput = String.Join(",", prm_intEda)
            If strOutput <> "" Then
                ' The format takes the list as {0} and the table name as {1}, and ends the clause
                ' with a line break so later clauses start on a new line.
                strWhereText += String.Format("AND {1}.献立枝番 IN ({0}) " & Environment.NewLine, strOutput, prm_strTblNm)
            End If

            Return strWhereText

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' ヘッダ項目セット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub subOvrHeadItemSet()
        Try

            Dim int_row As Integer = 0

            '------------------------------------------------------------
            '１行目
            '------------------------------------------------------------
            int_row = pro_row_start_h

            '表題
            subHeadItemSetTitle(pro_intCol_h_title, int_row)

            '印欄
            subHeadItemSetOuin(pro_intCol_h_ouin, int_row, pro_intCol_h_ouin_offx)

            '------------------------------------------------------------
            '2行目
            '------------------------------------------------------------
            int_row = pro_row_start_h + 1

            '施設項目名・値
            subHeadItemSetItem(pro_intCol_h_shisetsu, int_row, pro_srtCdtn.srtShisetsu.strNm)

            '-------------
            '3行目
            '-------------
            int_row = pro_row_start_h + 2

            '期間（年月日）
            subHeadItemSetItem(pro_intCol_h_date_YMD, int_row, _
                               pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, , True) & " ～ " _
                               & pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strE, , True))

            '入所区分項目名・値
            subHeadItemSetItem(pro_intCol_h_nyuushokbn, int_row, pro_srtCdtn.srtNyusho.strNm)

            '印字日時
            subHeadItemSetPrintDate(pro_intCol_h_print_date, int_row)

            ' Runs after all the common header items, so a derived class's additions come last.
            subHeadItemSet_List()

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' ヘッダ項目セット（行情報）共有以外の変数
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subHeadItemSet_List()
        ' This class leaves the body empty. A derived class overrides it to set header items for a
        ' specific list.
        Try

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

End Class
