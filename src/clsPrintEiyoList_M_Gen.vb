' Builds a nutrient list report for 原案 menus on top of clsPrintEiyoList_M, in one of two layouts:
' one block per menu number for a facility category, or one block per menu day for a school.
' subSetCondition must be called first, because it stores the layout, the conversion rate and the
' category in pri_srtCdtn. subSetSisetuKbn turns those into the facility category that
' fncOvrInitBefore, fncOvrGetKijun and fncGetKanzan read. fncOvrInitBefore picks the template
' sheet and the 基準個付番号 before the base class's own setup, and fncOvrGetDataTable supplies the
' rows. subOvrDataSet then writes one block per menu through fncGetEiyo, collects totals for the
' footer, and counts the menus that fncOvrGetKonCnt later reports.
Option Explicit On

Imports FarPoint.Win.Spread

Public Class clsPrintEiyoList_M_Gen
    Inherits clsPrintEiyoList_M

#Region "共有定数"
    Private Const pri_conSheet1 As String = "Sheet1"       '施設毎設定シート名
    Private Const pri_conSheet2 As String = "Ｎｏ"         '施設区分設定シート名

    ''' <summary>
    ''' Menu-kind label handed to the base condition together with clsEnum.e_kon_kind.genan; both
    ''' are fixed, so this class only ever reports that one kind.
    ''' </summary>
    Private Const pri_conKonKind As String = "原案献立"
#End Region

#Region "メンバー変数"
    ''' <summary>
    ''' Facility category resolved by subSetSisetuKbn: looked up from the school in day mode, copied
    ''' from the condition in number mode. It stays 0 until that method runs.
    ''' </summary>
    Private pri_intSisetuKbn As Integer
    ''' <summary>
    ''' 個付番号 chosen in fncOvrInitBefore and passed into every nutrient calculation made by
    ''' fncGetEiyo.
    ''' </summary>
    Private pri_intBaseKozukeNo As Integer
    Private pri_intKonCnt As Integer        '日別献立数の合計

    ''' <summary>
    ''' Conditions stored by subSetCondition; its intSisetuKbn is forced to 0 in day mode, unlike
    ''' pri_intSisetuKbn, which is resolved later.
    ''' </summary>
    Private pri_srtCdtn As srtCdtn
#End Region

#Region "列挙定数"
    Public Enum c_output_type As Integer
        no = 1           '献立番号毎
        day = 2          '献立日毎
    End Enum
#End Region

#Region "構造体"
    ''' <summary>
    ''' Holds the caller's choices from subSetCondition until the overrides run; dblKanzan is the
    ''' conversion rate given both to the screen-data update and to the nutrient calculation.
    ''' </summary>
    Private Structure srtCdtn
        Public intOutputType As c_output_type
        Public intSisetuKbn As clsEnum.e_sisetu_kbn
        Public strSisetuKbnNm As String
        Public dblKanzan As Double
    End Structure
#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub
#End Region

#Region "条件設定"
    '説明）印刷用データ作成時の条件を設定する
    '引数）prm_intOutputType：出力種類（献立番号毎／献立日毎）
    '　　　prm_intSchoolNo ：学校コード
    '　　　prm_strSchoolNm ：学校名
    '　　　prm_intEdaNo    ：枝番コード
    '　　　prm_strEdaNm    ：枝番名
    '　　　prm_strDate     ：基準日（YYYYMMDD形式）
    Public Overloads Sub subSetCondition(ByVal prm_intOutputType As c_output_type, _
                               ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                               ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                               ByVal prm_strDate As String, _
                               ByVal prm_intSisetuKbn As Integer, ByVal prm_strSisetuKbnNm As String, _
                               ByVal prm_dblKanzan As Double)
        Dim intNo As Integer
        Dim strNm As String

        ' Day mode reports for one school, so the school fills the first two arguments of the base
        ' overload; number mode has no school, so 0 and the category name take those slots.
        If prm_intOutputType = c_output_type.day Then
            intNo = prm_intSchoolNo
            strNm = prm_strSchoolNm
        Else
            intNo = 0
            strNm = prm_strSisetuKbnNm
        End If

        ' The base overload always receives the 原案 kind and e_zanshoku.no, whatever the mode.
        Call subSetCondition(intNo, strNm, _
                         prm_intEdaNo, prm_strEdaNm, _
                         prm_strDate, clsEnum.e_kon_kind.genan, pri_conKonKind, _
                         clsEnum.e_zanshoku.no)

        With pri_srtCdtn
            .intOutputType = prm_intOutputType
            .dblKanzan = prm_dblKanzan

            ' The category is cleared in day mode because subSetSisetuKbn derives it from the
            ' school instead.
            If .intOutputType = c_output_type.day Then
                .intSisetuKbn = 0
                .strSisetuKbnNm = ""
            Else
                .intSisetuKbn = prm_intSisetuKbn
                .strSisetuKbnNm = prm_strSisetuKbnNm
            End If
        End With

    End Sub
