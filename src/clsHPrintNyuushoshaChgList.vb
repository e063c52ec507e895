''' <summary>
''' Builds the printed list of residents whose records differ on one date from an earlier time slot,
''' plus a separate line for each removal record. subSetCondition stores the facility, date, time
''' slots, building and print kind in pro_srtCdtn, and the overrides below read that state, so it
''' must run before them. fncOvrInitBefore sets the start row and loads the time-slot names.
''' fncOvrGetDataTable then reads T_個人履歴 for the date, compares each row with the same person's data
''' from fncGetKojinDt, keeps the changed rows and sorts them. subOvrHeadItemSet writes the page
''' header. subOvrDataSet walks the sorted rows, starting a new sheet page whenever the time slot or
''' building changes, and hands each row to subOutputData_Taisyo or subOutputData_Henkou to write
''' its block.
''' </summary>
Public Class clsHPrintNyuushoshaChgList
    Inherits clsBasePrint

    Protected pro_clsHPrintFunc As New clsHPrintFunc(Me)
    ''' <summary>
    ''' Time-slot names indexed by the slot number. subGetTimeKbn fills it, and subOvrDataSet reads
    ''' it when it writes each page's heading.
    ''' </summary>
    Private pri_TimeKbnNm() As String

    ''' <summary>
    ''' Upper bound of pri_TimeKbnNm, so slot numbers 0 to 7 can be indexed. The same value 7 is
    ''' also the row passed to subSetRowStart.
    ''' </summary>
    Private Const pri_TimeKbnMax As Integer = 7

    ''' <summary>
    ''' Value of 個人処理区分 that the main query leaves out and that fncIsNyusyo requires.
    ''' </summary>
    Private Const pri_KyusyokuFlg_Ari As Integer = 1
    Private Const pri_KyusyokuFlg_Nashi As Integer = 0

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

    Protected pro_srtCdtn As srtCdtn
    Protected Structure srtCdtn

        '施設
        Public srtShisetsu As CdtnSub_No

        '日付
        Public srtDate As CdtnSub_RangeDt

        '時間区分
        Public intTimeKbn() As Integer

        '棟
        Public srtTou As CdtnSub_No

        '出力種別
        Public intPrintKind As Integer

    End Structure

    ''' <summary>
    ''' Copies the print conditions into pro_srtCdtn. The time-slot array is stored as the caller's
    ''' array reference, not a copy. A building number of 0 or less turns off building filtering in
    ''' fncOvrGetDataTable.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_intTimeKbn() As Integer, _
                                ByVal prm_strDate As String, ByVal prm_intTouNo As Integer, ByVal prm_strTouNm As String, ByVal prm_PrintKind As Integer)
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.intTimeKbn = prm_intTimeKbn
        pro_srtCdtn.srtDate.strS = prm_strDate
        pro_srtCdtn.srtTou.intNo = prm_intTouNo
        pro_srtCdtn.srtTou.strNm = prm_strTouNm
        pro_srtCdtn.intPrintKind = prm_PrintKind
    End Sub

    ''' <summary>
    ''' Runs before the data is read. The start row must be set here because subOvrDataSet later
    ''' reads it back through fncGetRowStart.
    ''' </summary>
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Try

            subSetRowStart(pri_TimeKbnMax)

            ' Fills pri_TimeKbnNm now, because subOvrDataSet indexes it for every heading and
            ' would fail on an unfilled array.
            subGetTimeKbn()

            Return True

        Catch ex As clsShard.ThrowException
            ' Same pattern as every method here: a ThrowException already raised lower down gets
            ' this type and method appended to its route and is rethrown, and any other exception
            ' is wrapped in a new ThrowException carrying the same route.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Returns the rows to print, sorted. A removal row (個人処理区分 11) is kept whenever it passes the
    ''' building filter. Any other row is kept only when blnSonzai is set, which happens when at
    ''' least one compared item differs from the earlier data, or when there is no earlier data but
    ''' fncIsNyusyo finds an admission record.
    ''' </summary>
    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable

        ' dt_result gathers the kept rows in query order. dtSonzaiCheck receives them in print
        ' order and is the table returned.
        Dim dt_result As New DataTable
        Dim dtSonzaiCheck As New DataTable

        Try

            Dim strWhere As String
            strWhere = ""
            strWhere += String.Format(" T_個人履歴.施設番号={0} ", pro_srtCdtn.srtShisetsu.intNo)                 '施設
            strWhere += String.Format("AND T_個人履歴.変更日='{0}' ", Replace(pro_srtCdtn.srtDate.strS, "'", "''"))
            ' The time slot is filtered only when exactly one slot was chosen. With two or more
            ' slots, or an empty array, every slot for the date is read. A Nothing array throws
            ' here and is wrapped by the catch below.
            If pro_srtCdtn.intTimeKbn.Length = 1 Then
                strWhere += String.Format("AND T_個人履歴.時間区分={0} ", pro_srtCdtn.intTimeKbn(0))
            End If
            ' Rows whose 個人処理区分 equals 1 are left out of the list itself. fncIsNyusyo looks for
            ' exactly those rows.
            strWhere += String.Format("AND T_個人履歴.個人処理区分<>{0} ", pri_KyusyokuFlg_Ari)


            ' The where clause is passed as the third argument of fncGetTblData. The Using block
            ' disposes the query table once every row has been examined.
            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print141, "", strWhere, "", "", "", clsEnum.e_db_kind.usr)

                If dt.Rows.Count > 0 Then
                    '列作成

                    '②データのコピー

                    For Each dc As DataColumn In dt.Columns
                        ' Columns are copied only when the query returned rows. With no rows, the
                        ' method returns a table with no columns and no rows.
                        dt_result.Columns.Add(dc.ColumnName, dc.DataType)
                    Next
                    For Each dc As DataColumn In dt.Columns
                        dtSonzaiCheck.Columns.Add(dc.ColumnName, dc.DataType)
                    Next
                End If

                ' Each query row is checked on its own. It is compared with the data fetched for
                ' the same facility, date and person code.
                For inti = 0 To dt.Rows.Count - 1
                    Dim intKojinShoriKubun As Integer
                    Dim blnSonzai As Boolean
                    Dim dr As DataRow = dt.Rows(inti)

                    ' 個人処理区分 decides the path for this row: value 11 takes the removal path, and
                    ' every other value takes the comparison path.
                    intKojinShoriKubun = Integer.Parse(dr("個人処理区分"))

                    blnSonzai = False

                    '比較元
                    Dim strHikakuSaki As String = ""
                    Dim strHikakumoto As String = ""
                    '比較元
                    Dim intHikakuSaki As Integer = 0
                    Dim intHikakumotoAsaOru As Integer = 0

                    ' The lookup uses the row's time slot minus one, so a row in slot 3 is
                    ' compared with data requested for slot 2. The table is disposed at the end of
                    ' each row.
                    Using dtSaki As DataTable = pro_clsCom.fncGetKojinDt( _
                                                Integer.Parse(dr("施設番号")), _
                                                dr("変更日").ToString, False, True, True, -1, _
                                                Integer.Parse(dr("個人コード")), _
                                                     "", _
                                                     "", _
                                                     0, _
                                                     0, _
                                                     0, _
                                                     0, _
                                                     Integer.Parse(dr("時間区分")) - 1, "")

                        ' With earlier data present, a removal row takes its location from it, and
                        ' any other row is compared item by item.
                        If dtSaki.Rows.Count > 0 Then
                            '存在する場合
                            If intKojinShoriKubun = 11 Then
                                '個人処理区分が削除なので移動先の施設を更新する

                                dr.BeginEdit()
                                ' A removal row gets its building, room and their names
                                ' overwritten from the earlier data. Sorting, the building filter
                                ' at the end of the loop and the printed location therefore all
                                ' use that location instead of the row's own.
                                dr("棟番号") = dtSaki.Rows(0)("棟番号")
                                dr("部屋番号") = dtSaki.Rows(0)("部屋番号")
                                dr("棟名") = dtSaki.Rows(0)("棟名")
                                dr("部屋名") = dtSaki.Rows(0)("部屋名")
                                dr.EndEdit()
                                ' Commits the edited values as unchanged. ImportRow keeps the row
                                ' state, so the copied rows carry no pending edits.
                                dr.AcceptChanges()
                            Else
                                '削除以外
                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    strHikakuSaki = String.Format("{0}　{1}", dtSaki.Rows(0)("棟名").ToString, dtSaki.Rows(0)("部屋名").ToString)
                                End If
                                ' Location is compared as building name, full-width space, room
                                ' name. subOutputData_Henkou builds the same string, so a
                                ' difference found here shows up on the printout.
                                strHikakumoto = String.Format("{0}　{1}", dr("棟名").ToString, dr("部屋名").ToString)
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    strHikakuSaki = dtSaki.Rows(0)("入所区分名").ToString
                                End If
                                ' The earlier table names this column 入所区分名, while the query row
                                ' names it 入所者区分名.
                                strHikakumoto = dr("入所者区分名").ToString
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    intHikakuSaki = 0
                                Else
                                    ' Activity level is compared as an integer, not as its display
                                    ' name. Any non-numeric value makes Integer.Parse throw.
                                    intHikakuSaki = Integer.Parse(dtSaki.Rows(0)("身体活動レベル"))
                                End If
                                intHikakumotoAsaOru = Integer.Parse(dr("身体活動レベル"))
                                If intHikakuSaki <> intHikakumotoAsaOru Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    strHikakuSaki = dtSaki.Rows(0)("疾病名").ToString
                                End If
                                strHikakumoto = dr("疾病名").ToString
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    ' Allergies, meal times and meal days are compared after the
                                    ' same joining that subOutputData_Henkou prints, so only
                                    ' differences that show on paper set the flag.
                                    strHikakuSaki = fncConcatAllergy(dtSaki.Rows(0))
                                End If
                                strHikakumoto = fncConcatAllergy(dr)
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    strHikakuSaki = fncConcatKyuushokuTime(dtSaki.Rows(0)("給食時間").ToString)
                                End If
                                strHikakumoto = fncConcatKyuushokuTime(dr("給食時間").ToString)
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    strHikakuSaki = fncConcatKyuushokuYoubi(dtSaki.Rows(0)("給食曜日").ToString)
                                End If
                                strHikakumoto = fncConcatKyuushokuYoubi(dr("給食曜日").ToString)
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    ' Diet type and processing name are compared as one string
                                    ' joined by a full-width space.
                                    strHikakuSaki = String.Format("{0}　{1}", dtSaki.Rows(0)("食種名").ToString, dtSaki.Rows(0)("処理名").ToString)
                                End If
                                strHikakumoto = String.Format("{0}　{1}", dr("食種名").ToString, dr("処理名").ToString)
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    strHikakuSaki = dtSaki.Rows(0)("調理形状名").ToString
                                End If
                                strHikakumoto = dr("調理形状名").ToString
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    intHikakuSaki = 0
                                Else
                                    ' Menu branch numbers are compared as integers.
                                    ' subOutputData_Henkou turns the earlier one into a label.
                                    intHikakuSaki = Integer.Parse(dtSaki.Rows(0)("献立枝番"))
                                End If
                                intHikakumotoAsaOru = Integer.Parse(dr("献立枝番"))
                                If intHikakuSaki <> intHikakumotoAsaOru Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    ' Each meal is compared as staple／note. A trailing ／ is
                                    ' removed when the note is empty, so "X／" compares as "X" and
                                    ' "／" alone becomes an empty string, on both sides.
                                    strHikakuSaki = String.Format("{0}／{1}", dtSaki.Rows(0)("主食朝").ToString, dtSaki.Rows(0)("特記事項朝").ToString)
                                End If
                                If strHikakuSaki.EndsWith("／") Then
                                    strHikakuSaki = strHikakuSaki.TrimEnd("／")
                                End If
                                strHikakumoto = String.Format("{0}／{1}", dr("主食朝").ToString, dr("特記事項朝").ToString)
                                If strHikakumoto.EndsWith("／") Then
                                    strHikakumoto = strHikakumoto.TrimEnd("／")
                                End If
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    strHikakuSaki = String.Format("{0}／{1}", dtSaki.Rows(0)("主食昼").ToString, dtSaki.Rows(0)("特記事項昼").ToString)
                                End If
                                If strHikakuSaki.EndsWith("／") Then
                                    strHikakuSaki = strHikakuSaki.TrimEnd("／")
                                End If
                                strHikakumoto = String.Format("{0}／{1}", dr("主食昼").ToString, dr("特記事項昼").ToString)
                                If strHikakumoto.EndsWith("／") Then
                                    strHikakumoto = strHikakumoto.TrimEnd("／")
                                End If
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    strHikakuSaki = String.Format("{0}／{1}", dtSaki.Rows(0)("主食夕").ToString, dtSaki.Rows(0)("特記事項夕").ToString)
                                End If
                                If strHikakuSaki.EndsWith("／") Then
                                    strHikakuSaki = strHikakuSaki.TrimEnd("／")
                                End If
                                strHikakumoto = String.Format("{0}／{1}", dr("主食夕").ToString, dr("特記事項夕").ToString)
                                If strHikakumoto.EndsWith("／") Then
                                    strHikakumoto = strHikakumoto.TrimEnd("／")
                                End If
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                                If dtSaki.Rows.Count = 0 Then
                                    strHikakuSaki = ""
                                Else
                                    ' Special notes 1 to 6 are joined by fncConcatTokki on both
                                    ' sides before they are compared.
                                    strHikakuSaki = fncConcatTokki(dtSaki.Rows(0))
                                End If
                                strHikakumoto = fncConcatTokki(dr)
                                If strHikakuSaki <> strHikakumoto Then
                                    blnSonzai = True
                                End If

                            End If

                        Else
                            ' With no earlier data, the row counts as changed only when the same
                            ' person, date and slot also has a record whose 個人処理区分 is 1.
                            If fncIsNyusyo(Integer.Parse(dr("施設番号")), dr("変更日").ToString, Integer.Parse(dr("個人コード")), Integer.Parse(dr("時間区分"))) Then
                                '存在しない場合で「入所」の場合存在するとみなす
                                blnSonzai = True
                            End If
                        End If
                    End Using

                    ' Removal rows skip the blnSonzai check. When a building was chosen, they are
                    ' kept only if the building number matches, and that number may already have
                    ' been replaced from the earlier data.
                    If intKojinShoriKubun = 11 Then
                        If pro_srtCdtn.srtTou.intNo > 0 Then
                            '棟指定がある場合
                            If pro_srtCdtn.srtTou.intNo = Integer.Parse(dr("棟番号")) Then
                                dt_result.ImportRow(dr)
                            End If
                        Else
                            dt_result.ImportRow(dr)
                        End If
                    Else
                        '差異がある場合
                        If pro_srtCdtn.srtTou.intNo > 0 Then
                            '棟指定がある場合
                            If blnSonzai = True AndAlso pro_srtCdtn.srtTou.intNo = Integer.Parse(dr("棟番号")) Then
                                dt_result.ImportRow(dr)
                            End If
                        Else
                            If blnSonzai = True Then
                                dt_result.ImportRow(dr)
                            End If
                        End If

                    End If

                Next
            End Using

            If dt_result.Rows.Count > 0 Then

                ' The sort key is added to a copy, so dt_result keeps its original columns.
                ' dtSonzaiCheck has only those original columns, so ImportRow leaves 削除順 behind.
                Dim dtWork As DataTable = dt_result.Copy

                ' 削除順 is 0 for 個人処理区分 11 rows and 1 for the rest, so removal lines lead each group.
                dtWork.Columns.Add("削除順", GetType(Integer), "IIF([個人処理区分] = 11, 0, 1)")

                Dim dvWork As DataView = New DataView(dtWork)

                ' Time slot and building come first, so each page group in subOvrDataSet is
                ' contiguous. Within a group, removal lines come before change blocks, and then
                ' rows follow 出力順, room, furigana and person code.
                Dim strSortWork As String = "時間区分, 棟番号, 削除順, 出力順, 部屋番号, フリガナ, 個人情報_個人コード"
                dvWork.Sort = strSortWork
                '変更有異動ソート順にDataTable作成
                For Each drw As DataRowView In dvWork
                    dtSonzaiCheck.ImportRow(drw.Row)
                Next

            End If

            ' When nothing was kept, the table returned is the one created empty at the start.
            Return dtSonzaiCheck

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try


    End Function

    ''' <summary>
    ''' Header column positions, used with the header rows in subOvrHeadItemSet and with row 3 in
    ''' subOvrDataSet. shisetsu and date_YM share column 1 because they sit on different rows.
    ''' </summary>
    Private Enum c_header_col As Integer
        title = 6
        shisetsu = 1
        date_YM = 1
        kondate_time = 3
        tou = 5
        print_date = 17
        ouin = 14
        ''' <summary>
        ''' Passed to subHeadItemSetOuin_S as an offset argument, not as a column.
        ''' </summary>
        ouin_offset_x = 30
    End Enum
    ''' <summary>
    ''' Writes the fixed header. The title and the ouin block go on row 1, the facility name on row
    ''' 2, and the date and print date on row 3. The time-slot name and building on row 3 are
    ''' written later by subOvrDataSet, because they change from page to page.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()
        Try
            '行データ
            Dim intRow As Integer = 2
            Dim strwork As String


            subHeadItemSetTitle(c_header_col.title, intRow - 1, "")
            subHeadItemSetOuin_S(c_header_col.ouin, intRow - 1, c_header_col.ouin_offset_x, 0)


            subHeadItemSetItem(c_header_col.shisetsu, intRow, pro_srtCdtn.srtShisetsu.strNm)
            intRow += 1

            ' The stored date string is passed to fncGetYmdJp for display. The same string goes
            ' into the SQL of fncOvrGetDataTable.
            strwork = String.Format("{0}", pro_clsDate.fncGetYmdJp(pro_srtCdtn.srtDate.strS, False, True))
            subHeadItemSetItem(c_header_col.date_YM, intRow, strwork)

            subHeadItemSetPrintDate(c_header_col.print_date, intRow)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Detail-area layout values. row_add_henkou is added to the row counter when a page's first
    ''' change block starts, and col_Max is the right edge of the block copied for each further
    ''' change block.
    ''' </summary>
    Protected Enum c_list As Integer

        row_start_header = 2
        row_start_taisyo = 7
        row_add_henkou = 8
        row_max_all = 45

        col_start_item = 1
        col_Max = 17

    End Enum

    ''' <summary>
    ''' taisyo_* are the columns of a one-row removal line: ID, name and location. henkou_col1 holds
    ''' the change label and henkou_col2 holds ID, name and location on three rows. The pairs 3/5,
    ''' 6/8, 9/11, 12/14 and 15/17 hold the earlier value on the left and the row's value on the
    ''' right.
    ''' </summary>
    Protected Enum c_list_col As Integer
        taisyo_id = 1
        taisyo_nm = 3
        taisyo_tou = 6
        henkou_col1 = 1
        henkou_col2 = 2
        henkou_col3 = 3
        henkou_col4 = 5
        henkou_col5 = 6
        henkou_col6 = 8
        henkou_col7 = 9
        henkou_col8 = 11
        henkou_col9 = 12
        henkou_col10 = 14
        henkou_col11 = 15
        henkou_col12 = 17
    End Enum

    ''' <summary>
    ''' Writes the detail rows in the order fncOvrGetDataTable returned them. A change in time slot
    ''' or building closes the current page by writing its heading and starts a new sheet page, and
    ''' the row counter goes back to the start row.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try
            Dim row_cnt As Integer

            Dim intTou_Now As Integer = 0
            Dim intTimeKbn_before As Integer = 0
            Dim intTou_before As Integer = 0
            Dim intTimeKbn As Integer = 0
            Dim strTou_Now As String = ""
            Dim strTou_before As String = ""
            Dim strRoom_Now As String = ""
            Dim strRoom_before As String = ""
            Dim intKojinShoriKubun As Integer = 0
            Dim intRowStartHeader As Integer = 0

            ' Start row set in fncOvrInitBefore. Each new page returns to it.
            intRowStartHeader = fncGetRowStart()

            row_cnt = intRowStartHeader
            Dim blnTaishou As Boolean = False

            For intI = 0 To prm_dt.Rows.Count - 1
                Dim dr As DataRow = prm_dt.Rows(intI)

                intTimeKbn = Integer.Parse(dr("時間区分"))
                intTou_Now = Integer.Parse(dr("棟番号"))
                strTou_Now = dr("棟名").ToString
                strRoom_Now = dr("部屋名").ToString
                intKojinShoriKubun = Integer.Parse(dr("個人処理区分"))

                '時間ブレイク タイトル
                If intTimeKbn <> intTimeKbn_before Or intTou_Now <> intTou_before Then
                    ' intTimeKbn_before is still 0 before the first row, so no page is closed
                    ' then. Indexing pri_TimeKbnNm throws for a slot above pri_TimeKbnMax.
                    If intTimeKbn_before > 0 Or intTimeKbn_before > 0 Then
                        'タイトル
                        '前の見出し
                        subDataItemSet(c_header_col.kondate_time, 3, pri_TimeKbnNm(intTimeKbn_before))
                        subDataItemSet(c_header_col.tou, 3, strTou_before)
                        subNewPage("Sheet1")

                        ' Clears the remembered group so this page break is not repeated for the
                        ' same group.
                        intTimeKbn_before = 0
                        intTou_before = 0
                        row_cnt = intRowStartHeader
                        blnTaishou = False
                    End If
                End If

                ' Removal rows print as a single line. All other rows print as a four-row
                ' before/after block.
                If intKojinShoriKubun = 11 Then
                    '個人処理区分=11(削除)ならデータ独立型の出力

                    If row_cnt <> fncGetRowStart() Then
                        ' The first removal line on a page is written directly at the start row.
                        ' Each later one first calls subRowInsertCopied with the previous row and
                        ' the current row.
                        subRowInsertCopied(row_cnt - 1, row_cnt)
                        '削除の場合空白行追加
                    End If

                    ' row_cnt is passed ByRef and comes back one row lower.
                    subOutputData_Taisyo(dr, row_cnt)
                Else
                    '個人処理区分=11(削除)以外なら相違点比較型の出力

                    If Not blnTaishou Then
                        ' Runs once per page, for the first change block.
                        blnTaishou = True
                        ' Removal lines leave row_cnt one past the last line, so it steps back one
                        ' before the fixed 8 is added. With removal lines at R and R+1, row_cnt is
                        ' R+2, becomes R+1 and then R+9. With no removal lines, it goes from R to
                        ' R+8.
                        If row_cnt > fncGetRowStart() Then
                            row_cnt -= 1
                        End If

                        row_cnt += c_list.row_add_henkou
                    Else
                        ' Each later change block copies the previous four-row block, columns 1 to
                        ' col_Max, to row_cnt before filling it in. This matches the four rows
                        ' subOutputData_Henkou advances per block.
                        subDataCopyPaste(1, row_cnt - 4, c_list.col_Max, row_cnt - 1, 1, row_cnt)
                    End If

                    subOutputData_Henkou(dr, row_cnt)
                End If

                ' Remembering the slot and building of this row is how the next row detects a page
                ' break.
                intTimeKbn_before = intTimeKbn
                intTou_before = intTou_Now
                strTou_before = strTou_Now
                strRoom_before = strRoom_Now

                ' When the progress count returns False, the sub stops at once and the final
                ' heading below is not written.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If
            Next

            ' The last page's heading is written here, because the break check only writes a
            ' heading when a later group begins.
            If intTimeKbn_before > 0 Or intTimeKbn_before > 0 Then
                'タイトル
                '前の見出し
                subDataItemSet(c_header_col.kondate_time, 3, pri_TimeKbnNm(intTimeKbn_before))
                subDataItemSet(c_header_col.tou, 3, strTou_before)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a removal line: ID in column 1, name in column 3, and building and room in column 6.
    ''' </summary>
    Protected Sub subOutputData_Taisyo(ByVal prm_dr As DataRow, ByRef prm_intRowCnt As Integer)

        Dim intCol As Integer = 0
        Dim intRow As Integer = 0
        intRow = prm_intRowCnt

        Try

            intCol = c_list_col.taisyo_id
            subDataItemSet(intCol, intRow, prm_dr("個人情報_個人ID").ToString)

            intCol = c_list_col.taisyo_nm
            subDataItemSet(intCol, intRow, prm_dr("氏名").ToString)

            intCol = c_list_col.taisyo_tou
            ' Location uses the building and room already replaced from the earlier data in
            ' fncOvrGetDataTable.
            subDataItemSet(intCol, intRow, String.Format("{0}　{1}", prm_dr("棟名").ToString, prm_dr("部屋名").ToString))

            intRow += 1

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            ' The Finally block hands the advanced row back to the caller even when an exception
            ' is rethrown.
            prm_intRowCnt = intRow
        End Try


    End Sub

    ''' <summary>
    ''' Writes a four-row change block starting at prm_intRowCnt and advances the caller's counter
    ''' by 4. The earlier data is fetched again with the same arguments fncOvrGetDataTable used, and
    ''' each earlier/current pair is blanked when the two match, so only the items that changed are
    ''' printed.
    ''' </summary>
    Protected Sub subOutputData_Henkou(ByVal prm_dr As DataRow, ByRef prm_intRowCnt As Integer)

        Dim intRowCnt As Integer = 0
        Dim intRowStart As Integer = 0
        Dim strItem1 As String = ""
        Dim strItem2 As String = ""
        Dim strItem3 As String = ""
        Dim intColHenkou As Integer = 0
        Dim intHikakuSaki As Integer = 0
        Dim intHikakumotoAsaOru As Integer = 0
        Dim dtSaki As New DataTable
        intRowCnt = prm_intRowCnt
        Try
            ' Same lookup as in fncOvrGetDataTable, using the row's slot minus one. A row with no
            ' earlier data gets blank or default values on the earlier side.
            dtSaki = pro_clsCom.fncGetKojinDt( _
                                        Integer.Parse(prm_dr("施設番号")), _
                                        prm_dr("変更日").ToString, False, True, True, -1, _
                                        Integer.Parse(prm_dr("個人コード")), _
                                             "", _
                                             "", _
                                             0, _
                                             0, _
                                             0, _
                                             0, _
                                             Integer.Parse(prm_dr("時間区分")) - 1, "")

            intColHenkou = c_list_col.henkou_col1
            ' 処理種別 3 is labelled 継続 and 4 is labelled スポット. Any other value leaves the label
            ' blank, unless the admission check below replaces it.
            Select Case Integer.Parse(prm_dr("処理種別"))
                Case 3
                    strItem1 = "継続"
                Case 4
                    strItem1 = "スポット"
                Case Else
                    strItem1 = ""
            End Select

            '入所の場合は「入所」を設定する
            If fncIsNyusyo(Integer.Parse(prm_dr("施設番号")), prm_dr("変更日").ToString, Integer.Parse(prm_dr("個人コード")), Integer.Parse(prm_dr("時間区分"))) Then
                ' An admission record for the same person, date and slot overrides the 処理種別 label.
                strItem1 = "入所"
            End If

            subDataItemSet(intColHenkou, intRowCnt, strItem1)

            intColHenkou = c_list_col.henkou_col2

            intRowStart = intRowCnt
            ' Column 2 holds ID, name and location on rows 0, 1 and 2 of the block.
            strItem1 = prm_dr("個人情報_個人ID").ToString
            subDataItemSet(intColHenkou, intRowStart, strItem1)


            intRowStart = intRowCnt + 1
            strItem1 = prm_dr("氏名").ToString
            subDataItemSet(intColHenkou, intRowStart, strItem1)

            intRowStart = intRowCnt + 2
            strItem1 = String.Format("{0}　{1}", prm_dr("棟名").ToString, prm_dr("部屋名").ToString)
            subDataItemSet(intColHenkou, intRowStart, strItem1)

            ' Columns 3 and 5 hold location on row 0, admission category on row 1, activity level
            ' on row 2 and illness on row 3.
            intRowStart = intRowCnt
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = String.Format("{0}　{1}", dtSaki.Rows(0)("棟名").ToString, dtSaki.Rows(0)("部屋名").ToString)
            End If
            strItem3 = String.Format("{0}　{1}", prm_dr("棟名").ToString, prm_dr("部屋名").ToString)
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If

            intColHenkou = c_list_col.henkou_col3
            subDataItemSet(intColHenkou, intRowStart, strItem2)

            intColHenkou = c_list_col.henkou_col4
            subDataItemSet(intColHenkou, intRowStart, strItem3)

            intRowStart = intRowCnt + 1
            If dtSaki.Rows.Count = 0 Then
            Else
                strItem2 = dtSaki.Rows(0)("入所区分名").ToString
            End If
            strItem3 = prm_dr("入所者区分名").ToString
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If

            intColHenkou = c_list_col.henkou_col3
            subDataItemSet(intColHenkou, intRowStart, strItem2)

            intColHenkou = c_list_col.henkou_col4
            subDataItemSet(intColHenkou, intRowStart, strItem3)


            '身体活動レベル
            intRowStart = intRowCnt + 2

            ' The earlier level is printed as 低い, 普通 or 高い for 1, 2 or 3, and blank otherwise. The
            ' current side uses the row's 身体活動レベル名 text. Both sides are blank when the numbers are
            ' equal.
            If dtSaki.Rows.Count = 0 Then
                intHikakuSaki = 0
            Else
                intHikakuSaki = Integer.Parse(dtSaki.Rows(0)("身体活動レベル"))
            End If
            intHikakumotoAsaOru = Integer.Parse(prm_dr("身体活動レベル"))
            If intHikakuSaki <> intHikakumotoAsaOru Then
                Select Case intHikakuSaki
                    Case 1
                        strItem2 = "低い"
                    Case 2
                        strItem2 = "普通"
                    Case 3
                        strItem2 = "高い"
                    Case Else
                        strItem2 = ""
                End Select
                strItem3 = prm_dr("身体活動レベル名").ToString
            Else
                strItem2 = ""
                strItem3 = ""
            End If

            intColHenkou = c_list_col.henkou_col3
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col4
            subDataItemSet(intColHenkou, intRowStart, strItem3)


            intRowStart = intRowCnt + 3
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = dtSaki.Rows(0)("疾病名").ToString
            End If
            strItem3 = prm_dr("疾病名").ToString
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col3
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col4
            subDataItemSet(intColHenkou, intRowStart, strItem3)

            '禁止食・予定献立に表示しているアレルギーを表示

            intRowStart = intRowCnt
            ' Columns 6 and 8 hold allergies on row 0, meal times on row 2 and meal days on row 3.
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = fncConcatAllergy(dtSaki.Rows(0))
            End If
            strItem3 = fncConcatAllergy(prm_dr)
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If

            intColHenkou = c_list_col.henkou_col5
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col6
            subDataItemSet(intColHenkou, intRowStart, strItem3)

            intRowStart = intRowCnt + 2

            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = fncConcatKyuushokuTime(dtSaki.Rows(0)("給食時間").ToString)
            End If
            strItem3 = fncConcatKyuushokuTime(prm_dr("給食時間").ToString)
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col5
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col6
            subDataItemSet(intColHenkou, intRowStart, strItem3)

            intRowStart = intRowCnt + 3
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = fncConcatKyuushokuYoubi(dtSaki.Rows(0)("給食曜日").ToString)
            End If
            strItem3 = fncConcatKyuushokuYoubi(prm_dr("給食曜日").ToString)
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col5
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col6
            subDataItemSet(intColHenkou, intRowStart, strItem3)


            '食種と処理
            intRowStart = intRowCnt
            ' Columns 9 and 11 hold diet type with processing on row 0, cooking form on row 1 and
            ' menu choice on row 2.
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = String.Format("{0}　{1}", dtSaki.Rows(0)("食種名").ToString, dtSaki.Rows(0)("処理名").ToString)
            End If
            strItem3 = String.Format("{0}　{1}", prm_dr("食種名").ToString, prm_dr("処理名").ToString)
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col7
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col8
            subDataItemSet(intColHenkou, intRowStart, strItem3)


            '調理形状
            intRowStart = intRowCnt + 1
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = dtSaki.Rows(0)("調理形状名").ToString
            End If
            strItem3 = prm_dr("調理形状名").ToString
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col7
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col8
            subDataItemSet(intColHenkou, intRowStart, strItem3)

            '選択メニュー
            intRowStart = intRowCnt + 2
            If dtSaki.Rows.Count = 0 Then
                intHikakuSaki = 0
            Else
                intHikakuSaki = Integer.Parse(dtSaki.Rows(0)("献立枝番"))
            End If
            intHikakumotoAsaOru = Integer.Parse(prm_dr("献立枝番"))
            ' Compared as numbers, then the earlier branch is shown as a label. 0 is 基本ﾒﾆｭｰ and 1
            ' to 4 are 選択１ to 選択４. With no earlier data the earlier number is 0, so it prints
            ' 基本ﾒﾆｭｰ whenever the current branch is not 0.
            If intHikakuSaki <> intHikakumotoAsaOru Then
                Select Case intHikakuSaki
                    Case 0
                        strItem2 = "基本ﾒﾆｭｰ"
                    Case 1
                        strItem2 = "選択１"
                    Case 2
                        strItem2 = "選択２"
                    Case 3
                        strItem2 = "選択３"
                    Case 4
                        strItem2 = "選択４"
                    Case Else
                        strItem2 = ""
                End Select
                strItem3 = prm_dr("選択メニュー").ToString
            Else
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col7
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col8
            subDataItemSet(intColHenkou, intRowStart, strItem3)


            ' Columns 12 and 14 hold breakfast, lunch and dinner on rows 0, 1 and 2, each as
            ' staple／note with a trailing ／ removed.
            intRowStart = intRowCnt
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = String.Format("{0}／{1}", dtSaki.Rows(0)("主食朝").ToString, dtSaki.Rows(0)("特記事項朝").ToString)
            End If
            If strItem2.EndsWith("／") Then
                strItem2 = strItem2.TrimEnd("／")
            End If
            strItem3 = String.Format("{0}／{1}", prm_dr("主食朝").ToString, prm_dr("特記事項朝").ToString)
            If strItem3.EndsWith("／") Then
                strItem3 = strItem3.TrimEnd("／")
            End If
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col9
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col10
            subDataItemSet(intColHenkou, intRowStart, strItem3)


            intRowStart = intRowCnt + 1
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = String.Format("{0}／{1}", dtSaki.Rows(0)("主食昼").ToString, dtSaki.Rows(0)("特記事項昼").ToString)
            End If
            If strItem2.EndsWith("／") Then
                strItem2 = strItem2.TrimEnd("／")
            End If
            strItem3 = String.Format("{0}／{1}", prm_dr("主食昼").ToString, prm_dr("特記事項昼").ToString)
            If strItem3.EndsWith("／") Then
                strItem3 = strItem3.TrimEnd("／")
            End If
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col9
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col10
            subDataItemSet(intColHenkou, intRowStart, strItem3)


            intRowStart = intRowCnt + 2
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = String.Format("{0}／{1}", dtSaki.Rows(0)("主食夕").ToString, dtSaki.Rows(0)("特記事項夕").ToString)
            End If
            If strItem2.EndsWith("／") Then
                strItem2 = strItem2.TrimEnd("／")
            End If
            strItem3 = String.Format("{0}／{1}", prm_dr("主食夕").ToString, prm_dr("特記事項夕").ToString)
            If strItem3.EndsWith("／") Then
                strItem3 = strItem3.TrimEnd("／")
            End If
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If
            intColHenkou = c_list_col.henkou_col9
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col10
            subDataItemSet(intColHenkou, intRowStart, strItem3)

            intRowStart = intRowCnt
            If dtSaki.Rows.Count = 0 Then
                strItem2 = ""
            Else
                strItem2 = fncConcatTokki(dtSaki.Rows(0))
            End If
            strItem3 = fncConcatTokki(prm_dr)
            If strItem2 = strItem3 Then
                strItem2 = ""
                strItem3 = ""
            End If

            ' Columns 15 and 17 hold the joined special notes on row 0 only.
            intColHenkou = c_list_col.henkou_col11
            subDataItemSet(intColHenkou, intRowStart, strItem2)
            intColHenkou = c_list_col.henkou_col12
            subDataItemSet(intColHenkou, intRowStart, strItem3)


            ' A block always uses four rows, whichever items were blank, and subOvrDataSet's copy
            ' of the previous block relies on this.
            intRowCnt = intRowCnt + 4

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            '戻り処理
            prm_intRowCnt = intRowCnt
        End Try

    End Sub

    ''' <summary>
    ''' Joins the non-empty values of アレルギー項目名1 to 6 with commas and drops the final comma. For
    ''' example, values A, empty and B give "A,B". A null value becomes an empty string and is
    ''' skipped. All six columns must exist in the row.
    ''' </summary>
    Public Function fncConcatAllergy(ByVal prm_dr As DataRow) As String
        Dim strResult As String = ""
        Dim strItem As String = ""
        Try
            For inti = 1 To 6
                strItem = prm_dr("アレルギー項目名" & inti.ToString).ToString
                If strItem <> "" Then
                    strResult += String.Format("{0},", strItem)
                End If
            Next

            If strResult.Length > 0 Then
                Return strResult.Substring(0, strResult.Length - 1)
            Else
                Return ""
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Reads a flag string one character per position. Each "1" adds that position's label, in the
    ''' order 朝, 10, 昼, ３, 夕, 軽, 他. For example, "1010100" gives "朝,昼,夕". A string shorter than
    ''' seven characters makes Substring throw, and the exception is wrapped.
    ''' </summary>
    Public Function fncConcatKyuushokuTime(ByVal prm_strKyuusyokuTime As String) As String

        Dim strResult As String = ""
        Dim strItem As String = prm_strKyuusyokuTime

        Try

            For inti = 1 To 7
                If strItem.Substring(inti - 1, 1) = "1" Then
                    Select Case inti
                        Case 1
                            strResult += "朝,"
                        Case 2
                            strResult += "10,"
                        Case 3
                            strResult += "昼,"
                        Case 4
                            strResult += "３,"
                        Case 5
                            strResult += "夕,"
                        Case 6
                            strResult += "軽,"
                        Case 7
                            strResult += "他,"
                    End Select
                End If
            Next


            If strResult.Length > 0 Then
                Return strResult.Substring(0, strResult.Length - 1)
            Else
                Return ""
            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Same flag reading for weekdays, with positions 1 to 7 mapped to 日 through 土. For example,
    ''' "0111110" gives "月,火,水,木,金". A string shorter than seven characters throws.
    ''' </summary>
    Public Function fncConcatKyuushokuYoubi(ByVal prm_strKyuusyokuYoubi As String) As String

        Dim strResult As String = ""
        Dim strItem As String = prm_strKyuusyokuYoubi

        Try

            For inti = 1 To 7
                If strItem.Substring(inti - 1, 1) = "1" Then
                    Select Case inti
                        Case 1
                            strResult += "日,"
                        Case 2
                            strResult += "月,"
                        Case 3
                            strResult += "火,"
                        Case 4
                            strResult += "水,"
                        Case 5
                            strResult += "木,"
                        Case 6
                            strResult += "金,"
                        Case 7
                            strResult += "土,"
                    End Select
                End If
            Next


            If strResult.Length > 0 Then
                Return strResult.Substring(0, strResult.Length - 1)
            Else
                Return ""
            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Joins the non-empty 特記事項1 to 6 values with commas, the same way fncConcatAllergy joins
    ''' allergies.
    ''' </summary>
    Public Function fncConcatTokki(ByVal prm_dr As DataRow) As String
        Dim strResult As String = ""
        Dim strItem As String = ""
        Try
            For inti = 1 To 6
                strItem = prm_dr("特記事項" & inti.ToString).ToString
                If strItem <> "" Then
                    strResult += String.Format("{0},", strItem)
                End If
            Next

            If strResult.Length > 0 Then
                Return strResult.Substring(0, strResult.Length - 1)
            Else
                Return ""
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    ''' <summary>
    ''' Loads time-slot names into pri_TimeKbnNm, indexed by their slot number.
    ''' </summary>
    Private Sub subGetTimeKbn()

        Dim strWhere As String

        Try

            strWhere = "時間区分 > 0"

            ' ReDim with upper bound 7 gives eight elements, 0 to 7, and discards any earlier
            ' names. Index 0 and any slot without a master row stay Nothing.
            ReDim pri_TimeKbnNm(pri_TimeKbnMax)


            Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_timekbn, "", strWhere, "", "", "", clsEnum.e_db_kind.usr)
                For inti = 0 To dt.Rows.Count - 1
                    ' The slot number from the row is used directly as the index, so a master slot
                    ' above 7 throws here.
                    pri_TimeKbnNm(dt.Rows(inti)("時間区分")) = dt.Rows(inti)("時間区分名")
                Next
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Sub

    Private Sub subPageFormat(ByVal prm_RowCnt As Long)

    End Sub
    ''' <summary>
    ''' 入所データ存在チェック
    ''' </summary>
    ''' <param name="prm_intShisetsuNo">施設番号</param>
    ''' <param name="prm_strHenkouDate">変更日</param>
    ''' <param name="prm_intKojinCode">個人コード</param>
    ''' <param name="prm_intTimeKbn">時間区分</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncIsNyusyo(ByVal prm_intShisetsuNo As Integer, ByVal prm_strHenkouDate As String, ByVal prm_intKojinCode As Integer, ByVal prm_intTimeKbn As Integer) As Boolean

        ' Returns True when the same facility, person, date and slot has at least one T_個人履歴
        ' record whose 個人処理区分 is 1. This is the record kind fncOvrGetDataTable leaves out of the
        ' list.
        Dim strSql As String
        Dim dtShisetsu As DataTable

        Try
            strSql = ""

            strSql += "SELECT KR.施設番号 "
            strSql += "FROM   T_個人履歴 KR "
            strSql += "WHERE  KR.施設番号 = {0} "
            strSql += "  AND  KR.個人コード = {1} "
            strSql += "  AND  KR.変更日 = '{2}' "
            strSql += "  AND  KR.時間区分 = {3} "
            strSql += "  AND  KR.個人処理区分 = " & pri_KyusyokuFlg_Ari & " "

            ' The placeholders {0} to {3} take facility, person code, date and slot in that order.
            ' Single quotes in the date are doubled so it stays inside the quoted literal.
            strSql = String.Format(strSql, prm_intShisetsuNo, prm_intKojinCode, Replace(prm_strHenkouDate, "'", "''"), prm_intTimeKbn)

            'データ取得
            dtShisetsu = pro_clsDb.fncGetQueryData(strSql)

            ' The Using block disposes the query table after its row count is read.
            Using dtShisetsu
                If dtShisetsu.Rows.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            End Using

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                           System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex2 As Exception
            Throw New clsShard.ThrowException(ex2.Message, ex2, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                     System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

End Class
