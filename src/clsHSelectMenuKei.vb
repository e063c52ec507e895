' Builds a printed sheet, per menu date and per menu branch (献立枝番 0 to 4), that splits the dishes
' into shared and branch-only lines and lists residents grouped by staple dish and cooking form,
' with a count per form. subSetCondition stores the facility, date range, diet type, branch and
' meal slot in pro_srtCdtn. fncOvrGetDataTable loads the menu rows and fills the per-person tables
' pri_TableKojinInfo and pri_ListKojinShushoku, using subSetSyoriMain to replay each person's
' change history onto a per-date, per-slot grid. subOvrDataSet then groups the menu rows by date,
' marks shared dishes and calls subOutputData once per date, which reads those person tables. So
' fncOvrGetDataTable must run before subOvrDataSet.
Option Explicit On

Imports System.Text

Public Class clsHSelectMenuKei
    Inherits clsBasePrint

    Protected pro_clsHPrintFunc As clsHPrintFunc
    '条件構造体の定義
    Protected pro_srtCdtn As srtCdtn

    '追加変数
    Private pri_ListMenuEda As New Dictionary(Of Integer, List(Of srtMenu))
    ''' <summary>
    ''' Maps a menu date to a dictionary of branch number (0 to 4) to that branch's dishes.
    ''' subOvrDataSet stores the same inner dictionary instance for every date and clears it before
    ''' the next date, so an entry holds that date's dishes only until the next date group starts.
    ''' </summary>
    Private pri_ListMenuDate As New Dictionary(Of String, Dictionary(Of Integer, List(Of srtMenu)))
    ''' <summary>
    ''' Holds one person's meal state, keyed by calendar date and then by slot 1 to 7. It is rebuilt
    ''' for each person in fncOvrGetDataTable and filled by subSetSyoriMain. SortedList keeps the
    ''' dates in key order, which the "later dates" pass in subSetSyoriMain walks through.
    ''' </summary>
    Private pri_ListPrintInfo As New SortedList(Of String, srtPrintMeisai)
    '個人の食種
    Private pri_ListKojinShushoku As New Dictionary(Of String, ArrayList)
    ''' <summary>
    ''' Holds one row per person, date and branch for the selected slot and diet type. subOutputData
    ''' filters it by 年月日 and 献立枝番. pri_ListKojinShushoku holds the matching distinct staple names
    ''' under a "date branch" key.
    ''' </summary>
    Private pri_TableKojinInfo As DataTable
    '明細情報
    Private pri_ListMeisai As New ArrayList
    ''' <summary>
    ''' Slot numbers read as text from the 時間区分 column. The field stays Nothing until
    ''' fncOvrGetDataTable fills it. srtPrintMeisai uses each value as an Integer key, so every
    ''' value must be integer text from 1 to 7.
    ''' </summary>
    Private pri_SisetuTimeKbn As String() = Nothing
    ''' <summary>
    ''' Its first column gives the date keys of pri_ListPrintInfo. Row 0 is also the date that
    ''' out-of-range history rows are booked to.
    ''' </summary>
    Private pri_TaishoCalendar As DataTable
    ''' <summary>
    ''' The row order of this table fixes the left-to-right order of cooking-form columns, of each
    ''' srtMeisai.lstChori dictionary and of the totals row, so all three line up.
    ''' </summary>
    Private pri_ChouriKeijo As DataTable
    '表示する調理形態名が未設定の場合の名称
    Private pri_strChouriKeitaiNmDisp As String

    '
    ' コンストラクタ
    '
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        '基本クラスのコンストラクタを呼び出し
        MyBase.New(prm_form)

        ' Created after MyBase.New so that it gets an instance whose base part is already built.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    ''' <summary>
    ''' 検索条件を設定する
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_strShisetsuNm">施設名</param>
    ''' <param name="prm_strDateS">開始日</param>
    ''' <param name="prm_strDateE">終了日</param>
    ''' <param name="prm_intShokushuNo">食種番号</param>
    ''' <param name="prm_strShokushuNm">食種名</param>
    ''' <param name="prm_intEda">枝番</param>
    ''' <param name="prm_strEda">枝番(選択１等)</param>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <param name="prm_strTimeKbn">時間区分名(朝・昼等)</param>
    Public Sub subSetCondition( _
                ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, _
                ByVal prm_strDateS As String, ByVal prm_strDateE As String, _
                ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                ByVal prm_intEda As Integer, ByVal prm_strEda As String, _
                ByVal prm_intTimeKbn() As Integer, ByVal prm_strTimeKbn() As String, ByVal prm_printkind As clsEnum.e_print_kind _
            )

        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE

        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        ' An eda value of 0 makes subOutputData print every branch 0 to 4. Any other value prints
        ' branch 0 plus that branch.
        pro_srtCdtn.srtEda.intNo = prm_intEda
        pro_srtCdtn.srtEda.strNm = prm_strEda

        ' Only the first element of each slot array is kept. An empty array throws
        ' IndexOutOfRangeException here.
        pro_srtCdtn.srtTimekbn.intNo = prm_intTimeKbn(0)
        pro_srtCdtn.srtTimekbn.strNm = prm_strTimeKbn(0)

        pro_srtCdtn.printKind = prm_printkind
    End Sub

    '
    ' 出力行開始位置を変更するための処理
    '
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Row 10 equals c_list.row_start_item. Rows 1 to 9 hold the page header, the detail
        ' header, the two dish lines and the cooking-form captions. fncGetRowStart in
        ' subOutputData returns this start row.
        Try

            '出力開始行を１０行目からとする（ヘッダー部、明細ヘッダー部に出力するため）
            subSetRowStart(10)


            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException already raised deeper gets this class and method appended to its
            ' call path and is rethrown unchanged. Every method in this class uses the same
            ' pattern.
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped once into a ThrowException that carries the message,
            ' the inner exception and this method's location.
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Loads the lookup tables, fetches the menu rows for the condition, then replays each person's
    ''' history to fill the person tables that subOutputData reads. It returns the menu rows, or an
    ''' empty table when there are none or when a person row lacks a cooking form.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Dim intCntEda0 As List(Of srtMenu)
        Dim intCntEda1 As List(Of srtMenu)
        Dim intCntEda2 As List(Of srtMenu)
        Dim intCntEda3 As List(Of srtMenu)
        Dim intCntEda4 As List(Of srtMenu)

        Dim dtReturn As DataTable = New DataTable

        Dim strWhereShisetsu As String
        Dim strWhereDate As String
        Dim strWhereKojin As String
        Dim strWhereShokushu As String
        Dim strWhereTimekbn As String
        Dim strDate As String
        Dim strOldDate As String = ""

        Dim iCntKondateNum As Integer = -1
        Dim iCntKondateNumOld As Integer = -1
        Dim iCntMenu As Integer = 0
        Dim iKaisuu As Integer = 0

        Dim sMenu As srtMenu = Nothing
        Dim sMenuOld As srtMenu = Nothing
        intCntEda0 = New List(Of srtMenu)
        intCntEda1 = New List(Of srtMenu)
        intCntEda2 = New List(Of srtMenu)
        intCntEda3 = New List(Of srtMenu)
        intCntEda4 = New List(Of srtMenu)
        Dim dic As New Dictionary(Of Integer, List(Of srtMenu))

        Try
            'カレンダーから該当期間の全日付を取得する
            Using dtCalen As DataTable = Me.pro_clsDate.fncGetCalenDtEx(Me.pro_srtCdtn.srtDate.strS, Me.pro_srtCdtn.srtDate.strE)
                ' Keeps the reference after the Using block so that its rows can serve as date
                ' keys for every person.
                pri_TaishoCalendar = dtCalen
            End Using

            Using dtSisetuTimeKbn As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_timekbn)
                For i As Integer = 0 To dtSisetuTimeKbn.Rows.Count - 1
                    ' Grows the array by one element per master row. After the loop it holds
                    ' exactly one entry per row of the 時間区分 master.
                    ReDim Preserve pri_SisetuTimeKbn(i)
                    Dim rowT As DataRow = dtSisetuTimeKbn.Rows(i)
                    pri_SisetuTimeKbn(i) = CStr(rowT("時間区分"))
                Next
            End Using

            Using dtCalen As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chokei)
                ' The cooking-form master is kept for header captions, column order and per-form
                ' totals in subOutputData.
                pri_ChouriKeijo = dtCalen
            End Using

            pri_strChouriKeitaiNmDisp = "未設定"
            ' The caption defaults to 未設定. Among rows with 表示順 = 100, the last one with a
            ' non-empty 調理形態表示名 wins, so with two such rows the second replaces the first.
            Using dtCalen As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_chouri, "", "表示順 = 100")
                For i As Integer = 0 To dtCalen.Rows.Count - 1
                    If dtCalen.Rows(i).Item("調理形態表示名") <> "" Then
                        pri_strChouriKeitaiNmDisp = CStr(dtCalen.Rows(i).Item("調理形態表示名"))
                    End If
                Next
            End Using

            '対象抽出用条件文
            strWhereDate = " T_献立予定料理.施設番号 = {0} "
            strWhereDate &= " AND T_献立予定料理.時間区分 = {1} "
            strWhereDate &= " AND T_献立予定料理.食種区分 = {2} "
            strWhereDate &= " AND T_献立予定料理.献立日 BETWEEN {3} AND {4} "

            ' The date range values go into the BETWEEN clause without quotes, so the stored strS
            ' and strE text must be valid as a bare literal for that column.
            strWhereDate = String.Format(strWhereDate, pro_srtCdtn.srtShisetsu.intNo, pro_srtCdtn.srtTimekbn.intNo, pro_srtCdtn.srtShokushu.intNo, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE)

            'データ取得
            Using Dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print143, "", strWhereDate)
                ' With no menu rows, the empty table is returned before any person work, so
                ' subOvrDataSet gets nothing to print.
                If (Dt.Rows.Count = 0) Then
                    Return dtReturn
                Else
                    dtReturn = Dt
                End If
            End Using

            '個人食情報参照用テーブル作成
            Dim lisKojinDate As New List(Of String)

            ' Gets a fresh table on each call, so rows from an earlier run are not mixed in. The
            ' 調理形状番号 column is text and is parsed back to an Integer in subOutputData.
            pri_TableKojinInfo = New DataTable
            With pri_TableKojinInfo
                .Columns.Add(New DataColumn("年月日", System.Type.GetType("System.String")))
                .Columns.Add(New DataColumn("献立枝番", System.Type.GetType("System.Int32")))
                .Columns.Add(New DataColumn("個人名", System.Type.GetType("System.String")))
                .Columns.Add(New DataColumn("主食名", System.Type.GetType("System.String")))
                .Columns.Add(New DataColumn("調理形状番号", System.Type.GetType("System.String")))
            End With

            Dim strDateYmd As String
            Using dtKojin As DataTable = Me.pro_clsCom.fncGetKojinDt(Me.pro_srtCdtn.srtShisetsu.intNo, _
                                        Me.pro_srtCdtn.srtDate.strS, True, True, True, -1, 0, "", "", 0, 0, 0, 0, 1, _
                                        Me.pro_srtCdtn.srtDate.strE, False, False)
                '個人データ取得後、当日の個人情報にて棟番号・部屋番号の更新を行う
                If dtKojin.Rows.Count > 0 Then
                    ' Today's date selects where each person lives now. Rooms in the range query
                    ' are overwritten by today's values, so the sort below follows today's wards
                    ' and rooms.
                    strDateYmd = DateTime.Now.ToString("yyyyMMdd")
                    For iCnt As Integer = 0 To dtKojin.Rows.Count - 1
                        Dim intKojinCode As Integer = Integer.Parse(dtKojin.Rows(iCnt).Item("個人情報_個人コード"))
                        Using Dt As DataTable = Me.pro_clsCom.fncGetKojinDt(Me.pro_srtCdtn.srtShisetsu.intNo, _
                                       strDateYmd, False, True, True, , intKojinCode)
                            ' When today's lookup finds no row, the person keeps the ward and room
                            ' from the range query.
                            If Dt.Rows.Count > 0 Then
                                dtKojin.Rows(iCnt).Item("棟番号") = Dt.Rows(0).Item("棟番号")
                                dtKojin.Rows(iCnt).Item("部屋番号") = Dt.Rows(0).Item("部屋番号")
                                dtKojin.Rows(iCnt).Item("棟名") = Dt.Rows(0).Item("棟名")
                                dtKojin.Rows(iCnt).Item("部屋名") = Dt.Rows(0).Item("部屋名")
                            End If
                        End Using
                    Next
                    ' The sort runs on a copy, so the order of dtKojin itself is left as it is.
                    ' Persons are handled by 棟番号, then 部屋番号, then フリガナ, then code, and this fixes
                    ' the order of names within each form column.
                    Dim dtSort As DataTable = dtKojin.Copy
                    Dim dvSort As New DataView(dtSort)
                    Dim strSort As String
                    strSort = "棟番号, 部屋番号, フリガナ, 個人情報_個人コード"

                    dvSort.Sort = strSort

                    For Each rowKojin As DataRowView In dvSort
                        'キー値更新
                        Me.pri_ListPrintInfo.Clear()

                        '納品月内の全日情報をリストに追加
                        Dim iCnt02 As Integer = 0
                        ' Each person starts from a blank grid with one srtPrintMeisai per
                        ' calendar date. A date repeated in the calendar would make SortedList.Add
                        ' throw ArgumentException.
                        For iCnt02 = 0 To Me.pri_TaishoCalendar.Rows.Count - 1
                            Dim strsKey As String = Me.pri_TaishoCalendar.Rows(iCnt02)(0).ToString
                            Me.pri_ListPrintInfo.Add(strsKey, New srtPrintMeisai(Me.pri_SisetuTimeKbn))
                        Next

                        '該当の個人献立が存在するかを確認する処理
                        strWhereKojin = fncGetReadWhere(Integer.Parse(rowKojin.Row.Item("施設番号")), Integer.Parse(rowKojin.Row.Item("個人情報_個人コード")))

                        Dim strOrderKojin As String
                        ' The order matters. subSetSyoriMain overwrites the chosen slot and
                        ' everything after it, so when rows come by change date and then slot, the
                        ' latest change that applies to a date wins.
                        strOrderKojin = "ORDER BY JR.変更日, JR.時間区分 "
                        Using dtKojinRyouri As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print144, "", strWhereKojin, "", strOrderKojin)

                            For iCntKojin As Integer = 0 To dtKojinRyouri.Rows.Count - 1
                                Dim rowRyouri As DataRow = dtKojinRyouri.Rows(iCntKojin)
                                With rowRyouri
                                    '調理形状が未設定の場合は、献立帳票出力処理を中止し、中止のメッセージを出力する
                                    If Not (CDbl(.Item("個人処理区分").ToString()) = 1 OrElse CDbl(.Item("個人処理区分").ToString()) = 11 OrElse Integer.Parse(.Item("調理形状番号")) >= 0) Then
                                        clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, "", "", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Hand, System.Windows.Forms.MessageBoxDefaultButton.Button1, "調理形状マスタ", False)
                                        ' Clearing the menu table makes the result empty. Person
                                        ' rows already added to pri_TableKojinInfo stay until the
                                        ' next call recreates the table.
                                        dtReturn.Clear()
                                        Return dtReturn
                                    End If
                                    ' Only rows whose 履歴存在フラグ is "1" change the grid. Other rows
                                    ' leave it untouched.
                                    If .Item("履歴存在フラグ").ToString = "1" Then
                                        '個人処理区分 = 11,範囲外が'1'(当月範囲外)は除く
                                        If .Item("範囲外").ToString = "1" AndAlso CDbl(.Item("個人処理区分").ToString()) = 11 Then
                                            Continue For
                                        End If
                                        Dim iKbn As Integer
                                        Dim iHani As Integer
                                        iKbn = Integer.Parse(.Item("時間区分"))
                                        iHani = Integer.Parse(.Item("範囲外"))
                                        '範囲外の場合（表示月に対して変更後の献立のみが該当する場合）その日の朝のデータとする
                                        If iHani = 1 Then
                                            ' An out-of-range row is booked to the first calendar
                                            ' date at slot 1, so its forward fill in
                                            ' subSetSyoriMain covers the whole shown period.
                                            Call subSetSyoriMain(Me.pri_TaishoCalendar.Rows(0)(0).ToString, 1, rowRyouri)
                                        Else
                                            ' An in-range row starts at its own 変更日 and 時間区分. That
                                            ' date must be one of the calendar keys, or the lookup
                                            ' in subSetSyoriMain throws.
                                            Call subSetSyoriMain(.Item("変更日").ToString, iKbn, rowRyouri)
                                        End If
                                    End If
                                End With
                            Next
                        End Using
                        '献立帳票出力処理用一時テーブルへの追加処理

                        For Each sKPInfo As KeyValuePair(Of String, clsHSelectMenuKei.srtPrintMeisai) In pri_ListPrintInfo
                            Dim srtPrtInfo As srtPrintMeisai
                            srtPrtInfo = sKPInfo.Value

                            Dim srtPrtInfoTime As srtPrintMeisaiTime

                            With srtPrtInfo
                                '該当の食事区分のレコードが取得されているか判定
                                Dim iTime As Integer
                                ' Only the slot equal to the selected 時間区分 can create a row. Exit
                                ' For leaves the loop as soon as that slot has been examined,
                                ' whether it matched or not.
                                For Each srtTime As KeyValuePair(Of Integer, clsHSelectMenuKei.srtPrintMeisaiTime) In .strTimeKubun
                                    iTime = srtTime.Key
                                    '選択された食事区分の時
                                    If iTime = Me.pro_srtCdtn.srtTimekbn.intNo Then
                                        '食種区分が合致しなければ、データ作成しない
                                        srtPrtInfoTime = srtTime.Value
                                        ' A slot creates a row only when its diet type matches the
                                        ' condition and its strShokuji is non-empty.
                                        ' subSetSyoriMain leaves strShokuji empty for kinds 11,
                                        ' 12, 31, 32 and 33, so those persons get no row here.
                                        If srtPrtInfoTime.strShokuji <> "" AndAlso srtTime.Value.intShokushu = pro_srtCdtn.srtShokushu.intNo Then
                                            Dim rowNew As DataRow = pri_TableKojinInfo.NewRow()
                                            rowNew.Item("年月日") = sKPInfo.Key
                                            Dim strInter As String
                                            srtPrtInfoTime = srtTime.Value
                                            rowNew.Item("献立枝番") = srtPrtInfoTime.intEda
                                            rowNew.Item("個人名") = rowKojin.Row.Item("氏名").ToString
                                            '主食名設定
                                            Dim strShushoku As String
                                            strShushoku = ""
                                            ' The staple name comes from the field that matches
                                            ' the slot: 1 reads the 朝 name, 3 the 昼 name, 5 the 夕
                                            ' name, and any other slot gets an empty name.
                                            Select Case srtTime.Key
                                                Case 1
                                                    strShushoku = srtPrtInfoTime.strShushokuAsa
                                                Case 3
                                                    strShushoku = srtPrtInfoTime.strShushokuHiru
                                                Case 5
                                                    strShushoku = srtPrtInfoTime.strShushokuYoru
                                                Case Else
                                                    strShushoku = ""
                                            End Select
                                            rowNew.Item("主食名") = strShushoku
                                            rowNew.Item("調理形状番号") = srtPrtInfoTime.intChoriKeijo
                                            pri_TableKojinInfo.Rows.Add(rowNew)
                                            ' "date branch staple" is the dedupe key, so each
                                            ' distinct staple is added only once per date and
                                            ' branch, in the order persons first bring it in. For
                                            ' example, two persons on branch 1 with the same
                                            ' staple add one entry.
                                            strInter = String.Format("{0} {1} {2}", sKPInfo.Key, srtPrtInfoTime.intEda, strShushoku)
                                            If lisKojinDate.Contains(strInter) = False Then
                                                lisKojinDate.Add(strInter)
                                                Dim arrShushoku As New ArrayList
                                                Dim strKeyDate As String = String.Format("{0} {1}", sKPInfo.Key, srtPrtInfoTime.intEda)
                                                ' ArrayList is a reference type, so adding to the
                                                ' fetched list already updates the stored one. The
                                                ' reassignment that follows stores the same list
                                                ' again.
                                                If Me.pri_ListKojinShushoku.ContainsKey(strKeyDate) = True Then
                                                    arrShushoku = Me.pri_ListKojinShushoku.Item(strKeyDate)
                                                    arrShushoku.Add(strShushoku)
                                                    pri_ListKojinShushoku(strKeyDate) = arrShushoku
                                                Else
                                                    arrShushoku.Add(strShushoku)
                                                    Me.pri_ListKojinShushoku.Add(strKeyDate, arrShushoku)
                                                End If
                                            End If
                                        End If
                                        Exit For
                                    End If

                                Next
                            End With
                        Next
                    Next
                End If
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            ' Also sets the function result to dtReturn in Finally, so the returned table is the
            ' one built above, whether it is filled or cleared.
            fncOvrGetDataTable = dtReturn
        End Try

    End Function

    ''' <summary>
    ''' Builds a tab-separated string for the p_Print144 query with five fields: the
    ''' facility-and-person condition, the same condition again, the start date, the end date, and
    ''' an 入所者区分 condition. For facility 3 and code 15, the first two fields are both "M_個人情報.施設番号=3
    ''' AND M_個人情報.個人コード=15 ".
    ''' </summary>
    Protected Function fncGetReadWhere(ByVal prm_intShisetsuNo As Integer, ByVal prm_intKojinCode As Integer) As String

        Dim strReturn As String

        Dim strWhereShisetsu As String
        Dim strWhereKojin As String
        Dim strWhereDate As String
        Dim strWhereTaigu As String

        strWhereShisetsu = String.Format("M_個人情報.施設番号={0} ", prm_intShisetsuNo)
        strWhereShisetsu += String.Format("AND M_個人情報.個人コード={0} ", prm_intKojinCode)
        strReturn = strWhereShisetsu
        strWhereKojin = strWhereShisetsu
        strWhereDate = pro_srtCdtn.srtDate.strS
        Dim strDateE As String = pro_srtCdtn.srtDate.strE

        ' Formats the condition as "(入所者区分>-1) " and ends it with a line break. This is the fifth
        ' field of the tab-separated string.
        strWhereTaigu = String.Format("(入所者区分{0}) " + Environment.NewLine, ">-1")

        strReturn = strReturn + vbTab + strWhereKojin + vbTab + strWhereDate + vbTab + strDateE + vbTab + strWhereTaigu
        Return strReturn

    End Function

    '***************************************************
    '共通項目描画系クラス
    '機能：ヘッダー項目の描画を行う
    '戻値：無し
    '機能説明：帳票の出力項目の設定後　クリックされた
    '　　　　　ボタンによって呼び出され各帳票毎に異なる
    '　　　　　ヘッダー項目の描画処理を行う
    '***************************************************
    ''' <summary>
    ''' ヘッダの名称および項目を設定する
    ''' </summary>
    ''' <remarks>ヘッダの名称および項目を設定する</remarks>
    Protected Overrides Sub subOvrHeadItemSet()

        ' Row 1 gets the title (no text) and the approval stamp, row 2 the facility name in column
        ' 1, and row 3 the print date in column 14.
        Try

            Dim row As Integer = 0
            Dim row_column As Integer = 0
            Dim strTemp As String = ""

            row = c_list.row_header

            subHeadItemSetTitle(c_header_col.title, row, "")

            subHeadItemSetOuin_S(c_header_col.ouin, row, c_header_col.ouin_offx, 0)

            row = row + 1
            '開始行を指定し項目を描画
            subHeadItemSetItem(c_header_col.shisetsu, row, pro_srtCdtn.srtShisetsu.strNm, False)

            row = row + 1
            subHeadItemSetPrintDate(c_header_col.print_date, row)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub
    '***************************************************
    '共通項目描画系クラス
    '機能：引数の日付文字列を年月日と曜日の形にフォーマットし、返す
    '引数：(I) prm_Date     : フォーマットを行う日付文字列
    '戻値：日付文字列および曜日文字列の連結文字列
    '***************************************************
    Protected Function fncConvDateFormat(ByVal prm_Date As String) As String

        ' Turns a date string into the Japanese year-month-day form followed by the weekday in
        ' brackets, joined by a space. It is used for the date cell of each branch page.
        Try

            Dim strDate As String = ""
            Dim strYobi As String = ""
            Dim dateDate As Date

            dateDate = pro_clsDate.fncSetYmdSlash(prm_Date)
            strYobi = pro_clsDate.fncGetYoubiName(dateDate, clsEnum.e_week_fmt.kakko)
            strDate = pro_clsDate.fncGetYmdJp(prm_Date)
            Return String.Format("{0} {1}", strDate, strYobi)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)
        Try
            ' Inserts one copied row per row above 26, the item capacity of a page. A count of 30
            ' inserts 4 rows, and a count of 26 or less inserts none.
            If prm_RowCnt > 26 Then
                For iCnt As Long = 27 To prm_RowCnt
                    subRowInsertCopied(fncGetRowStart + 1, fncGetRowStart + 2)
                Next
            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Walks the menu rows, which must arrive grouped by 献立日 and then by 献立枝番. For each date it
    ''' collects dishes per branch, flags the dishes that branch 0 shares with every other branch
    ''' present, stores the result, and prints it through subOutputData before starting the next
    ''' date.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Dim intCntEda0 As List(Of srtMenu)
        Dim intCntEda1 As List(Of srtMenu)
        Dim intCntEda2 As List(Of srtMenu)
        Dim intCntEda3 As List(Of srtMenu)
        Dim intCntEda4 As List(Of srtMenu)
        Dim strDate As String = ""
        Dim strOldDate As String = ""
        Dim iCntKondateNum As Integer = -1
        Dim iCntKondateNumOld As Integer = -1
        Dim iCntMenu As Integer = -1
        Dim iKaisuu As Integer = 0
        Dim iKyoucnt As Boolean = False
        Dim sMenu As srtMenu = Nothing
        Dim sMenuOld As srtMenu = Nothing
        intCntEda0 = New List(Of srtMenu)
        intCntEda1 = New List(Of srtMenu)
        intCntEda2 = New List(Of srtMenu)
        intCntEda3 = New List(Of srtMenu)
        intCntEda4 = New List(Of srtMenu)
        Dim dic As New Dictionary(Of Integer, List(Of srtMenu))

        Try

            For i As Integer = 0 To prm_dt.Rows.Count - 1

                Dim rowTmp As DataRow = prm_dt.Rows(i)

                ' The date and branch of the current row drive the group breaks. A change of date
                ' closes the previous date, and a change of branch counts one more branch.
                strDate = rowTmp("献立日").ToString
                iCntKondateNum = Integer.Parse(rowTmp("献立枝番"))

                '異なる献立日の場合
                If strDate <> strOldDate Then
                    ' The first row has no earlier date to close, so nothing is printed for it.
                    If strOldDate <> "" Then
                        '献立枝番ごとに設定されている
                        dic.Add(1, intCntEda1)
                        dic.Add(2, intCntEda2)
                        dic.Add(3, intCntEda3)
                        dic.Add(4, intCntEda4)
                        ' Shared-dish marking runs only when the date has base dishes and at least
                        ' one branch 1 to 4, because a base-only date has nothing to compare
                        ' against.
                        If intCntEda0.Count > 0 AndAlso iKyoucnt = True Then


                            ' First pass. For each base dish, it counts the branches 1 to 4 that
                            ' hold an unused dish of the same name. blnChkeck1 marks each matched
                            ' entry, so it cannot be counted again for a second base dish of the
                            ' same name.
                            For j As Integer = 0 To intCntEda0.Count - 1

                                sMenu = intCntEda0(j)

                                Dim strRyoriNm As String = sMenu.strRyoriNm
                                Dim iComCnt As Integer
                                Dim tmpLst As List(Of srtMenu)
                                Dim tmpLst1 As srtMenu
                                iComCnt = 0
                                ' Only keys 1 to 4 have been added so far, so dic.Count is 4 and
                                ' the loop visits every selection branch.
                                For iListCnt As Integer = 1 To dic.Count
                                    tmpLst = dic.Item(iListCnt)
                                    For iListCnt1 As Integer = 0 To tmpLst.Count - 1
                                        tmpLst1 = tmpLst(iListCnt1)

                                        If strRyoriNm = tmpLst1.strRyoriNm Then
                                            If tmpLst1.blnChkeck1 = False Then
                                                iComCnt += 1
                                                tmpLst1.blnChkeck1 = True
                                                ' srtMenu is a structure. The changed copy must be
                                                ' written back into the list, or the flag would be
                                                ' lost.
                                                tmpLst(iListCnt1) = tmpLst1
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    dic.Item(iListCnt) = tmpLst
                                Next

                                ' A base dish is shared when its match count equals iCntMenu, the
                                ' number of branch changes after the first branch of the date. For
                                ' example, base [A,B], branch 1 [A,C], branch 2 [A] give iCntMenu
                                ' 2, so A matches twice and is shared, while B matches nothing.
                                If iCntMenu = iComCnt Then
                                    sMenu.blnCommon = True
                                End If
                                intCntEda0(j) = sMenu
                            Next

                            ' Second pass. For each shared base dish, one same-name entry in every
                            ' selection branch is also flagged shared. blnChkeck2 stops the same
                            ' entry from being claimed twice.
                            For j As Integer = 0 To intCntEda0.Count - 1
                                sMenu = intCntEda0(j)
                                If sMenu.blnCommon = True Then
                                    Dim strRyoriNm As String = sMenu.strRyoriNm
                                    For iListCnt As Integer = 1 To dic.Count
                                        Dim tmpLst As List(Of srtMenu)
                                        Dim tmpLst1 As srtMenu
                                        tmpLst = dic.Item(iListCnt)
                                        For iListCnt1 As Integer = 0 To tmpLst.Count - 1
                                            tmpLst1 = tmpLst(iListCnt1)

                                            If strRyoriNm = tmpLst1.strRyoriNm Then
                                                If tmpLst1.blnChkeck2 = False Then
                                                    tmpLst1.blnCommon = True
                                                    tmpLst1.blnChkeck2 = True
                                                    tmpLst(iListCnt1) = tmpLst1
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        dic.Item(iListCnt) = tmpLst
                                    Next
                                End If
                            Next

                        End If

                        ' Branch 0 is added last, so all five keys 0 to 4 exist when subOutputData
                        ' reads them.
                        dic.Add(0, intCntEda0)

                        ' The stored dictionary is the same instance that is cleared a few lines
                        ' below. subOutputData must therefore print it now, and a date that comes
                        ' back later in the input would make this Add throw.
                        Me.pri_ListMenuDate.Add(strOldDate, dic)
                        Call subOutputData(strOldDate)
                        ' Each later date starts on a new sheet page. The last date, printed after
                        ' the loop, gets no page break after it.
                        Call subNewPage("Sheet1")
                    End If

                    ' iCntMenu restarts at -1 so that the first branch row of the next date raises
                    ' it to 0. The lists and the dictionary are cleared for reuse.
                    iCntMenu = -1
                    iCntKondateNumOld = -1
                    iKyoucnt = False
                    intCntEda0.Clear()
                    intCntEda1.Clear()
                    intCntEda2.Clear()
                    intCntEda3.Clear()
                    intCntEda4.Clear()
                    dic.Clear()
                    ' When the progress counter returns False, the method returns at once and
                    ' later dates are not printed.
                    If fncPrgrsBarCountUp() = False Then Return


                End If

                '異なる献立枝番のとき、新献立の料理数を＋１する

                If iCntKondateNum <> iCntKondateNumOld Then
                    ' Counts the branch changes within a date. For base, branch 1 and branch 2
                    ' rows in that order, the value ends at 2.
                    iCntMenu += 1
                End If

                ' sMenu is a structure reused for each row. Add stores a copy, so the changes here
                ' do not affect dishes already stored.
                sMenu.intRyoriNo = Integer.Parse(rowTmp("料理番号"))
                sMenu.strRyoriNm = rowTmp("料理名").ToString
                ' A dish counts as the staple when its 大分類No is 1. subOutputData takes the first
                ' such dish as the page's staple.
                sMenu.blnShushoku = IIf(Integer.Parse(rowTmp("大分類No")) = 1, True, False)
                sMenu.blnCommon = False
                sMenu.blnChkeck1 = False
                sMenu.blnChkeck2 = False

                '献立枝番の合致する場に当該料理を格納(基本料理)
                Select Case iCntKondateNum

                    ' Base dishes do not set iKyoucnt, so a date with only branch 0 skips the
                    ' shared-dish marking. Branch numbers outside 0 to 4 are dropped, yet they
                    ' still count as a branch change above.
                    Case 0
                        intCntEda0.Add(sMenu)

                    Case 1
                        intCntEda1.Add(sMenu)
                        iKyoucnt = True
                    Case 2
                        intCntEda2.Add(sMenu)
                        iKyoucnt = True
                    Case 3
                        intCntEda3.Add(sMenu)
                        iKyoucnt = True
                    Case 4
                        intCntEda4.Add(sMenu)
                        iKyoucnt = True
                End Select

                ' Remembers this row's date and branch for the break checks on the next row.
                strOldDate = strDate
                iCntKondateNumOld = iCntKondateNum

                '次レコード
                If fncPrgrsBarCountUp() = False Then Return

            Next

            '最後に、現在処理している献立帳票を出力する

            If strOldDate <> "" Then

                '最後のレコード処理を行う
                dic.Add(1, intCntEda1)
                ' The final date group is closed with the same steps as inside the loop, because
                ' no later row triggers its break.
                dic.Add(2, intCntEda2)
                dic.Add(3, intCntEda3)
                dic.Add(4, intCntEda4)


                If intCntEda0.Count > 0 AndAlso iKyoucnt = True Then


                    For j As Integer = 0 To intCntEda0.Count - 1

                        sMenu = intCntEda0(j)

                        Dim strRyoriNm As String = sMenu.strRyoriNm
                        Dim iComCnt As Integer
                        Dim tmpLst As List(Of srtMenu)
                        Dim tmpLst1 As srtMenu
                        iComCnt = 0
                        For iListCnt As Integer = 1 To dic.Count
                            tmpLst = dic.Item(iListCnt)
                            For iListCnt1 As Integer = 0 To tmpLst.Count - 1
                                tmpLst1 = tmpLst(iListCnt1)

                                '同じ料理がみつかればフラグ設定を行う
                                If strRyoriNm = tmpLst1.strRyoriNm Then
                                    If tmpLst1.blnChkeck1 = False Then
                                        iComCnt += 1
                                        tmpLst1.blnChkeck1 = True
                                        tmpLst(iListCnt1) = tmpLst1
                                        Exit For
                                    End If
                                End If
                            Next
                            dic.Item(iListCnt) = tmpLst
                        Next

                        If iCntMenu = iComCnt Then
                            sMenu.blnCommon = True
                        End If
                        intCntEda0(j) = sMenu
                    Next

                    For j As Integer = 0 To intCntEda0.Count - 1
                        sMenu = intCntEda0(j)
                        If sMenu.blnCommon = True Then
                            Dim strRyoriNm As String = sMenu.strRyoriNm
                            For iListCnt As Integer = 1 To dic.Count
                                Dim tmpLst As List(Of srtMenu)
                                Dim tmpLst1 As srtMenu
                                tmpLst = dic.Item(iListCnt)
                                For iListCnt1 As Integer = 0 To tmpLst.Count - 1
                                    tmpLst1 = tmpLst(iListCnt1)

                                    '同じ料理がみつかればフラグ設定を行う
                                    If strRyoriNm = tmpLst1.strRyoriNm Then
                                        If tmpLst1.blnChkeck2 = False Then
                                            tmpLst1.blnCommon = True
                                            tmpLst1.blnChkeck2 = True
                                            tmpLst(iListCnt1) = tmpLst1
                                            Exit For
                                        End If
                                    End If
                                Next
                                dic.Item(iListCnt) = tmpLst
                            Next
                        End If
                    Next

                End If


                ' Branch 0 is added and the last date is stored and printed. No page break follows
                ' it.
                dic.Add(0, intCntEda0)

                Me.pri_ListMenuDate.Add(strOldDate, dic)
                Call subOutputData(strOldDate)

                '次レコード
                If fncPrgrsBarCountUp() = False Then Return

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Applies one history row to the current person's grid in pri_ListPrintInfo. It fills the
    ''' first slot from prm_intTime that the row's flags allow, and for kinds between 2 and 19 it
    ''' also rewrites the rest of that day and every later date.
    ''' </summary>
    Protected Sub subSetSyoriMain(ByVal prm_strDate As String, ByVal prm_intTime As Integer, ByVal prm_dtRow As DataRow)

        Try

            Dim obTimel As Collections.Hashtable
            Dim obTimeH As Collections.Hashtable
            Dim intTime As Integer
            Dim intKaisu As Integer

            Dim clsCal As clsDate.srtCalendarPosition

            Dim sMeisai As srtPrintMeisai
            Dim sMeisaiT As srtPrintMeisaiTime

            Dim intSyoriKbn As Integer
            Dim intShokushu As Integer
            Dim intChoriKeijo As Integer
            Dim strChoriKeijo As String
            Dim intEda As Integer
            Dim strSyoriKbn As String
            Dim strShokujiKbn As String
            Dim strSentakuKbn As String

            Dim strRyouStrAsa As String
            Dim strRyouStrHiru As String
            Dim strRyouStrYoru As String

            Dim strDay As String
            Dim strFoodTime As String

            'DBから取得した食種区分を取得する
            intSyoriKbn = Integer.Parse(prm_dtRow("個人処理区分"))    '処理区分をセット
            ' Keeps the first two characters of 処理名. A name shorter than two characters throws
            ' ArgumentOutOfRangeException.
            strSyoriKbn = prm_dtRow("処理名").ToString.Substring(0, 2)
            strShokujiKbn = ""
            strSentakuKbn = ""

            intShokushu = Integer.Parse(prm_dtRow("食種区分"))
            intEda = Integer.Parse(prm_dtRow("献立枝番"))
            intChoriKeijo = Integer.Parse(prm_dtRow("調理形状番号"))
            strChoriKeijo = prm_dtRow("調理形状名").ToString
            strRyouStrAsa = prm_dtRow("料理名朝").ToString
            strRyouStrHiru = prm_dtRow("料理名昼").ToString
            strRyouStrYoru = prm_dtRow("料理名夕").ToString

            sMeisai = Nothing
            sMeisaiT = Nothing

            ' The meal mark is empty for kinds 11, 12, 31, 32 and 33 and "*" for every other kind.
            ' fncOvrGetDataTable only turns slots with a non-empty mark into person rows.
            Select Case intSyoriKbn
                Case 11, 12, 31, 32, 33
                    strShokujiKbn = ""
                Case 20, 21, 22, 23, 24, 25
                    strShokujiKbn = "*"
                Case Else
                    strShokujiKbn = "*"
            End Select

            ' The selection mark is "*" only for kinds 20 to 24.
            Select Case intSyoriKbn
                Case 20, 21, 22, 23, 24
                    strSentakuKbn = "*"
                Case Else
                    strSentakuKbn = ""
            End Select

            'クエリ項目のセット
            strDay = prm_dtRow("給食曜日").ToString
            '例 : 0101101
            strFoodTime = prm_dtRow("給食時間").ToString

            obTimel = New Collections.Hashtable
            obTimeH = New Collections.Hashtable

            intTime = 0

            clsCal = Nothing
            intKaisu = 0

            ' Kind 11 ignores the stored day and slot patterns and treats every weekday and every
            ' slot as served.
            If intSyoriKbn = 11 Then
                'ストアド結果の曜日と時間区分を書き換えるための処理
                strDay = "1111111"
                strFoodTime = "1111111"
            End If

            ' Maps the seven characters of 給食曜日 to weekday keys 0 to 6. Any non-zero digit counts
            ' as served, so "0101101" serves keys 1, 3, 4 and 6.
            For i As Integer = 0 To 6
                Call obTimeH.Add(i, (Integer.Parse(strDay.Substring(i, 1)) <> 0))
            Next

            ' Maps the seven characters of 給食時間 to slot keys 1 to 7, the same numbering as
            ' srtPrintMeisai.strTimeKubun.
            For i As Integer = 0 To 6
                obTimel.Add(i + 1, (Integer.Parse(strFoodTime.Substring(i, 1)) <> 0))
            Next

            ' The date must be a calendar key, or SortedList.Item throws KeyNotFoundException.
            sMeisai = Me.pri_ListPrintInfo.Item(prm_strDate)

            '該当日の曜日を取得する
            intKaisu = clsCal.getWeekday(CDate(Me.pro_clsDate.fncSetYmdSlash(prm_strDate)))

            ' Fills the first slot from prm_intTime that qualifies. Kinds 20 and above take
            ' prm_intTime itself. For example, with kind 5, start 3, 給食時間 "1010100" and the
            ' weekday served, slot 3 is filled.
            For intTime = prm_intTime To 7
                If intSyoriKbn >= 20 OrElse (obTimel.Item(intTime) = True And obTimeH.Item(intKaisu) = True) Then
                    sMeisaiT = sMeisai.strTimeKubun(intTime)
                    sMeisaiT.strSyori = strSyoriKbn
                    sMeisaiT.strShokuji = strShokujiKbn
                    sMeisaiT.strSentaku = strSentakuKbn
                    sMeisaiT.intShokushu = intShokushu
                    sMeisaiT.intChoriKeijo = intChoriKeijo
                    sMeisaiT.intEda = intEda
                    sMeisaiT.strChoriKeijo = strChoriKeijo
                    sMeisaiT.strShushokuAsa = strRyouStrAsa
                    sMeisaiT.strShushokuHiru = strRyouStrHiru
                    sMeisaiT.strShushokuYoru = strRyouStrYoru
                    Exit For
                End If
            Next

            ' srtPrintMeisaiTime is a structure, so the edited copy is written back into the
            ' shared SortedList. The outer write stores the same srtPrintMeisai again.
            sMeisai.strTimeKubun(intTime) = sMeisaiT
            pri_ListPrintInfo.Item(prm_strDate) = sMeisai

            ' Kinds 2 to 19 carry forward: each later slot of the same day is reset, and the slots
            ' allowed by 給食時間 are refilled with this row's values.
            If intSyoriKbn > 1 AndAlso intSyoriKbn < 20 Then
                ' Within this range of kinds, only 11 and 12 set the mark to empty. Every other
                ' kind here shows "→".
                Select Case intSyoriKbn
                    Case 11, 12, 31, 32, 33
                        strSyoriKbn = ""        ''食種の無い場合は空にする
                    Case 20, 21, 22, 23, 24, 25
                        strSyoriKbn = "→"        ''臨時で処理区分の書き込みの無い場合は矢印を表示
                    Case Else
                        strSyoriKbn = "→"     ''変更後献立で処理区分の書き込みの無い場合は矢印を表示
                End Select


                ' Continuing the example above (start slot 3, 給食時間 "1010100"), slots 4 to 7 are
                ' cleared first and then slot 5 is refilled, so slots 4, 6 and 7 stay at -1 and
                ' empty.
                For Count As Integer = intTime + 1 To 7
                    sMeisaiT = sMeisai.strTimeKubun(Count)
                    sMeisaiT.strSyori = ""
                    sMeisaiT.strShokuji = ""
                    sMeisaiT.intShokushu = -1
                    sMeisaiT.intChoriKeijo = -1
                    sMeisaiT.intEda = -1
                    sMeisaiT.strChoriKeijo = ""
                    sMeisaiT.strShushokuAsa = ""
                    sMeisaiT.strShushokuHiru = ""
                    sMeisaiT.strShushokuYoru = ""
                    sMeisai.strTimeKubun(Count) = sMeisaiT
                    If CBool(obTimel.Item(Count)) Then

                        sMeisaiT = sMeisai.strTimeKubun(Count)
                        sMeisaiT.strSyori = strSyoriKbn
                        sMeisaiT.strShokuji = strShokujiKbn
                        sMeisaiT.intShokushu = intShokushu
                        sMeisaiT.intChoriKeijo = intChoriKeijo
                        sMeisaiT.intEda = intEda
                        sMeisaiT.strChoriKeijo = strChoriKeijo
                        sMeisaiT.strShushokuAsa = strRyouStrAsa
                        sMeisaiT.strShushokuHiru = strRyouStrHiru
                        sMeisaiT.strShushokuYoru = strRyouStrYoru
                        sMeisai.strTimeKubun(Count) = sMeisaiT
                    End If
                Next
                pri_ListPrintInfo.Item(prm_strDate) = sMeisai
                '先の日への情報の代入
                clsCal = Nothing
                intKaisu = 0
                For Each kvp As KeyValuePair(Of String, clsHSelectMenuKei.srtPrintMeisai) In Me.pri_ListPrintInfo
                    ' A string comparison, so the date keys must have a fixed width and put the
                    ' year first for "later" to mean a later date. Every later date is wiped, so a
                    ' later history row must refill it, which the ORDER BY in fncOvrGetDataTable
                    ' provides.
                    If kvp.Key > prm_strDate Then
                        For i As Integer = 1 To 7
                            sMeisaiT = kvp.Value.strTimeKubun(i)
                            sMeisaiT.strSyori = ""
                            sMeisaiT.strShokuji = ""
                            sMeisaiT.intShokushu = -1
                            sMeisaiT.intChoriKeijo = -1
                            sMeisaiT.intEda = -1
                            sMeisaiT.strChoriKeijo = ""
                            sMeisaiT.strShushokuAsa = ""
                            sMeisaiT.strShushokuHiru = ""
                            sMeisaiT.strShushokuYoru = ""
                            kvp.Value.strTimeKubun(i) = sMeisaiT
                        Next
                        ' The weekday of each later date decides whether its served slots are
                        ' refilled. The result is used as a key of obTimeH, so it must be between
                        ' 0 and 6.
                        intKaisu = clsCal.getWeekday(CDate(Me.pro_clsDate.fncSetYmdSlash(kvp.Key)))

                        ' On a non-served weekday, the date keeps the wipe above, so it has no
                        ' meal in any slot.
                        If CBool(obTimeH.Item(intKaisu)) = True Then
                            For i As Integer = 1 To 7
                                If CBool(obTimel.Item(i)) = True Then
                                    '처리정보 설정
                                    sMeisaiT = kvp.Value.strTimeKubun(i)
                                    sMeisaiT.strSyori = strSyoriKbn
                                    sMeisaiT.strShokuji = strShokujiKbn
                                    sMeisaiT.intShokushu = intShokushu
                                    sMeisaiT.intChoriKeijo = intChoriKeijo
                                    sMeisaiT.intEda = intEda
                                    sMeisaiT.strChoriKeijo = strChoriKeijo
                                    sMeisaiT.strShushokuAsa = strRyouStrAsa
                                    sMeisaiT.strShushokuHiru = strRyouStrHiru
                                    sMeisaiT.strShushokuYoru = strRyouStrYoru
                                    kvp.Value.strTimeKubun(i) = sMeisaiT
                                End If
                            Next i
                        End If
                    End If
                Next kvp
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    '***************************************************
    '個別項目(*印字用)描画系クラス
    '機能：各帳票のデータの描画を行う
    '引数：(I) prm_strDate : 出力する献立日
    '戻値：無し
    '***************************************************
    Protected Sub subOutputData(ByVal prm_strDate As String)

        ' Prints one page per branch that has dishes and lies in the selected range: a header, the
        ' branch-only and shared dish lines, the cooking-form captions, then residents grouped by
        ' staple and form, and a totals row. A date that is not in pri_ListMenuDate prints
        ' nothing.
        Try
            Dim e As Integer = 0
            Dim row As Integer = 0
            Dim row_backup As Integer = 0

            Dim pageCnt As Integer = 0
            Dim strDate As String = ""
            Dim sMenu As srtMenu = Nothing


            Dim stinsda As New StringBuilder
            Dim stinsdaKyo As New StringBuilder
            Dim lstRyoriCommon As New List(Of srtMenu)
            Dim dicListR As New Dictionary(Of Integer, List(Of srtMenu))
            Dim lstSR As List(Of srtMenu)
            Dim strShushoku As String = ""
            Dim lstMax As New Dictionary(Of Integer, Integer)
            Dim lstMenuRange As New List(Of Integer)

            If Me.pri_ListMenuDate.ContainsKey(prm_strDate) = True Then
                dicListR = Me.pri_ListMenuDate.Item(prm_strDate)

                ' For example, a chosen branch 2 prints branch 0 and branch 2. With 0 chosen, all
                ' five branches are printed.
                If pro_srtCdtn.srtEda.intNo <> 0 Then
                    lstMenuRange.Add(0)
                    lstMenuRange.Add(pro_srtCdtn.srtEda.intNo)
                Else
                    For iCntEda As Integer = 0 To 4
                        lstMenuRange.Add(iCntEda)
                    Next
                End If

                '５枝分処理を行う
                For iListCnt As Integer = 0 To 4

                    lstSR = dicListR.Item(iListCnt)

                    If lstSR.Count > 0 AndAlso lstMenuRange.Contains(iListCnt) = True Then

                        ' Every page after the first printed branch of this date starts a new
                        ' sheet page.
                        If pageCnt > 0 Then
                            '次ページ改ページ
                            Call Me.subNewPage("Sheet1")
                        End If
                        pageCnt += 1

                        ' The detail header sits on row 3: the formatted date in column 1, the
                        ' diet type in column 4, the slot name in column 5, and the branch label
                        ' in column 7 (c_list_col.menu + 4).
                        row = c_list.row_meisai_header
                        '献立日の印字
                        strDate = Me.fncConvDateFormat(prm_strDate)
                        subDataItemSet(c_list_col.shushoku, row, strDate, False)
                        '食種名
                        strDate = pro_srtCdtn.srtShokushu.strNm
                        subDataItemSet(c_header_col.shokushu, row, strDate, False)
                        '時間区分
                        strDate = pro_srtCdtn.srtTimekbn.strNm

                        subDataItemSet(c_header_col.timekbn, row, strDate, False)

                        '献立枝番
                        Select Case iListCnt
                            Case 0
                                strDate = "（基本）"
                            Case 1
                                strDate = "（選択１）"
                            Case 2
                                strDate = "（選択２）"
                            Case 3
                                strDate = "（選択３）"
                            Case 4
                                strDate = "（選択４）"
                        End Select
                        subDataItemSet(c_list_col.menu + 4, row, strDate, False)

                        lstSR = dicListR.Item(iListCnt)

                        stinsda.Clear()
                        stinsdaKyo.Clear()
                        strShushoku = ""
                        For iListCnt1 As Integer = 0 To lstSR.Count - 1
                            sMenu = lstSR(iListCnt1)

                            ' Shared dishes go to the second dish line and branch-only dishes to
                            ' the first. Each name is followed by a full-width space, and the
                            ' trailing one is trimmed when the line is written.
                            If sMenu.blnCommon = True Then
                                stinsda.Append(sMenu.strRyoriNm)
                                stinsda.Append("　")
                            Else
                                stinsdaKyo.Append(sMenu.strRyoriNm)
                                stinsdaKyo.Append("　")
                            End If

                            ' The first dish flagged as staple becomes the page staple. It stays
                            ' empty if the branch has none.
                            If strShushoku = "" AndAlso sMenu.blnShushoku = True Then
                                strShushoku = sMenu.strRyoriNm
                            End If
                        Next iListCnt1

                        Me.subDataItemSet(c_list_col.menu, c_list.row_kondate1, stinsdaKyo.ToString.TrimEnd(CType("　", Char)), False)
                        Me.subDataItemSet(c_list_col.menu, c_list.row_kondate2, stinsda.ToString.TrimEnd(CType("　", Char)), False)

                        '       調理形態の印字
                        e = 1
                        ' The caption goes in column 1 of row 8, and form names go in columns 3,
                        ' 5, 7 and so on (keijyo + 2 × index), so each form owns two columns for
                        ' names.
                        strDate = pri_strChouriKeitaiNmDisp
                        subDataItemSet(e, c_list.row_keijyo, strDate, False)
                        For i As Integer = 0 To pri_ChouriKeijo.Rows.Count - 1
                            e = c_list_col.keijyo + (i * 2)
                            strDate = CStr(pri_ChouriKeijo.Rows(i).Item("調理形状名"))
                            subDataItemSet(e, c_list.row_keijyo, strDate, False)
                        Next

                        pri_ListMeisai.Clear()
                        Dim strKey As String
                        Dim arrShushoku As New ArrayList

                        ' Uses the same "date branch" key format that fncOvrGetDataTable used to
                        ' fill pri_ListKojinShushoku.
                        strKey = String.Format("{0} {1}", prm_strDate, iListCnt)

                        If Me.pri_ListKojinShushoku.ContainsKey(strKey) = True Then
                            arrShushoku = Me.pri_ListKojinShushoku.Item(strKey)
                        End If

                        ' Index -1 stands for the menu's own staple. After it, each person staple
                        ' that differs from the menu staple gets its own group, so the menu staple
                        ' always comes first.
                        For iCnt As Integer = -1 To arrShushoku.Count - 1
                            Dim sMeisai As srtMeisai = Nothing
                            Dim strMto As String = ""

                            If iCnt = -1 Then
                                strMto = strShushoku
                            Else
                                If arrShushoku.Item(iCnt).ToString <> strShushoku Then
                                    strMto = arrShushoku.Item(iCnt).ToString
                                End If
                            End If

                            ' Empty staples get no group, so persons whose staple resolves to an
                            ' empty name are not printed.
                            If strMto <> "" Then
                                sMeisai.strShushoku = strMto
                                ' Each group starts with an empty name list for every cooking
                                ' form, in the row order of the forms master.
                                sMeisai.lstChori = New Dictionary(Of Integer, ArrayList)
                                For iCnt01 As Integer = 0 To Me.pri_ChouriKeijo.Rows.Count - 1
                                    sMeisai.lstChori.Add(Integer.Parse(Me.pri_ChouriKeijo.Rows(iCnt01).Item("調理形状番号")), New ArrayList)
                                Next

                                pri_ListMeisai.Add(sMeisai)
                            End If
                        Next

                        Dim dtKojin As DataTable = Me.pri_TableKojinInfo.Copy
                        Dim dvKojin As New DataView(dtKojin)
                        Dim strFil As String
                        ' Picks the person rows for this date and branch. The sort order set when
                        ' the rows were added carries through to the printed name order.
                        strFil = String.Format("年月日={0} AND 献立枝番={1}", prm_strDate, iListCnt)

                        dvKojin.RowFilter = strFil

                        For Each rowKojin As DataRowView In dvKojin

                            Dim strKojin As String = rowKojin.Item("個人名").ToString
                            ' A person with no staple name of their own falls under the menu
                            ' staple.
                            Dim strShushoku1 As String = CStr( _
                                        IIf(rowKojin.Item("主食名").ToString = "", strShushoku, rowKojin.Item("主食名").ToString) _
                                        )
                            Dim iCyoriKei As Integer = Integer.Parse(rowKojin.Item("調理形状番号"))

                            For iCnt01 As Integer = 0 To Me.pri_ListMeisai.Count - 1

                                Dim sMeisai As srtMeisai = CType(Me.pri_ListMeisai(iCnt01), srtMeisai)
                                If sMeisai.strShushoku = strShushoku1 Then
                                    For Each kvp As KeyValuePair(Of Integer, ArrayList) In sMeisai.lstChori
                                        If kvp.Key = iCyoriKei Then
                                            ' srtMeisai is a copied structure, but lstChori and
                                            ' its ArrayLists are reference types, so the name
                                            ' lands in the list held in pri_ListMeisai. A person
                                            ' whose form number or staple has no group is not
                                            ' listed.
                                            kvp.Value.Add(strKojin)
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                        Next

                        lstMax.Clear()
                        '調理形態別最大数を取得
                        For iCnt02 As Integer = 0 To Me.pri_ChouriKeijo.Rows.Count - 1
                            ' Starts one counter at 0 per form, in master order, so the totals
                            ' line up under the form captions.
                            lstMax.Add(Integer.Parse(pri_ChouriKeijo.Rows(iCnt02).Item("調理形状番号")), 0)
                        Next

                        Dim lst1 As Integer = 0
                        Dim lst2 As Integer = 0
                        Dim lst3 As Integer = 0
                        Dim lst4 As Integer = 0
                        Dim iCol As Integer


                        ' Starts at the row set in fncOvrInitBefore, row 10.
                        row = fncGetRowStart()

                        '主食ごとに、調理形態別の個人名を１行に２名ずつ設定

                        For iCntMeisai As Integer = 0 To Me.pri_ListMeisai.Count - 1
                            Dim sMeisai As srtMeisai = CType(Me.pri_ListMeisai(iCntMeisai), srtMeisai)
                            With sMeisai
                                ' lst4 is the row's position within the item area, 1 for row 10.
                                ' From position 26 onward a copied row is inserted and cleared to
                                ' give room, with a solid line above it.
                                lst4 = row - (c_list.row_start_item - 1)
                                If c_list.row_item_max <= lst4 Then
                                    Call subRowInsertCopied(row - 1, row)
                                    Call subDataClear(1, row, c_list.col_max, row)
                                    Call subSetLineBottom(1, c_list.col_max, row - 1, clsEnum.e_BorderStyle.Continuous, clsEnum.excel_color.Black)
                                End If

                                e = c_list_col.shushoku
                                Call subDataItemSet(e, row, .strShushoku, False)


                                e = c_list_col.menu
                                lst1 = row

                                ' Each form writes its names in columns e and e+1, then moves two
                                ' columns right, matching the form captions.
                                For Each kvpair As KeyValuePair(Of Integer, ArrayList) In sMeisai.lstChori
                                    lst2 = lst1
                                    iCol = 0
                                    For i As Integer = 0 To kvpair.Value.Count - 1
                                        '1回の設定で1データ
                                        Call Me.subDataItemSet(e + iCol, lst2, kvpair.Value(i).ToString, False)
                                        iCol = iCol + 1
                                        ' Names fill two per row, and a new row starts only if
                                        ' more names remain. Five names use three rows (2, 2, 1),
                                        ' and four names use two rows.
                                        If iCol = 2 Then
                                            '一度設定された場合、
                                            iCol = 0
                                            If i <> kvpair.Value.Count - 1 Then
                                                '行数を加算
                                                lst2 = lst2 + 1

                                                lst4 = lst2 - (c_list.row_start_item - 1)
                                                If c_list.row_item_max <= lst4 Then
                                                    Call subRowInsertCopied(lst2 - 1, lst2)
                                                    Call subDataClear(1, lst2, c_list.col_max, lst2)
                                                    ' A row added inside one form's names gets a
                                                    ' dash-dot line above it, where a new staple group
                                                    ' gets a solid line.
                                                    Call subSetLineBottom(1, c_list.col_max, lst2 - 1, clsEnum.e_BorderStyle.DotDash, clsEnum.excel_color.Black)
                                                End If
                                            End If
                                        End If
                                    Next i

                                    ' Adds this group's names to the form total, so the totals
                                    ' span every staple group on the page.
                                    lstMax(kvpair.Key) = lstMax(kvpair.Key) + kvpair.Value.Count

                                    e = e + 2
                                    ' lst3 tracks the deepest row any form reached, so the next
                                    ' staple group starts below the longest column.
                                    If lst2 > lst3 Then
                                        lst3 = lst2
                                    End If

                                Next kvpair

                                Call Me.subSetLineBottom(1, c_list.col_max, lst3, clsEnum.e_BorderStyle.Continuous, clsEnum.excel_color.Black)
                                row = lst3 + 1

                            End With
                        Next iCntMeisai

                        ' The totals row is never above row 35, the bottom row of a full page, so
                        ' on a short page it sits at the page foot.
                        If row < c_list.row_max Then
                            row = c_list.row_max
                        End If

                        '調理形態別の合計行
                        Dim iCntMax As Integer = 0
                        For Each kvpair As KeyValuePair(Of Integer, Integer) In lstMax

                            e = c_list_col.keijyo + (iCntMax * 2)
                            Me.subDataItemSet(e, row, kvpair.Value)
                            iCntMax = iCntMax + 1
                        Next

                        ' With a totals row at 35 or below it, the position here is always at
                        ' least 26, so this branch always runs. Row 35 gives 26, so 1 page − 1 = 0
                        ' and the row becomes 1. Row 40 gives 31, so 2 pages − 1 = 1 and the row
                        ' becomes 27.
                        row = row - (c_list.row_start_item - 1)
                        If row \ c_list.row_item_max >= 1 Then
                            '改ページ処理
                            Dim dblcnt As Double
                            Dim dblcnt1 As Double
                            dblcnt = row \ c_list.row_item_max
                            dblcnt1 = row Mod c_list.row_item_max
                            If dblcnt1 > 0 Then
                                dblcnt += 1
                            End If
                            dblcnt -= 1
                            row = CInt(dblcnt * c_list.row_item_max) + 1
                            Dim row1 As Integer = 0


                            ' Hands the item area (start 9, 14 columns, 26 rows per page) and the
                            ' computed row to the base-class page-line routine.
                            Call Me.subNewPageLine(c_list.row_start_item - 1, c_list.col_max, c_list.row_item_max, row, 0, False)
                            For ipage As Integer = 1 To dblcnt

                                ' Puts a double line at the foot of each extra page. For page 2,
                                ' preview uses row 70 and other print kinds use row 61.
                                If pro_srtCdtn.printKind = clsEnum.e_print_kind.preview Then
                                    row1 = ipage * c_list.row_max
                                Else
                                    row1 = c_list.row_max + c_list.row_item_max * (ipage - 1)
                                End If
                                Call Me.subSetLineBottom(1, c_list.col_max, row1, clsEnum.e_BorderStyle.DoubleTop, clsEnum.excel_color.Black)
                            Next
                        End If
                    End If
                Next iListCnt     '5枝分のループ
            End If
        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub



    '印刷情報を規定する構造体
    Protected Structure srtPrintMeisai
        ''' <summary>
        ''' Seven slots keyed 1 to 7. Slots named in the time master are set to -1 and empty text.
        ''' Other slots keep structure defaults (0 and Nothing), and since a Nothing meal mark
        ''' compares equal to "", such slots never create person rows.
        ''' </summary>
        Dim strTimeKubun As SortedList(Of Integer, srtPrintMeisaiTime)
        Sub New(ByVal prm_TimeKubun As String())

            strTimeKubun = New SortedList(Of Integer, srtPrintMeisaiTime)

            strTimeKubun.Add(1, New clsHSelectMenuKei.srtPrintMeisaiTime)
            strTimeKubun.Add(2, New clsHSelectMenuKei.srtPrintMeisaiTime)
            strTimeKubun.Add(3, New clsHSelectMenuKei.srtPrintMeisaiTime)
            strTimeKubun.Add(4, New clsHSelectMenuKei.srtPrintMeisaiTime)
            strTimeKubun.Add(5, New clsHSelectMenuKei.srtPrintMeisaiTime)
            strTimeKubun.Add(6, New clsHSelectMenuKei.srtPrintMeisaiTime)
            strTimeKubun.Add(7, New clsHSelectMenuKei.srtPrintMeisaiTime)

            Dim sTmeInfo As srtPrintMeisaiTime
            For i As Integer = 0 To prm_TimeKubun.Length - 1
                ' The text slot number is converted to the Integer key. A value outside 1 to 7
                ' throws KeyNotFoundException here.
                sTmeInfo = strTimeKubun.Item(prm_TimeKubun(i))
                sTmeInfo.intShokushu = -1
                sTmeInfo.intChoriKeijo = -1
                sTmeInfo.intEda = -1
                sTmeInfo.strShokuji = ""
                sTmeInfo.strSyori = ""
                sTmeInfo.strSentaku = ""
                sTmeInfo.strChoriKeijo = ""
                sTmeInfo.strShushokuAsa = ""
                sTmeInfo.strShushokuHiru = ""
                sTmeInfo.strShushokuYoru = ""
                strTimeKubun.Item(prm_TimeKubun(i)) = sTmeInfo
            Next
        End Sub
    End Structure

    '共通項目定数
    Private Enum c_header_col As Integer

        ''' <summary>
        ''' Column numbers for header cells. Several enum names share a value, so two items can
        ''' point to the same column.
        ''' </summary>
        title = 5

        'ラインリスト情報
        shisetsu = 1

        taisyo_date = 1
        shokushu = 4
        timekbn = 5
        eda = 7

        print_date = 14
        ouin = 12
        ouin_offx = 10
    End Enum

    Private Enum c_list As Integer

        row_header = 1
        row_meisai_header = 3
        row_kondate1 = 5
        row_kondate2 = 6
        row_chourikeitainm = 8
        row_keijyo = 8
        row_start_item = 10
        ''' <summary>
        ''' Row 35 is the page foot: the 9 header rows before row_start_item plus the 26 item rows
        ''' of row_item_max.
        ''' </summary>
        row_max = 35
        col_max = 14
        row_item_max = 26
    End Enum

    ''' <summary>
    ''' Names start in column 3, each cooking form takes two columns, and the staple goes in column
    ''' 1.
    ''' </summary>
    Private Enum c_list_col As Integer
        menu = 3
        shushoku = 1
        keijyo = 3
    End Enum

    ''' <summary>
    ''' The search condition copied in by subSetCondition and read by the query, header and page
    ''' code.
    ''' </summary>
    Protected Structure srtCdtn

        '施設情報
        Dim srtShisetsu As clsBasePrint.CdtnSub_No

        '納品処理用:開始日、終了日
        Dim srtDate As clsBasePrint.CdtnSub_RangeDt

        '食種
        Dim srtShokushu As clsBasePrint.CdtnSub_No

        '献立枝番
        Dim srtEda As clsBasePrint.CdtnSub_No
        '時間区分
        Dim srtTimekbn As clsBasePrint.CdtnSub_No

        '帳票
        Dim printKind As clsEnum.e_print_kind

    End Structure
    ''' <summary>
    ''' One staple group on a page, with cooking-form number mapped to the person names in print
    ''' order.
    ''' </summary>
    Protected Structure srtMeisai
        Dim strShushoku As String
        Dim lstChori As Dictionary(Of Integer, ArrayList)
    End Structure
    ''' <summary>
    ''' One dish of a branch. blnChkeck1 and blnChkeck2 only stop double matching during the two
    ''' shared-dish passes in subOvrDataSet, and blnCommon picks the dish line it is printed on.
    ''' </summary>
    Protected Structure srtMenu
        Dim intRyoriNo As Integer
        Dim strRyoriNm As String
        Dim blnShushoku As Boolean
        Dim blnCommon As Boolean
        Dim blnChkeck1 As Boolean
        Dim blnChkeck2 As Boolean
    End Structure
    ''' <summary>
    ''' One slot of one date for one person. -1 numbers and empty texts mean no meal, and the three
    ''' staple names are all kept so the selected slot can pick its own.
    ''' </summary>
    Protected Structure srtPrintMeisaiTime
        Dim intShokushu As Integer
        Dim intChoriKeijo As Integer '調理形状番号
        Dim intEda As Integer
        Dim strShokuji As String
        Dim strSyori As String
        Dim strSentaku As String
        Dim strChoriKeijo As String
        Dim strShushokuAsa As String
        Dim strShushokuHiru As String
        Dim strShushokuYoru As String

    End Structure


End Class