#End Region

#Region "事前処理（オーバーライド）"
    '説明）基準個付番号の設定
    Protected Overrides Function fncOvrInitBefore() As Boolean
        Const strFuncNm = "fncOvrInitBefore"

        Try
            ' Must come first: the number-mode lookup below and the conversion-rate update after
            ' the branch both read pri_intSisetuKbn.
            Call subSetSisetuKbn()

            If pri_srtCdtn.intOutputType = c_output_type.day Then
                '日別では施設毎に設定された個付を使用
                pro_strSheetNm = pri_conSheet1
                ' The school number comes from the base condition set by subSetCondition, so that
                ' call must precede printing.
                pri_intBaseKozukeNo = pro_clsCom.fncGetKijunKodukeNo(Me.fncGetCdtnSchool.intNo)
            Else
                '献立別では施設区分毎に設定された個付を使用
                pro_strSheetNm = pri_conSheet2
                ' Number mode filters m_koduke_base by category and takes 個付番号 from row 0 only,
                ' even if several rows match; with no rows it falls back to the category's
                ' menu-table base number.
                Using dt As DataTable = pro_clsDb.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, , _
                                                                "施設区分 = " & pri_intSisetuKbn)
                    If dt.Rows.Count > 0 Then
                        pri_intBaseKozukeNo = dt.Rows(0).Item("個付番号")
                    Else
                        '個付が設定されていない場合、献立表基準個付番号を設定する
                        pri_intBaseKozukeNo = pro_clsCom.fncGetKijunKodukeNoFromKbn(pri_intSisetuKbn)
                    End If
                End Using
            End If

            'Update.2013/12/16 Start
            Call pro_clsPrintFunc.fncUpdGmnData_Kanzan(pri_intSisetuKbn, pri_srtCdtn.dblKanzan)
            'Update.2013/12/16 End

            '親クラスの処理呼出し
            Return MyBase.fncOvrInitBefore()

        Catch exTP As clsShard.ThrowException
            ' A ThrowException gets this method's type and name appended to its route and is
            ' rethrown; any other exception is wrapped in a new ThrowException carrying the same
            ' location, so callers only ever see that one type. The other methods here follow the
            ' same pattern.
            Call exTP.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                        ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
#End Region

#Region "施設区分の設定処理"
    Private Sub subSetSisetuKbn()
        Const strFuncNm = "subSetSisetuKbn"

        Try
            ' Day mode looks the category up from the school number; strSstNo is a local that goes
            ' no further. Either branch depends on pri_srtCdtn, so subSetCondition must have run.
            If pri_srtCdtn.intOutputType = c_output_type.day Then
                Dim strSstNo As String = ""
                pri_intSisetuKbn = pro_clsCom.fncGetSstKbn(Me.fncGetCdtnSchool.intNo, strSstNo)
            Else
                pri_intSisetuKbn = pri_srtCdtn.intSisetuKbn
            End If

        Catch exTP As clsShard.ThrowException
            Call exTP.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                        ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "データテーブル取得"
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Const strFuncNm = "fncOvrGetDataTable"

        Try
            ' Rows are selected only by the condition date and 枝番; the school number, converted to
            ' text, is passed as the sort argument.
            Dim strWhere As String = pro_clsPrintFunc.fncGetGenSqlWhere(Me.fncGetCdtnDate, _
                                                                   Me.fncGetCdtnEda.intNo)
            Dim strOrderBy As String = Me.fncGetCdtnSchool.intNo
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_gen, , strWhere, , strOrderBy)

        Catch exTP As clsShard.ThrowException
            Call exTP.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                        ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
#End Region

