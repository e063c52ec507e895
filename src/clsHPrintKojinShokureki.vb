' Prints a history sheet for each person through clsBasePrint. subSetCondition stores the
' facility, period, building, room, person codes and print kind in pro_srtCdtn, and the overrides
' read them later. fncOvrGetDataTable turns these conditions into a WHERE clause and a period
' fragment for the p_Print117 data query, and subOvrHeadItemSet fills in the title, period,
' facility and print date. subOvrDataSet walks the returned rows grouped by facility and person,
' keeping one header record and one detail record per row. For each person it calls subPageFormat,
' subOutputDataHead, subOutputData and subOutputDataFoot in that order. Every detail record fills
' a three-row block starting at row 13, twelve blocks to a page.
Imports AdvanceSoftware.VBReport7

''' <summary>
''' All print conditions live in pro_srtCdtn, so subSetCondition must run before the data query and
''' before any step that reads the period or the print kind.
''' </summary>
Public Class clsHPrintKojinShokureki
    Inherits clsBasePrint

#Region "構造体"

    ''' <summary>
    ''' 項目位置構造体
    ''' </summary>
    ''' <remarks></remarks>
    Protected pro_clsHPrintFunc As clsHPrintFunc

    ''' <summary>
    ''' 抽出条件構造体
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtCdtn
        ''' <summary>施設番号・施設名称</summary>
        Public srtShisetsu As CdtnSub_No
        ''' <summary>開始日付・終了日付</summary>
        Public srtDate As CdtnSub_RangeDt
        ''' <summary>棟</summary>
        Public strTou As String
        ''' <summary>部屋</summary>
        Public strRoom As String
        ''' <summary>個人番号</summary>
        Public intKojinCode() As Integer
        ''' <summary>出力方法(印刷・プレビュー)</summary>
        Public printKind As clsEnum.e_print_kind
    End Structure

    ''' <summary>
    ''' 表示内容構造体
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtPrintHead
        ''' <summary>
        ''' Header values are taken once per person, from the first row of that person's group, and
        ''' subOutputDataHead writes them to rows 3, 5 and 7.
        ''' </summary>
        Public strId As String
        Public strSimei As String
        Public strNyusyoDate As String
        Public strSex As String
        Public dblHeight As Double
        Public dblWeight As Double
        Public dblBmi As Double
        Public strTou As String
        Public strRoom As String
        Public strNyusyoKubun As String
        Public strBirthDay As String
        Public strLevel As String
        Public strKeijo As String
        Public strKyusyokuGoto As String
        Public strKyusyokuSun As String
        Public strKyusyokuMon As String
        Public strKyusyokuTue As String
        Public strKyusyokuWeb As String
        Public strKyusyokuThu As String
        Public strKyusyokuFri As String
        Public strKyusyokuSat As String
        Public strKyusyokuTime1 As String
        Public strKyusyokuTime2 As String
        Public strKyusyokuTime3 As String
        Public strKyusyokuTime4 As String
        Public strKyusyokuTime5 As String
        Public strKyusyokuTime6 As String
        Public strKyusyokuTime7 As String
    End Structure

    ''' <summary>
    ''' Holds one detail record per data row. subOutputData prints it as a three-row block and joins
    ''' each numbered field group (seven meal times, six common notes, three meals, six allergies)
    ''' into a single cell.
    ''' </summary>
    Protected Structure srtPrintMeisai
        Public strHenkouDate As String
        Public strTimeKubun As String
        Public strShori As String
        Public strNyushoKubun As String
        Public strShokushu As String
        Public strTou As String
        Public strRoom As String
        Public strSyoriKubun As String
        Public strKyushokuJikan1 As String
        Public strKyushokuJikan2 As String
        Public strKyushokuJikan3 As String
        Public strKyushokuJikan4 As String
        Public strKyushokuJikan5 As String
        Public strKyushokuJikan6 As String
        Public strKyushokuJikan7 As String
        Public strKyotuTokki1 As String
        Public strKyotuTokki2 As String
        Public strKyotuTokki3 As String
        Public strKyotuTokki4 As String
        Public strKyotuTokki5 As String
        Public strKyotuTokki6 As String
        Public strSyuJikan1 As String
        Public strSyuJikan2 As String
        Public strSyuJikan3 As String
        Public strJikanTokki1 As String
        Public strJikanTokki2 As String
        Public strJikanTokki3 As String
        Public strAllergie1 As String
        Public strAllergie2 As String
        Public strAllergie3 As String
        Public strAllergie4 As String
        Public strAllergie5 As String
        Public strAllergie6 As String

    End Structure

#End Region

#Region "列挙体"

    ''' <summary>
    ''' 日付フォーマット区分
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum pro_DateFormat
        ''' <summary>献立期間フォーマット 0000年0月00日～0000年0月00日</summary>
        kikan
        ''' <summary>献立日付フォーマット 0/00(N)</summary>
        kondateDate
    End Enum

    ''' <summary>
    ''' Columns for the page-header cells: title and stamp box go on row 1, and period, facility
    ''' name and print date go on row 3.
    ''' </summary>
    Private Enum c_header_col

        ' ヘッダー部
        title = 9       'タイトル
        kondate_kikan = 1   '献立期間
        shisetsu = 17   '施設名
        print_date = 20     '印刷日時

        ''' <summary>
        ''' ouin is the stamp box column, and ouin_offx is passed with it as the third argument of
        ''' subHeadItemSetOuin_S.
        ''' </summary>
        ouin = 17       '押印欄
        ouin_offx = 26  '押印欄
    End Enum

    ''' <summary>
    ''' Each record takes 3 rows starting at row 13, so 12 records fill 36 rows and end at row 13 +
    ''' 36 - 1 = 48, the row_max value.
    ''' </summary>
    Private Enum c_list
        row_start_header = 1    'ヘッダー開始行
        col_start_header_m = 1  'ヘッダー開始列

        row_start_item = 13     'データの開始行
        row_max = 48            '1ページの最大行数
        ''' <summary>
        ''' Column 22 is the right edge used both for the template copy in subPageFormat and for the
        ''' subNewPageLine call in subOutputDataFoot.
        ''' </summary>
        col_max = 22
        ''' <summary>
        ''' 36 is 12 records times 3 rows; subOutputDataFoot passes it to subNewPageLine.
        ''' </summary>
        row_item_row_max = 36   '1レコードの行数
        row_item_cnt_max = 12   '1ページの最大レコード数
    End Enum

    ''' <summary>
    ''' Several names share one number because their items sit on different rows of the same column.
    ''' For example, nyusyobi is on row 3 and sex on row 5 of column 9, and kyoututokki, timetokki
    ''' and ari are on the first, second and third rows of a record block in column 8.
    ''' </summary>
    Private Enum c_list_col

        nyusyobi = 9 '入所日
        ''' <summary>
        ''' id, simei, sex, heights, weights, bmi, touno and heyano are all written on row 5;
        ''' nyusyokbn, birth, sintai, keijou and youbi on row 7.
        ''' </summary>
        id = 2
        simei = 6
        sex = 9
        heights = 10
        weights = 12
        bmi = 15
        touno = 17
        heyano = 20 '部屋
        nyusyokbn = 3
        birth = 6
        sintai = 11
        keijou = 17
        youbi = 20

        '献立期間
        kondate_date = 1
        ''' <summary>
        ''' syori, nyusyo and syokusyu match the literal columns 3, 4 and 5 that subOutputData uses
        ''' for the processing, resident-class and meal-type cells.
        ''' </summary>
        syori = 3
        nyusyo = 4 '入所区分
        syokusyu = 5
        tou = 5
        heya = 5

        ' 献立期間
        kyusyokutime = 7  '給食時間
        kyoututokki = 8   '共通特記事項
        timetokki = 8   '特記事項
        ari = 8
    End Enum

#End Region

    ''' <summary>
    ''' intKojinCode must be an array, though it may be empty, because fncOvrGetDataTable reads its
    ''' Length. The period strings are used as yyyyMMdd text by the header, the query and the
    ''' &lt;事前情報&gt; test.
    ''' </summary>
    Protected pro_srtCdtn As srtCdtn
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        ' The helper is created after MyBase.New returns and receives this instance.
        pro_clsHPrintFunc = New clsHPrintFunc(Me)

    End Sub

    ''' <summary>
    ''' 抽出条件を設定する
    ''' </summary>
    ''' <param name="prm_intShisetsuNo"></param>
    ''' <param name="prm_strShisetsuNm"></param>
    ''' <param name="prm_strDateS"></param>
    ''' <param name="prm_strDateE"></param>
    ''' <param name="prm_intTouNo"></param>
    ''' <param name="prm_intRoomNo"></param>
    ''' <param name="prm_kojin_code"></param>
    ''' <remarks></remarks>
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer _
                           , ByVal prm_strShisetsuNm As String _
                           , ByVal prm_strDateS As String _
                           , ByVal prm_strDateE As String _
                           , ByVal prm_intTouNo As Integer _
                           , ByVal prm_intRoomNo As Integer _
                           , ByVal prm_kojin_code() As Integer _
                           , ByVal prm_printkind As clsEnum.e_print_kind)


        ' Values are only copied here, with no checks. A Nothing person array fails later in the
        ' query, and a date that is not yyyyMMdd text fails in fncConvDateFormat.
        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm
        pro_srtCdtn.srtDate.strS = prm_strDateS
        pro_srtCdtn.srtDate.strE = prm_strDateE
        ' The building and room numbers arrive as Integer and are stored as their decimal text by
        ' implicit conversion, e.g. 3 becomes "3".
        pro_srtCdtn.strTou = prm_intTouNo
        pro_srtCdtn.strRoom = prm_intRoomNo
        ' Arrays are reference types, so the caller's array itself is stored; changing its
        ' contents before printing changes the selection.
        pro_srtCdtn.intKojinCode = prm_kojin_code
        pro_srtCdtn.printKind = prm_printkind

    End Sub

    '初期処理(共通項目設定前)
    Protected Overrides Function fncOvrInitBefore() As Boolean

        ' Sets the first data row to 13, the top of the first record block. subOutputData reads
        ' its starting row back through fncGetRowStart.
        Try

            'ページ最終行の設定
            subSetRowStart(c_list.row_start_item)
            Return True

        Catch ex As clsShard.ThrowException
            ' Every method here uses the same two handlers. A clsShard.ThrowException gets this
            ' class and method added to its route by subAddKeiro and is rethrown unchanged. Any
            ' other exception is wrapped in a new ThrowException that carries the message, the
            ' original exception and the same class and method names.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    '帳票データの取得
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        ' Builds two inputs for fncGetTblData with data kind p_Print117. The first is a WHERE
        ' clause on M_個人情報 for the facility number and the person codes. The second is a period
        ' fragment: " BETWEEN 'start' AND 'end' " and the start date alone, separated by a tab.
        ' Single quotes in the dates are doubled before they are embedded.
        Try
            'データ取得用変数 ----------------------------------------------------------
            'データ種別
            Dim eDataKind As New clsEnum.e_data_kind
            'データを取得するためのWHERE条件
            Dim strWhere As String
            Dim strTargetSQL As String
            Dim strKojinCode As String
            Dim intCnt As Integer

            eDataKind = clsEnum.e_data_kind.p_Print117

            '対象SQL
            strTargetSQL = "M_個人情報"

            ' The facility test always comes first, so the person test that follows can start with
            ' AND.
            strWhere = "" '条件
            strKojinCode = ""

            '施設選択
            strWhere &= String.Format(" {0}.施設番号 = {1} ", strTargetSQL, pro_srtCdtn.srtShisetsu.intNo)

            '個人選択
            If pro_srtCdtn.intKojinCode.Length <> 0 Then
                ' Each code is quoted and followed by a comma and a space. For example, codes 5
                ' and 12 give " '5',  '12', ".
                For intCnt = 0 To pro_srtCdtn.intKojinCode.Length - 1

                    strKojinCode &= String.Format(" '{0}', " _
                                                  , pro_srtCdtn.intKojinCode(intCnt).ToString)

                Next

            Else
                '個人選択がない場合は、IN句に空の値を設定する
                strKojinCode &= String.Format(" '{0}', ", "")

            End If

            'Magicな文字をカット
            strKojinCode = pro_clsCom.fncStrCut(strKojinCode, pro_clsCom.fncGetLenB(strKojinCode) - 2)

            ' Cutting the last two characters, the trailing comma and space, turns the example
            ' into IN( '5',  '12'). With no codes selected, the list becomes IN( ''), so the
            ' clause is never empty. Facility number and codes come from Integer values, so they
            ' cannot contain quote characters.
            strWhere &= String.Format(" AND {0}.個人コード IN({1}) ", strTargetSQL, strKojinCode)

            '履歴抽出用条件
            Dim strJoin As String = ""
            '献立変更日付
            strJoin = String.Format(" BETWEEN '{0}' AND '{1}' ", Replace(pro_srtCdtn.srtDate.strS, "'", "''"), Replace(pro_srtCdtn.srtDate.strE, "'", "''")) _
                    & vbTab & String.Format(" '{0}' ", Replace(pro_srtCdtn.srtDate.strS, "'", "''"))

            'SQL設定済みテーブルを利用して、データを取得する
            Return pro_clsDb.fncGetTblData(eDataKind, _
                                                            "", strWhere, "", strJoin)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Writes the fixed page header: title and stamp box on row 1, then period, facility name and
    ''' print date two rows lower, on row 3.
    ''' </summary>
    Protected Overrides Sub subOvrHeadItemSet()

        Try

            Dim intRowDisp As Integer = 0

            intRowDisp = 1

            Call subHeadItemSetTitle(c_header_col.title, intRowDisp)

            Call subHeadItemSetOuin_S(c_header_col.ouin, intRowDisp, c_header_col.ouin_offx)

            '献立期間
            intRowDisp += 2

            Call subHeadItemSetItem(c_header_col.kondate_kikan, intRowDisp, fncConvDateFormat(pro_DateFormat.kikan, pro_srtCdtn.srtDate.strS, pro_srtCdtn.srtDate.strE), False)

            '施設名
            Call subHeadItemSetItem(c_header_col.shisetsu, intRowDisp, pro_srtCdtn.srtShisetsu.strNm, False)

            ' The print date shares row 3 with the period and the facility name, at column 20.
            Call subHeadItemSetPrintDate(c_header_col.print_date, intRowDisp)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' 日付フォーマットを設定する
    ''' </summary>
    ''' <param name="prm_FormatKbn">処理区分</param>
    ''' <param name="prm_Date1">日付1</param>
    ''' <param name="prm_Date2">日付2</param>
    ''' <returns>編集された日付</returns>
    ''' <remarks></remarks>
    Protected Function fncConvDateFormat(ByVal prm_FormatKbn As pro_DateFormat _
                                            , ByVal prm_Date1 As String _
                                            , Optional ByVal prm_Date2 As String = "") As String

        Try
            Dim strRet As String = ""

            ' Both formats expect yyyyMMdd text. Characters 4-5 are the month and 6-7 the day,
            ' parsed to Integer so that leading zeros drop, e.g. month "04" prints as 4. Shorter
            ' or non-numeric input makes Substring or Integer.Parse throw, and the handlers wrap
            ' that exception.
            Select Case prm_FormatKbn
                ' Only prm_Date1 is read. Substring(6) takes everything after the month, and the
                ' weekday name from fncGetYoubiName follows the day with no separator.
                Case pro_DateFormat.kondateDate
                    '献立日付フォーマット 0/00(N)
                    strRet = String.Format("{0}/{1}{2}", Integer.Parse(prm_Date1.Substring(4, 2)),
                                                Integer.Parse(prm_Date1.Substring(6)),
                                                pro_clsDate.fncGetYoubiName(prm_Date1, clsEnum.e_week_fmt.kakko))
                ' Both dates are read, so prm_Date2 must be supplied; with its default of an empty
                ' string, Substring(0, 4) throws.
                Case pro_DateFormat.kikan
                    '献立期間フォーマット 0000年0月00日～0000年0月00日
                    strRet = String.Format("{0}年 {1}月 {2}日 ～　{3}年 {4}月 {5}日",
                                            prm_Date1.Substring(0, 4),
                                            Integer.Parse(prm_Date1.Substring(4, 2)),
                                            Integer.Parse(prm_Date1.Substring(6, 2)),
                                            prm_Date2.Substring(0, 4),
                                            Integer.Parse(prm_Date2.Substring(4, 2)),
                                            Integer.Parse(prm_Date2.Substring(6, 2)))

            End Select

            ' An empty result comes back only when prm_FormatKbn matches neither case.
            Return strRet

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Copies the three-row record template (rows 13 to 15, columns 1 to 22) below itself once for
    ''' every record after the first, so prm_RowCnt records get prm_RowCnt blocks. For example, 4
    ''' records paste copies at rows 16, 19 and 22; a count of 0 or 1 copies nothing.
    ''' </summary>
    Protected Sub subPageFormat(ByVal prm_RowCnt As Integer)

        Try

            Dim intRowCnt As Integer

            Dim lngRowStartItem As Long
            Dim lngIdx As Long
            intRowCnt = prm_RowCnt

            '欄外(上部)のコピー(1ページ目はコピーせず)
            lngRowStartItem = c_list.row_start_item + 3
            If intRowCnt >= 2 Then

                For lngIdx = 2 To intRowCnt

                    ' The source is always the original template block; only the destination row
                    ' moves.
                    subDataCopyPaste(1, c_list.row_start_item + 0, c_list.col_max, c_list.row_start_item + 2,
                                     1, lngRowStartItem, True)

                    ' Steps by 3, the height of one record block.
                    lngRowStartItem = lngRowStartItem + 3

                Next

            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Rows must be ordered so that all rows of one facility and person are adjacent. A change of
    ''' person is detected only by comparing with the previous row, so a person whose rows were
    ''' split apart would get separate pages.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Dim intRowDisp As Integer = 0

        ' -1 means no person is in progress, either at the start or just after a person's page was
        ' written.
        Dim intShisetsuNoOld As Integer = -1
        Dim intKojinCodeOld As Integer = -1

        Dim srtHead As New srtPrintHead
        Dim srtMeisai As New srtPrintMeisai
        ' Detail records of the current person; the list is cleared after each person's page is
        ' written.
        Dim arrPrintInfo As New ArrayList

        Dim strNyusyoJyoukyouOld As String = ""

        Try

            intRowDisp = 0

            For intLoopCnt As Integer = 0 To prm_dt.Rows.Count - 1

                Dim dr As DataRow = prm_dt.Rows(intLoopCnt)

                ' 施設番号 and 個人コード must hold integer text; CStr followed by Integer.Parse throws on
                ' anything else, including DBNull.
                Dim intShisetsuNoNew As Integer = Integer.Parse(CStr(dr.Item("施設番号")))
                Dim intKojinCodeNew As Integer = Integer.Parse(CStr(dr.Item("個人コード")))

                ' Either a new facility or a new person code starts a new group; Or evaluates both
                ' tests.
                If intShisetsuNoNew <> intShisetsuNoOld _
                Or intKojinCodeNew <> intKojinCodeOld Then

                    '前回印刷対象と、異なる人が来たらブレーク
                    If intShisetsuNoOld <> -1 Then
                        '明細部(下部)罫線の描写
                        subPageFormat(intRowDisp)

                        '出力処理
                        subOutputDataHead(srtHead)
                        ' The previous person's page is finished in the same order used after the
                        ' loop: template copies, then header, detail records and the footer row.
                        subOutputData(arrPrintInfo)
                        Call subOutputDataFoot(intRowDisp)

                        ' The break only happens when the next person's first row arrives, so each
                        ' person starts on a new Sheet1 page.
                        subNewPage("Sheet1") '改ページ処理

                        ' Resetting both keys to -1 makes the header block below take the current
                        ' row as the new person's header.
                        intShisetsuNoOld = -1
                        intKojinCodeOld = -1

                        intRowDisp = 0

                        ' arrPrintInfo holds boxed copies of the structures, so Clear discards the
                        ' previous person's records.
                        arrPrintInfo.Clear()
                    End If

                End If

                'ヘッダーデータをとっておく
                If intKojinCodeOld = -1 Then

                    '初期化
                    srtHead = New srtPrintHead

                    ' Header fields come only from the person's first row; later rows of the same
                    ' person contribute only detail records. The header reads building, room and
                    ' class from the columns ending in 0, while the detail reads the columns of
                    ' the same name without the 0.
                    srtHead.strId = dr.Item("個人ID").ToString
                    srtHead.strSimei = dr.Item("氏名").ToString
                    srtHead.strNyusyoDate = dr.Item("入所日").ToString
                    srtHead.strSex = dr.Item("性別名").ToString
                    ' Height and weight go through Double.Parse, so these columns must hold
                    ' numeric text. A value of 0 is printed blank by subOutputDataHead.
                    srtHead.dblHeight = Double.Parse(dr.Item("測定身長"))
                    srtHead.dblWeight = Double.Parse(dr.Item("測定体重"))
                    srtHead.strTou = dr.Item("棟名0").ToString
                    srtHead.strRoom = dr.Item("部屋名0").ToString
                    srtHead.strNyusyoKubun = dr.Item("入所者区分名0").ToString
                    srtHead.strBirthDay = dr.Item("生年月日").ToString
                    srtHead.strLevel = dr.Item("身体活動レベル").ToString
                    srtHead.strKeijo = dr.Item("調理形状名").ToString
                    srtHead.strKyusyokuGoto = dr.Item("給食時間毎").ToString
                    srtHead.strKyusyokuSun = dr.Item("給食時間日").ToString
                    srtHead.strKyusyokuMon = dr.Item("給食時間月").ToString
                    srtHead.strKyusyokuTue = dr.Item("給食時間火").ToString
                    srtHead.strKyusyokuWeb = dr.Item("給食時間水").ToString
                    srtHead.strKyusyokuThu = dr.Item("給食時間木").ToString
                    srtHead.strKyusyokuFri = dr.Item("給食時間金").ToString
                    srtHead.strKyusyokuSat = dr.Item("給食時間土").ToString
                    srtHead.strKyusyokuTime1 = dr.Item("給食時間朝").ToString
                    srtHead.strKyusyokuTime2 = dr.Item("給食時間10").ToString
                    srtHead.strKyusyokuTime3 = dr.Item("給食時間昼").ToString
                    srtHead.strKyusyokuTime4 = dr.Item("給食時間３").ToString
                    srtHead.strKyusyokuTime5 = dr.Item("給食時間夕").ToString
                    srtHead.strKyusyokuTime6 = dr.Item("給食時間軽").ToString
                    srtHead.strKyusyokuTime7 = dr.Item("給食時間そ").ToString

                End If

                '明細
                '初期化
                srtMeisai = New srtPrintMeisai

                ' An empty 変更日 later makes subOutputData treat this record as having no history.
                srtMeisai.strHenkouDate = dr.Item("変更日").ToString
                srtMeisai.strTimeKubun = dr.Item("時間区分略称").ToString '時間
                srtMeisai.strShori = dr.Item("処理名").ToString
                srtMeisai.strNyushoKubun = dr.Item("入所者区分名").ToString
                srtMeisai.strShokushu = dr.Item("食種名").ToString
                srtMeisai.strTou = dr.Item("棟名").ToString
                srtMeisai.strRoom = dr.Item("部屋名").ToString
                ' strSyoriKubun is assigned only in this branch, so non-spot records leave the
                ' processing-label cell empty. For spot records, the second to seventh meal-time
                ' slots are blanked.
                If dr.Item("処理種別").ToString = "4" Then
                    'スポット対応
                    '献立枝番名を[ｽﾎﾟｯﾄ]のあとに表示する
                    srtMeisai.strSyoriKubun = "[ｽﾎﾟｯﾄ]"

                    ' Only individual processing class "20" fills the first slot; any other class
                    ' leaves all seven slots blank.
                    If dr.Item("個人処理区分").ToString = "20" Then
                        '№117 スポット献立を追加した場合、
                        '個人処理内容は「20」で内容には(0:選択０,)のような設定をいれる
                        srtMeisai.strKyushokuJikan1 = dr.Item("献立枝番名").ToString()
                    Else
                        srtMeisai.strKyushokuJikan1 = ""
                    End If

                    srtMeisai.strKyushokuJikan2 = ""
                    srtMeisai.strKyushokuJikan3 = ""
                    srtMeisai.strKyushokuJikan4 = ""
                    srtMeisai.strKyushokuJikan5 = ""
                    srtMeisai.strKyushokuJikan6 = ""
                    srtMeisai.strKyushokuJikan7 = ""
                Else
                    '給食時間(スポット以外)
                    srtMeisai.strKyushokuJikan1 = dr.Item("給食時間朝").ToString
                    ' Non-spot rows take the seven meal-time columns from this row. These are the
                    ' same column names the header read from the person's first row.
                    srtMeisai.strKyushokuJikan2 = dr.Item("給食時間10").ToString
                    srtMeisai.strKyushokuJikan3 = dr.Item("給食時間昼").ToString
                    srtMeisai.strKyushokuJikan4 = dr.Item("給食時間３").ToString
                    srtMeisai.strKyushokuJikan5 = dr.Item("給食時間夕").ToString
                    srtMeisai.strKyushokuJikan6 = dr.Item("給食時間軽").ToString
                    srtMeisai.strKyushokuJikan7 = dr.Item("給食時間そ").ToString
                End If

                '特記事項
                srtMeisai.strKyotuTokki1 = dr.Item("特記事項1").ToString
                srtMeisai.strKyotuTokki2 = dr.Item("特記事項2").ToString
                srtMeisai.strKyotuTokki3 = dr.Item("特記事項3").ToString
                srtMeisai.strKyotuTokki4 = dr.Item("特記事項4").ToString
                srtMeisai.strKyotuTokki5 = dr.Item("特記事項5").ToString
                srtMeisai.strKyotuTokki6 = dr.Item("特記事項6").ToString

                ' Staples for morning, noon and evening. subOutputData prints a meal's note only
                ' when that meal's staple is non-empty.
                srtMeisai.strSyuJikan1 = dr.Item("主食朝").ToString
                srtMeisai.strSyuJikan2 = dr.Item("主食昼").ToString
                srtMeisai.strSyuJikan3 = dr.Item("主食夕").ToString

                srtMeisai.strJikanTokki1 = dr.Item("特記事項朝").ToString
                srtMeisai.strJikanTokki2 = dr.Item("特記事項昼").ToString
                srtMeisai.strJikanTokki3 = dr.Item("特記事項夕").ToString

                'アレルギー
                srtMeisai.strAllergie1 = dr.Item("アレルギー項目名1").ToString
                srtMeisai.strAllergie2 = dr.Item("アレルギー項目名2").ToString
                srtMeisai.strAllergie3 = dr.Item("アレルギー項目名3").ToString
                srtMeisai.strAllergie4 = dr.Item("アレルギー項目名4").ToString
                srtMeisai.strAllergie5 = dr.Item("アレルギー項目名5").ToString
                srtMeisai.strAllergie6 = dr.Item("アレルギー項目名6").ToString

                ' Add boxes a copy of the structure, so reassigning srtMeisai on the next row
                ' leaves the stored record unchanged.
                arrPrintInfo.Add(srtMeisai)

                ' Counts records, not sheet rows, for the current person. subPageFormat and
                ' subOutputDataFoot multiply it by the 3-row block height.
                intRowDisp = intRowDisp + 1

                intShisetsuNoOld = intShisetsuNoNew
                intKojinCodeOld = intKojinCodeNew

                'プログレスバー更新
                If Not fncPrgrsBarCountUp() Then
                    ' When the progress bar reports False, the method returns at once and the
                    ' person being collected is not written.
                    Exit Sub
                End If

            Next

            '明細部(下部)罫線の描写
            subPageFormat(intRowDisp)

            'データプレビュー
            subOutputDataHead(srtHead)
            ' The last person is written after the loop without a following subNewPage call.
            subOutputData(arrPrintInfo)
            Call subOutputDataFoot(intRowDisp)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the person header into fixed cells. Row 3 holds the admission date. Row 5 holds ID,
    ''' name, sex, height, weight, BMI, building and room. Row 7 holds class, birth date, activity
    ''' level, cooking form and meal days.
    ''' </summary>
    Protected Sub subOutputDataHead(ByVal prm_srtPrintHead As srtPrintHead)

        Dim strWk As String = ""
        Dim intColDisp As Integer = 0
        Dim intRowDisp As Integer = 0

        ' The Double values are converted implicitly to Decimal before formatting.
        Dim decWk As Decimal

        Try

            intRowDisp = 1

            '入所日
            intColDisp = c_list_col.nyusyobi
            ' An empty admission date prints a blank cell instead of being passed to fncGetYmdJp.
            If prm_srtPrintHead.strNyusyoDate.ToString() <> "" Then
                strWk = pro_clsDate.fncGetYmdJp(prm_srtPrintHead.strNyusyoDate)
            Else
                strWk = ""
            End If
            Call subDataItemSet(intColDisp, intRowDisp + 2, strWk)


            intColDisp = c_list_col.id
            strWk = prm_srtPrintHead.strId
            Call subDataItemSet(intColDisp, intRowDisp + 4, strWk)

            '氏名
            intColDisp = c_list_col.simei
            strWk = prm_srtPrintHead.strSimei
            Call subDataItemSet(intColDisp, intRowDisp + 4, strWk)

            '性別
            intColDisp = c_list_col.sex
            strWk = prm_srtPrintHead.strSex
            Call subDataItemSet(intColDisp, intRowDisp + 4, strWk)

            '身長
            intColDisp = c_list_col.heights
            ' Zero leaves the cell blank; any other value shows one decimal place, e.g. 160 prints
            ' as 160.0.
            decWk = prm_srtPrintHead.dblHeight
            If decWk <> 0 Then
                strWk = Format(decWk, "#0.0")
            Else
                strWk = ""
            End If
            If decWk <> 0 Then
                strWk = Format(decWk, "#0.0")
            Else
                strWk = ""
            End If
            Call subDataItemSet(intColDisp, intRowDisp + 4, strWk)

            '体重
            intColDisp = c_list_col.weights
            decWk = prm_srtPrintHead.dblWeight
            If decWk <> 0 Then
                strWk = Format(decWk, "#0.0")
            Else
                strWk = ""
            End If
            Call subDataItemSet(intColDisp, intRowDisp + 4, strWk)

            'BMI
            intColDisp = c_list_col.bmi
            ' BMI is recalculated by fncGetBMI from the header height and weight; a result of 0
            ' prints blank.
            decWk = pro_clsCom.fncGetBMI(prm_srtPrintHead.dblHeight, prm_srtPrintHead.dblWeight)
            If decWk <> 0 Then
                strWk = Format(decWk, "#0.0")
            Else
                strWk = ""
            End If
            Call subDataItemSet(intColDisp, intRowDisp + 4, strWk)

            '棟
            intColDisp = c_list_col.touno
            strWk = prm_srtPrintHead.strTou
            Call subDataItemSet(intColDisp, intRowDisp + 4, strWk)

            '部屋
            intColDisp = c_list_col.heyano
            strWk = prm_srtPrintHead.strRoom
            Call subDataItemSet(intColDisp, intRowDisp + 4, strWk)

            '入所区分
            intColDisp = c_list_col.nyusyokbn
            strWk = prm_srtPrintHead.strNyusyoKubun
            Call subDataItemSet(intColDisp, intRowDisp + 6, strWk)

            '生年月日
            intColDisp = c_list_col.birth
            ' Prints the fncGetWareki text, then 生 and the age in parentheses, e.g. "…生(85歳)". The
            ' age is counted by fncGetAge up to today's date, so the same data prints a higher age
            ' on a later birthday.
            If prm_srtPrintHead.strBirthDay.ToString() <> "" Then
                strWk = String.Format("{0}生({1})", pro_clsDate.fncGetWareki(prm_srtPrintHead.strBirthDay), pro_clsCom.fncGetAge(pro_clsDate.fncSetYmdSlash(prm_srtPrintHead.strBirthDay), Date.Today) & "歳")
            Else
                strWk = ""
            End If
            Call subDataItemSet(intColDisp, intRowDisp + 6, strWk)

            '身体活動レベル
            intColDisp = c_list_col.sintai
            strWk = prm_srtPrintHead.strLevel
            Call subDataItemSet(intColDisp, intRowDisp + 6, strWk)

            '調理形状
            intColDisp = c_list_col.keijou
            strWk = prm_srtPrintHead.strKeijo
            Call subDataItemSet(intColDisp, intRowDisp + 6, strWk)

            '給食時間
            intColDisp = c_list_col.youbi
            ' When 給食時間毎 is empty, the Sunday-to-Saturday values are joined with no separator and
            ' empty ones are skipped. Otherwise only the 毎 value is printed and the weekday values
            ' are ignored.
            If prm_srtPrintHead.strKyusyokuGoto = "" Then
                strWk = IIf(prm_srtPrintHead.strKyusyokuSun <> "", String.Format("{0}", prm_srtPrintHead.strKyusyokuSun), "") _
                    & IIf(prm_srtPrintHead.strKyusyokuMon <> "", String.Format("{0}", prm_srtPrintHead.strKyusyokuMon), "") _
                    & IIf(prm_srtPrintHead.strKyusyokuTue <> "", String.Format("{0}", prm_srtPrintHead.strKyusyokuTue), "") _
                    & IIf(prm_srtPrintHead.strKyusyokuWeb <> "", String.Format("{0}", prm_srtPrintHead.strKyusyokuWeb), "") _
                    & IIf(prm_srtPrintHead.strKyusyokuThu <> "", String.Format("{0}", prm_srtPrintHead.strKyusyokuThu), "") _
                    & IIf(prm_srtPrintHead.strKyusyokuFri <> "", String.Format("{0}", prm_srtPrintHead.strKyusyokuFri), "") _
                    & IIf(prm_srtPrintHead.strKyusyokuSat <> "", String.Format("{0}", prm_srtPrintHead.strKyusyokuSat), "")
            Else
                strWk = prm_srtPrintHead.strKyusyokuGoto
            End If

            Call subDataItemSet(intColDisp, intRowDisp + 6, strWk)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Writes each detail record as a block starting at fncGetRowStart(). Row +0 holds the flag,
    ''' processing name, class, meal type, content and common notes. Row +1 holds the date and time,
    ''' processing label, building and per-meal notes. Row +2 holds the room and allergies.
    ''' </summary>
    Protected Sub subOutputData(ByVal prm_arrPrintInfo As ArrayList)

        Dim strWk As String = ""
        Dim intColDisp As Integer = 0
        Dim intRowStart As Integer = 0
        Dim intRowMeisaiCnt As Integer = 0

        Try

            intRowStart = fncGetRowStart()

            intRowMeisaiCnt = prm_arrPrintInfo.Count

            ' Records are read by the 0-based index intListCnt - 1 and converted back to
            ' srtPrintMeisai from the ArrayList.
            For intListCnt As Integer = 1 To intRowMeisaiCnt Step 1

                '明細セット
                Dim prmMeisai As srtPrintMeisai = prm_arrPrintInfo(intListCnt - 1)

                ' A record without a change date writes ※履歴無し and does not advance intRowStart, so
                ' the next record is written on the same row.
                If prmMeisai.strHenkouDate = "" Then

                    '履歴無し
                    intColDisp = 1
                    strWk = "※履歴無し"
                    Call subDataItemSet(intColDisp, intRowStart, strWk)

                Else

                    '日付
                    intColDisp = 1
                    ' Comparing strings works as a date comparison here because both sides are
                    ' yyyyMMdd text of equal length. Changes dated before the period start are
                    ' flagged <事前情報>.
                    If prmMeisai.strHenkouDate < pro_srtCdtn.srtDate.strS Then
                        strWk = "<事前情報>"
                    Else
                        strWk = ""
                    End If
                    Call subDataItemSet(intColDisp, intRowStart, strWk)

                    '時間
                    intColDisp = 1
                    ' The change date is formatted by fncSetYmdSlash and followed by the
                    ' time-class short name, separated by a space.
                    strWk = String.Format("{0} {1}", pro_clsDate.fncSetYmdSlash(prmMeisai.strHenkouDate), prmMeisai.strTimeKubun)
                    Call subDataItemSet(intColDisp, intRowStart + 1, strWk)

                    '処理
                    intColDisp = 3
                    strWk = prmMeisai.strShori
                    Call subDataItemSet(intColDisp, intRowStart, strWk)

                    intColDisp = 3
                    strWk = prmMeisai.strSyoriKubun
                    Call subDataItemSet(intColDisp, intRowStart + 1, strWk)

                    '入所者区分
                    intColDisp = 4
                    ' The resident class is cut to 2 by fncStrCut before printing.
                    strWk = pro_clsCom.fncStrCut(prmMeisai.strNyushoKubun, 2)
                    Call subDataItemSet(intColDisp, intRowStart, strWk)

                    '食種
                    intColDisp = 5
                    strWk = prmMeisai.strShokushu
                    Call subDataItemSet(intColDisp, intRowStart, strWk)

                    '棟
                    intColDisp = 5
                    strWk = prmMeisai.strTou
                    Call subDataItemSet(intColDisp, intRowStart + 1, strWk)

                    '部屋
                    intColDisp = 5
                    strWk = prmMeisai.strRoom
                    Call subDataItemSet(intColDisp, intRowStart + 2, strWk)

                    '内容
                    intColDisp = 7
                    ' Non-empty meal-time slots are joined, each followed by ・. For example, first
                    ' slot A and fifth slot B give "A・B・" before the trailing separator is cut.
                    strWk = IIf(prmMeisai.strKyushokuJikan1 <> "", String.Format("{0}・", prmMeisai.strKyushokuJikan1), "") _
                    & IIf(prmMeisai.strKyushokuJikan2 <> "", String.Format("{0}・", prmMeisai.strKyushokuJikan2), "") _
                    & IIf(prmMeisai.strKyushokuJikan3 <> "", String.Format("{0}・", prmMeisai.strKyushokuJikan3), "") _
                    & IIf(prmMeisai.strKyushokuJikan4 <> "", String.Format("{0}・", prmMeisai.strKyushokuJikan4), "") _
                    & IIf(prmMeisai.strKyushokuJikan5 <> "", String.Format("{0}・", prmMeisai.strKyushokuJikan5), "") _
                    & IIf(prmMeisai.strKyushokuJikan6 <> "", String.Format("{0}・", prmMeisai.strKyushokuJikan6), "") _
                    & IIf(prmMeisai.strKyushokuJikan7 <> "", String.Format("{0}・", prmMeisai.strKyushokuJikan7), "")

                    'Magicな文字をカット
                    strWk = pro_clsCom.fncStrCut(strWk, pro_clsCom.fncGetLenB(strWk) - 2)

                    ' fncGetNewLineText splits the content at 16. Each returned line is written
                    ' one row further down in column 7, starting at the block's first row.
                    Dim strSplit() As String = pro_clsCom.fncGetNewLineText(strWk, 16)

                    For intCnt As Integer = 0 To strSplit.Length - 1
                        strWk = strSplit(intCnt)
                        Call subDataItemSet(intColDisp, intRowStart + intCnt, strWk)
                    Next

                    '行目
                    intColDisp = c_list_col.kyoututokki
                    ' Common notes are joined with full-width commas, and the final separator is
                    ' cut the same way as for the content.
                    strWk = IIf(prmMeisai.strKyotuTokki1 <> "", String.Format("{0}，", prmMeisai.strKyotuTokki1), "") _
                    & IIf(prmMeisai.strKyotuTokki2 <> "", String.Format("{0}，", prmMeisai.strKyotuTokki2), "") _
                    & IIf(prmMeisai.strKyotuTokki3 <> "", String.Format("{0}，", prmMeisai.strKyotuTokki3), "") _
                    & IIf(prmMeisai.strKyotuTokki4 <> "", String.Format("{0}，", prmMeisai.strKyotuTokki4), "") _
                    & IIf(prmMeisai.strKyotuTokki5 <> "", String.Format("{0}，", prmMeisai.strKyotuTokki5), "") _
                    & IIf(prmMeisai.strKyotuTokki6 <> "", String.Format("{0}，", prmMeisai.strKyotuTokki6), "")

                    'Magicな文字をカット
                    strWk = pro_clsCom.fncStrCut(strWk, pro_clsCom.fncGetLenB(strWk) - 2)

                    Call subDataItemSet(intColDisp, intRowStart, strWk)

                    intColDisp = c_list_col.timetokki
                    ' A meal appears only when its staple is set, as 朝：staple／note. A note whose
                    ' staple is empty is not printed, and an empty note still leaves the ／.
                    strWk = IIf(prmMeisai.strSyuJikan1 <> "", String.Format("朝：{0}／{1}，", prmMeisai.strSyuJikan1, prmMeisai.strJikanTokki1), "") _
                    & IIf(prmMeisai.strSyuJikan2 <> "", String.Format("昼：{0}／{1}，", prmMeisai.strSyuJikan2, prmMeisai.strJikanTokki2), "") _
                    & IIf(prmMeisai.strSyuJikan3 <> "", String.Format("夕：{0}／{1}，", prmMeisai.strSyuJikan3, prmMeisai.strJikanTokki3), "")

                    'Magicな文字をカット
                    strWk = pro_clsCom.fncStrCut(strWk, pro_clsCom.fncGetLenB(strWk) - 2)
                    Call subDataItemSet(intColDisp, intRowStart + 1, strWk)


                    intColDisp = c_list_col.ari
                    ' Allergy names are joined the same way and go on the third row of the block,
                    ' under the meal notes.
                    strWk = IIf(prmMeisai.strAllergie1 <> "", String.Format("{0}，", prmMeisai.strAllergie1), "") _
                    & IIf(prmMeisai.strAllergie2 <> "", String.Format("{0}，", prmMeisai.strAllergie2), "") _
                        & IIf(prmMeisai.strAllergie3 <> "", String.Format("{0}，", prmMeisai.strAllergie3), "") _
                        & IIf(prmMeisai.strAllergie4 <> "", String.Format("{0}，", prmMeisai.strAllergie4), "") _
                        & IIf(prmMeisai.strAllergie5 <> "", String.Format("{0}，", prmMeisai.strAllergie5), "") _
                        & IIf(prmMeisai.strAllergie6 <> "", String.Format("{0}，", prmMeisai.strAllergie6), "")

                    'Magicな文字をカット
                    strWk = pro_clsCom.fncStrCut(strWk, pro_clsCom.fncGetLenB(strWk) - 2)
                    Call subDataItemSet(intColDisp, intRowStart + 2, strWk)

                    ' Each record with history advances 3 rows, matching the template block that
                    ' subPageFormat copied.
                    intRowStart = intRowStart + 3

                End If

            Next

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Computes the row just below the person's last record block and writes an empty string there
    ''' in column 1. For 12 or more records, it first calls subNewPageLine with row 12, column 22,
    ''' the 36-row page height and a row count.
    ''' </summary>
    Protected Sub subOutputDataFoot(ByVal prm_MeisaiCnt As Integer)

        Dim intColDisp As Integer = 0
        Dim intRowDisp As Integer = 0
        Dim strWk As String = ""
        Dim blnWk As Boolean = False
        Dim intMeisaiCnt As Integer = 0

        Try

            intMeisaiCnt = prm_MeisaiCnt
            intColDisp = 0
            strWk = ""
            blnWk = False

            ' The parameter copy is overwritten with 13, the first data row; below it becomes 13 +
            ' 3 × records, the row after the last block.
            intMeisaiCnt = 13

            ' Full pages of 12 and leftover records: 15 records give 1 and 3, and 24 give 2 and 0.
            Dim intPageAmari As Integer = prm_MeisaiCnt \ c_list.row_item_cnt_max
            Dim intRecordAmari As Integer = prm_MeisaiCnt Mod c_list.row_item_cnt_max

            Dim intWk As Integer = 0

            If intPageAmari >= 1 Then

                '印刷対象の間が12で割り切れる場合
                If intRecordAmari = 0 Then

                    ' Exactly 12 records pass 0. A larger multiple of 12 passes 12 + ((pages - 1)
                    ' × 12 - 1), which equals records - 1, e.g. 24 gives 23 and 36 gives 35. Any
                    ' count with a remainder passes itself, e.g. 15.
                    If intPageAmari = 1 Then
                        intWk = 0
                    Else
                        intWk = c_list.row_item_cnt_max + ((intPageAmari - 1) * c_list.row_item_cnt_max - 1)
                    End If


                Else

                    intWk = prm_MeisaiCnt

                End If

                ' The last argument is that value times 3 rows: 15 records give 45, 24 give 69,
                ' and exactly 12 give 0. Fewer than 12 records skip this call.
                subNewPageLine(c_list.row_start_item - 1, c_list.col_max, c_list.row_item_row_max, intWk * 3)

            Else

                '１ページに、３２行ない場合

            End If

            intColDisp = 1

            ' For example, 5 records give 13 + 15 = 28.
            intMeisaiCnt = intMeisaiCnt + (prm_MeisaiCnt * 3)

            '最終ページの最終行位置調整

            intRowDisp = 0

            ' Only preview output shifts the row further. A multiple of 12 adds 12 × (pages - 1);
            ' any other count adds 12 × full pages. Printed output uses the unshifted row.
            If pro_srtCdtn.printKind = clsEnum.e_print_kind.preview Then

                'プレビュー印刷の場合

                Select Case intPageAmari

                    Case 0
                        '１ページに32行ない場合

                    Case 1
                        If intRecordAmari = 0 Then
                            '１ページの場合、分岐元に同じ
                        Else
                            ' For example, 15 records in preview: 13 + 45 + 12 = 70.
                            intRowDisp = 12 '１ページ印字
                        End If

                    Case Is > 1
                        ' For example, 24 records give 13 + 72 + 12 = 97, and 30 records give 13 +
                        ' 90 + 24 = 127.
                        If intRecordAmari = 0 Then
                            '２ページ以上、前の条件に合致する場合
                            intRowDisp = (intPageAmari - 1) * 12  '複数ページ印字
                        Else
                            '２ページ以上、間が12の倍数出ない場合
                            intRowDisp = intPageAmari * 12  '複数ページ印字
                        End If

                End Select

            End If

            '出力処理

            Call subDataItemSet(intColDisp, intMeisaiCnt + intRowDisp, strWk)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                            System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex,
                                               System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString,
                                               System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

End Class