#Region "データセット"
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)
        Const strFuncNm = "subOvrDataSet"

        Try
            ' Starts at -1 so the first row opens a new block, as long as its menu number is not
            ' -1.
            Dim intKonNo As Integer = -1            '献立番号
            Dim lngLoopCnt As Long = 0              '繰り返し数　プログレスバー用

            ' Filled by subEditRyoriNm; intRyoriRow is the last index of strRyoriNm that holds a
            ' name line.
            Dim strRyoriNm() As String = New String(0) {}
            Dim intRyoriRow As Integer = 0          '料理表示行
            Dim intMstRow As Integer = 0            '表示開始行

            Dim dblHitoriBunG As Double                             '一人分グラム
            ' These arrays live across all menus: fncGetEiyo adds each menu's values into them,
            ' and subSetFooter receives the results.
            Dim dblEUnitTotal(pro_intEiyoMax - 1) As Double         '栄養素の単位数合計
            Dim dblTotalEiyo(pro_intEiyoMax - 1) As Double          '栄養素の合計(量)算出エリア
            Dim dblTotalSisituEiyo(pro_intSisituCnt - 1) As Double  '栄養素の合計(質)算出エリア

            Dim intEiyoCnt As Integer               '栄養素の繰り返しカウント
            Dim dblTotalHitoriBunG As Double        '一人分グラムの合計値

            Dim dblEiyo() As Double                 'エリア（一時的）
            Dim dblEiyoNetu() As Double             'エリア（一時的）
            Dim dblEiyoSisitu() As Double           'エリア（一時的）

            'プログレスバーの初期化
            lngLoopCnt = fncGetMeisaiCnt("献立番号", prm_dt)
            ' The page and progress bar are sized by the 献立番号 count from fncGetMeisaiCnt, and the
            ' same count goes to the footer.
            Call subPageFormat(lngLoopCnt)

            '日別献立数の初期化
            pri_intKonCnt = 0

            '繰り返し処理
            For intR As Integer = 0 To prm_dt.Rows.Count - 1
                With prm_dt.Rows(intR)
                    ' Rows must arrive grouped by 献立番号. A header is written whenever the number
                    ' differs from the previous row, so a number that reappears later starts a
                    ' second block and is counted again.
                    Dim intCurKonNo As Integer = Integer.Parse(.Item("献立番号"))

                    '（対象が変わったら）
                    If intCurKonNo <> intKonNo Then
                        If pri_srtCdtn.intOutputType = c_output_type.day Then
                            '一覧が献立日毎の場合、献立日を表示
                            Dim strDateWk As String = .Item("献立日").ToString
                            ' Characters 6–7 of the yyyyMMdd value are the day of the month, so a
                            ' value ending in 07 writes 7 in column 1. The full string is parsed
                            ' again to write the weekday name in column 2.
                            Call subDataItemSet(1, pro_intRowCnt, _
                                                Integer.Parse(strDateWk.Substring(6, 2)), AdvanceSoftware.VBReport7.xlColor.Automatic)

                            Dim datDate As Date = Date.ParseExact(strDateWk, "yyyyMMdd", Nothing)
                            Call subDataItemSet(2, pro_intRowCnt, _
                                                pro_clsDate.fncGetYoubiName(datDate, clsEnum.e_week_fmt.str1), _
                                               False, clsEnum.e_lineColor.noLines, clsEnum.e_lineColor.noLines)
                        Else
                            '一覧が献立番号毎の場合、献立番号を表示
                            Call subDataItemSet(1, pro_intRowCnt, intCurKonNo, AdvanceSoftware.VBReport7.xlColor.Automatic)
                        End If

                        '献立数を１つUPする
                        pri_intKonCnt += 1

                        '料理名配列の初期化
                        strRyoriNm = New String() {""}
                        ' Reset together with the name array so names of the previous menu never
                        ' carry into this block.
                        intRyoriRow = 0
                    End If

                    '＜料理名の編集処理＞
                    Call subEditRyoriNm(prm_dt.Rows(intR), strRyoriNm, intRyoriRow)

                    '料理名の個数にしたがって、出力行を計算
                    If .Item("料理番号") = .Item("料理数") Then
                        'エリア（一時的）
                        dblEiyo = Me.fncGetEiyo(pro_srtEiyoInfo, intCurKonNo, False, dblHitoriBunG, dblEUnitTotal, dblTotalHitoriBunG)
                        ' Nutrients are calculated three times, only on the menu's last dish row
                        ' (料理番号 equal to 料理数). The call above gives the plain values, the grams
                        ' and the gram total, adding into dblEUnitTotal. This call uses
                        ' pro_sys_inf.netu as its flag and adds into dblTotalEiyo, and the next
                        ' uses the quality items and adds into dblTotalSisituEiyo. The literal 0s
                        ' in the ByRef slots go to temporaries, so grams are totalled only once
                        ' per menu.
                        dblEiyoNetu = Me.fncGetEiyo(pro_srtEiyoInfo, intCurKonNo, pro_sys_inf.netu, 0, dblTotalEiyo, 0)
                        dblEiyoSisitu = Me.fncGetEiyo(fncGetSisituInfo(), intCurKonNo, pro_sys_inf.netu, 0, dblTotalSisituEiyo, 0)

                        'グラム数の表示
                        Call subDataItemSet(7, pro_intRowCnt + 1, dblHitoriBunG, AdvanceSoftware.VBReport7.xlColor.Automatic)

                        '栄養素量の表示
                        For intEiyoCnt = 0 To pro_intEiyoMax - 1
                            '栄養素量の表示
                            If pro_sys_inf.netu = True Then
                                If pro_srtEiyoInfo(intEiyoCnt).netu_no > 0 Then
                                    ' Columns from 8 hold one nutrient each. The block's top row
                                    ' shows the flagged values only when the system flag is on and
                                    ' that nutrient's netu_no is positive; the row below always
                                    ' shows the plain values.
                                    Call subDataItemSet(8 + intEiyoCnt, pro_intRowCnt, _
                                                        dblEiyoNetu(intEiyoCnt), AdvanceSoftware.VBReport7.xlColor.Automatic)
                                End If
                            End If

                            Call subDataItemSet(8 + intEiyoCnt, pro_intRowCnt + 1, _
                                                dblEiyo(intEiyoCnt), AdvanceSoftware.VBReport7.xlColor.Automatic)
                        Next

                        '料理名の表示
                        For intI As Integer = 0 To intRyoriRow
                            ' Names go down column 3 from the block's first row, and pro_intRowCnt
                            ' advances one row per name.
                            Call subDataItemSet(3, pro_intRowCnt, _
                                                strRyoriNm(intI), False, clsEnum.e_lineColor.noLines, clsEnum.e_lineColor.noLines)
                            pro_intRowCnt += 1
                        Next

                        '献立表示分、縦に二行出力された場合があるので調整
                        If intRyoriRow = 0 Then
                            ' Grams and nutrients use two rows (pro_intRowCnt and the one below),
                            ' so a single name line needs one extra row. With intRyoriRow 0 the
                            ' block spans two rows; with intRyoriRow 2 it spans three rows and no
                            ' extra row is added.
                            pro_intRowCnt = pro_intRowCnt + 1
                        End If

                        ' Medium bottom border across columns 1–22 on the block's last row, which
                        ' is pro_intRowCnt - 1 after the advances above.
                        Call subSetLineBottom(1, 22, pro_intRowCnt - 1, clsEnum.e_BorderStyle.lsMedium, clsEnum.e_lineColor.WaffleLines, True)
                    End If

                    ' Remembered so the next row can tell whether it opens a new menu.
                    intKonNo = intCurKonNo

                    ' When fncPrgrsBarCountUp returns False the method leaves at once, and the
                    ' footer is not written.
                    If fncPrgrsBarCountUp() = False Then
                        Exit Sub
                    End If
                End With
            Next

            '*****************************************************************
            'Data統計
            Call subSetFooter(lngLoopCnt, dblTotalHitoriBunG, dblEUnitTotal, dblTotalEiyo, dblTotalSisituEiyo)

        Catch exTP As clsShard.ThrowException
            Call exTP.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                        ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub
#End Region

#Region "指定献立の栄養素量を取得する"
    ''' <summary>
    ''' Calculates one menu's nutrient values through fncGetGenEiyoka from the shared date, 枝番, time
    ''' and food-type settings plus pri_intBaseKozukeNo and the conversion rate. It returns them
    ''' formatted to display digits, while the ByRef arguments let the caller gather the per-person
    ''' grams and running totals in the same call.
    ''' </summary>
    Private Function fncGetEiyo(ByVal prm_strEiyoInfo() As clsShard.srtEiyoka, _
                                ByVal prm_intKonNo As Integer, _
                                ByVal prm_blnNetu As Boolean, _
                                Optional ByRef prm_hitoriBunG As Double = 0, _
                                Optional ByRef prm_TotalEiyo() As Double = Nothing, _
                                Optional ByRef prm_TotalhitoriBunG As Double = 0) As Double()
        Const strFuncNm = "fncGetEiyo"
        Dim dblKonEiyo() As Double
        Dim dblKonEiyoOrg() As Double
        Dim intEiyoCnt As Integer

        Try
            dblKonEiyoOrg = pro_clsCom.fncGetGenEiyoka(prm_strEiyoInfo, pro_konGenNo, _
                                                              Me.fncGetCdtnDate, pro_timeKbn, _
                                                              pro_shokushuKbn, Me.fncGetCdtnEda.intNo, _
                                                              prm_intKonNo, _
                                                              -1, prm_blnNetu, prm_hitoriBunG, _
                                                              "", pri_intBaseKozukeNo, pri_srtCdtn.dblKanzan)

            dblKonEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(dblKonEiyoOrg, prm_strEiyoInfo)

            ' Adds prm_hitoriBunG, as it stands after the calculation call, to the running gram
            ' total.
            If Not IsNothing(prm_TotalhitoriBunG) And Not IsNothing(prm_hitoriBunG) Then
                prm_TotalhitoriBunG = prm_TotalhitoriBunG + prm_hitoriBunG
            End If

            ' prm_TotalEiyo needs at least as many elements as the calculation returns. This
            ' menu's unformatted values are added, then the whole array is replaced by its
            ' display-formatted copy, so the next call adds onto that formatted total.
            If Not IsNothing(prm_TotalEiyo) Then
                '栄養素量は表示桁数で丸める前の値で積上げる
                For intEiyoCnt = 0 To dblKonEiyoOrg.Length - 1
                    prm_TotalEiyo(intEiyoCnt) += dblKonEiyoOrg(intEiyoCnt)
                Next
                prm_TotalEiyo = pro_clsPrintFunc.fncEiyoDecKetaFormat(prm_TotalEiyo, prm_strEiyoInfo)
            End If

        Catch exTP As clsShard.ThrowException
            Call exTP.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                        ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
        ' Only the formatted values are returned; dblKonEiyoOrg stays internal.
        Return dblKonEiyo
    End Function
#End Region

#Region "日別の献立数を返す"
    ''' <summary>
    ''' Number of blocks written by the last subOvrDataSet, one per change of menu number; it is 0
    ''' before that method runs.
    ''' </summary>
    Protected Overrides Function fncOvrGetKonCnt() As Integer
        Const strFuncNm = "fncOvrGetKonCnt"

        Try
            Return pri_intKonCnt

        Catch exTP As clsShard.ThrowException
            Call exTP.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                        ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
#End Region

#Region "基準栄養量を取得する"
    Protected Overrides Function fncOvrGetKijun(ByRef prm_hitoriBunG As Double) As Double()
        Const strFuncNm = "fncOvrGetKijun"

        Try
            ' Reads the standard values for pri_intSisetuKbn, so it relies on fncOvrInitBefore
            ' having resolved the category; prm_hitoriBunG is passed on to that lookup.
            Return pro_clsCom.fncGetKijunFromKbn(pro_srtEiyoInfo, pri_intSisetuKbn, Nothing, prm_hitoriBunG, 0)

        Catch exTP As clsShard.ThrowException
            Call exTP.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                        ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function
#End Region

#Region "換算率の取得"
    ''' <summary>
    ''' Resolves the category itself before reading the stored conversion rate, so it can be called
    ''' before printing starts, though only after subSetCondition. It reads the value that
    ''' fncOvrInitBefore writes with fncUpdGmnData_Kanzan for the same category.
    ''' </summary>
    Public Function fncGetKanzan() As Double
        Const strFuncNm = "fncGetKanzan"

        Try
            Call subSetSisetuKbn()
            fncGetKanzan = pro_clsPrintFunc.fncGetGmnData_Kanzan(pri_intSisetuKbn)
        Catch exTP As clsShard.ThrowException
            Call exTP.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, _
                        ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
#End Region

End Class
