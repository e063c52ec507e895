' Prints one sheet of per-person meal information, placing up to eight people on each page in four
' bands of two people. subSetCondition must run first: it stores the search conditions and a set
' of print-item flags in pro_srtCdtn. fncOvrGetDataTable then fetches the person rows from those
' conditions, and subOvrDataSet writes each row into its own slot on the sheet. Each item group is
' written only when its flag, looked up by its c_print_koumoku position, equals 1. Both overrides
' add their type and method name to the route of a clsShard.ThrowException and rethrow it, and
' wrap any other exception in one.
Option Explicit On

Imports AdvanceSoftware.VBReport7

''' <summary>
''' 献立表の印刷処理
''' </summary>
''' <remarks>
''' 作成:2015/01/06
'''  1/7 段組対応
Public Class clsHPrintShokusatu
    Inherits clsBasePrint

    '専用の共有処理クラス
    Protected pro_clsHPrintFunc As clsHPrintFunc
    '専用の検索条件
    Protected pro_srtCdtn As srtCdtn

    ''' <summary>
    ''' Hands the form to the base class and builds the shared helper around this instance.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
        pro_clsHPrintFunc = New clsHPrintFunc(Me)
    End Sub

    ''' <summary> 
    ''' 条件セット
    ''' </summary> 
    Public Sub subSetCondition(ByVal prm_intShisetsuNo As Integer, ByVal prm_strShisetsuNm As String, ByVal prm_strDateS As String, _
                               ByVal prm_intShokushuNo As Integer, ByVal prm_strShokushuNm As String, _
                               ByVal prm_intTimeKbnNo As Integer, ByVal prm_strTimeKbnNm As String, _
                               ByVal prm_intTouNo As Integer, ByVal prm_intRoomNo As Integer, ByVal prm_kojin_code As Integer, _
                               ByVal ParamArray prm_chk_aly() As Integer)

        pro_srtCdtn.srtShisetsu.intNo = prm_intShisetsuNo
        pro_srtCdtn.srtShisetsu.strNm = prm_strShisetsuNm

        pro_srtCdtn.srtDate.strS = prm_strDateS

        pro_srtCdtn.srtShokushu.intNo = prm_intShokushuNo
        pro_srtCdtn.srtShokushu.strNm = prm_strShokushuNm

        pro_srtCdtn.srtTimeKbn.intNo = prm_intTimeKbnNo
        pro_srtCdtn.srtTimeKbn.strNm = prm_strTimeKbnNm

        ' Building and room numbers are kept here as strings and turned back into integers with
        ' CInt when the data is fetched.
        pro_srtCdtn.strTou = CStr(prm_intTouNo)
        pro_srtCdtn.strRoom = CStr(prm_intRoomNo)
        pro_srtCdtn.intKojinCode = prm_kojin_code

        ' Stores the caller's flag array as it is. Entries are read by c_print_koumoku index, and
        ' only a value of 1 turns an item on.
        pro_srtCdtn.intPrintKoumoku = prm_chk_aly
    End Sub

    ''' <summary> 
    ''' 処理画面からの条件でデータを取得し、テーブル読込
    ''' </summary> 
    Protected Overrides Function fncOvrGetDataTable() As DataTable
        Try
            ' A personal code of -1 is sent to the query as 0. Every other code, and all the other
            ' stored conditions, are passed through unchanged.
            Return pro_clsCom.fncGetKojinDt(pro_srtCdtn.srtShisetsu.intNo, _
                                            pro_srtCdtn.srtDate.strS, _
                                            False, True, True, _
                                            1, _
                                            If(pro_srtCdtn.intKojinCode = -1, 0, pro_srtCdtn.intKojinCode), _
                                            "", _
                                            "", _
                                            CInt(pro_srtCdtn.strTou), _
                                            CInt(pro_srtCdtn.strRoom), _
                                            pro_srtCdtn.srtShokushu.intNo, _
                                            0, _
                                            pro_srtCdtn.srtTimeKbn.intNo, _
                                            "", False, False)
        Catch ex As clsShard.ThrowException
            ' Adds this method to the exception's route and rethrows it, so the full call path
            ' stays in one exception.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            ' Wraps any other exception with its message, the original as inner exception, and
            ' this method's location.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Function

    ''' <summary> 
    ''' データをシートに出力する
    ''' </summary> 
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As DataTable)

        Try
            ' intBaseRow is built from intBaseCol plus a c_list_col offset and passed as the first
            ' argument of subDataItemSet. intCol is built from intTikuNum plus a line offset and
            ' passed second.
            Dim intCol As Integer = 0
            Dim intRow As Integer = 0

            Dim intBaseRow As Integer = 0
            Dim intBaseCol As Integer = 0

            'ついでに段の判断もする
            Dim intTikuNum As Integer = 0
            ' Counts records from 1 across all pages and drives the page break, the band, and the
            ' left or right side.
            Dim intDanNum As Integer = 0

            'クリア範囲
            subDataClear(1, 1, 16, 120) '16行目:食種 120列目:アレルギー備考"

            'データの数だけ繰り返し
            For intDRow As Integer = 1 To prm_dt.Rows.Count

                'データ格納
                Dim drTmp As DataRow = prm_dt.Rows(intDRow - 1)

                intDanNum += 1 '段数カウントアップ

                ' Records 9, 17, 25 and so on open a fresh, cleared page. The intDanNum > 1 test
                ' keeps record 1 on the page already cleared before the loop.
                If intDanNum > 1 AndAlso intDanNum Mod 8 = 1 Then '8個ごとに改ページ

                    '改ページする
                    subNewPage("Sheet1")

                    'クリア範囲
                    subDataClear(1, 1, 16, 120) '16行目:食種 120列目:アレルギー備考"

                    '値決め
                    intTikuNum = 0

                Else

                    ' Picks the band from the position within the page. Record 1 or 2 gives 0, 3
                    ' or 4 gives 15, 5 or 6 gives 30, and 7 or 8 gives 45. For record 10, (9 Mod
                    ' 8) \ 2 = 0, so it goes to the first band again.
                    intTikuNum = (((intDanNum - 1) Mod 8) \ 2) * 15 '15列は、1人分のデータの列数を表している

                End If

                '偶数段なら右側2列、奇数なら左側2列を使う
                If intDanNum Mod 2 = 1 Then
                    intBaseCol = 0
                Else
                    ' Even records take offset 8 and odd records offset 0. An odd record's allergy
                    ' item at 0+8=8 therefore stays before the even record's first item at 8+2=10.
                    intBaseCol = 8

                End If

                ' c_list_col.start is 2, the same value as c_list_row.tou, so this addresses the
                ' band's first line.
                intCol = intTikuNum + c_list_col.start


                'ここから書込み
                If pro_srtCdtn.intPrintKoumoku(c_print_koumoku.tou_room) = 1 Then

                    intBaseRow = intBaseCol + c_list_col.start
                    ' Writes the building name, followed by "-" and the room name only when the
                    ' room name is non-empty. A person without a room gets just the building name.
                    subDataItemSet(intBaseRow, intCol, drTmp("棟名").ToString() + _
                                   If(drTmp("部屋名").ToString.Length > 0, "-" + drTmp("部屋名").ToString, ""), _
                                   False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                End If
                If pro_srtCdtn.intPrintKoumoku(c_print_koumoku.id) = 1 Then
                    ' The ID goes on the same first line as building and room, at offset 7.
                    intBaseRow = intBaseCol + c_list_col.id
                    subDataItemSet(intBaseRow, intCol, drTmp("個人情報_個人ID").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                End If


                '2行目
                intCol = intTikuNum + c_list_row.kana
                intBaseRow = intBaseCol + c_list_col.start
                subDataItemSet(intBaseRow, intCol, drTmp("フリガナ").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                '3行目
                intCol = intTikuNum + c_list_row.name
                intBaseRow = intBaseCol + c_list_col.start
                subDataItemSet(intBaseRow, intCol, drTmp("氏名").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))


                '4行目：食種
                intCol = intTikuNum + c_list_row.shokusyu
                ' intCol is set to the food-type line before this test. Disease and cooking form
                ' below still land on that line, at offsets 4 and 6, even when food type is not
                ' printed.
                If pro_srtCdtn.intPrintKoumoku(c_print_koumoku.shokusyu) = 1 Then
                    intBaseRow = intBaseCol + c_list_col.start
                    subDataItemSet(intBaseRow, intCol, drTmp("食種名").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                End If


                '5行目：疾病名
                If pro_srtCdtn.intPrintKoumoku(c_print_koumoku.sippei) = 1 Then
                    intBaseRow = intBaseCol + c_list_col.sippei
                    subDataItemSet(intBaseRow, intCol, drTmp("疾病名").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                End If

                '6行目：調理・形状
                If pro_srtCdtn.intPrintKoumoku(c_print_koumoku.keijou) = 1 Then
                    intBaseRow = intBaseCol + c_list_col.tyo_keijou
                    subDataItemSet(intBaseRow, intCol, drTmp("調理形状名").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                End If

                '7行目：主食 特記事項 (7,8)=朝 (8,9)=昼 (9,10)=夕
                If pro_srtCdtn.intPrintKoumoku(c_print_koumoku.syushoku) = 1 Then

                    'まずは朝
                    intCol = intTikuNum + c_list_row.breakfast
                    intBaseRow = intBaseCol + c_list_col.start
                    subDataItemSet(intBaseRow, intCol, drTmp("主食朝").ToString(), False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                    intBaseRow = intBaseCol + c_list_col.shushoku_tokki
                    subDataItemSet(intBaseRow, intCol, drTmp("特記事項朝").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    '次は昼
                    intCol = intTikuNum + c_list_row.launch
                    intBaseRow = intBaseCol + c_list_col.start
                    subDataItemSet(intBaseRow, intCol, drTmp("主食昼").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                    intBaseRow = intBaseCol + c_list_col.shushoku_tokki
                    subDataItemSet(intBaseRow, intCol, drTmp("特記事項昼").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                    '夕
                    intCol = intTikuNum + c_list_row.dinner
                    intBaseRow = intBaseCol + c_list_col.start
                    subDataItemSet(intBaseRow, intCol, drTmp("主食夕").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                    intBaseRow = intBaseCol + c_list_col.shushoku_tokki
                    subDataItemSet(intBaseRow, intCol, drTmp("特記事項夕").ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))

                End If

                '特記事項1～6
                For intLoop As Integer = 1 To 6

                    intCol = intTikuNum + c_list_row.tokki_start + intLoop - 1

                    If pro_srtCdtn.intPrintKoumoku(c_print_koumoku.tokki) = 1 Then
                        intBaseRow = intBaseCol + c_list_col.start
                        subDataItemSet(intBaseRow, intCol, drTmp("特記事項" & intLoop.ToString).ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                    End If

                    ' The allergy name with the same number 1 to 6 shares each note's line, at
                    ' offset 8.
                    If pro_srtCdtn.intPrintKoumoku(c_print_koumoku.alr) = 1 Then
                        intBaseRow = intBaseCol + c_list_col.alrgy
                        subDataItemSet(intBaseRow, intCol, drTmp("アレルギー項目名" & intLoop.ToString).ToString, False, CType(1879048192, xlColor), CType(1879048192, xlColor))
                    End If

                Next intLoop

                'プログレスバーカウントアップ
                If fncPrgrsBarCountUp() = False Then Exit Sub

                'ここまで

            Next


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

#Region "定数"

    Private Enum c_list
        row_max = 8           '一度にセットできる8人
        ''' <summary>
        ''' Evaluates to 8 * 2 - 1 = 15, the same as the per-band line count used in subOvrDataSet.
        ''' </summary>
        row_max_m = c_list.row_max * 2 - 1 '描画行を見ると8行使っているも、2行目・3行目とは共通。すなわち9行目まで使用
        col_max_m = 8         '列数は４０。段組が見えないものの1列の項目数が5からのため、結局8列使用
    End Enum

    ''' <summary>
    ''' Offsets within one person's half of a band, added to intBaseCol. id and shushoku_tokki are
    ''' both 7 but are written on different lines, so they do not overlap.
    ''' </summary>
    Private Enum c_list_col    '左から
        start = 2
        sippei = 4      '疾病
        tyo_keijou = 6  '調理形状
        id = 7          '個人ID
        shushoku_tokki = 7
        alrgy = 8       'アレルギー備考
    End Enum

    ''' <summary>
    ''' Line offsets within a band, added to intTikuNum.
    ''' </summary>
    Private Enum c_list_row    '上から
        tou = 2
        kana = 3
        name = 4
        shokusyu = 5
        breakfast = 7  '朝
        launch = 8     '昼
        dinner = 9     '夕
        tokki_start = 10
    End Enum

    ''' <summary>
    ''' 画面上の印刷項目との同期
    ''' squnce is important
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_print_koumoku
        ''' <summary>
        ''' The implicit values run from 0 to 7, and each is used directly as an index into
        ''' intPrintKoumoku. The flags passed to subSetCondition must follow this order, and there
        ''' must be at least eight of them.
        ''' </summary>
        tou_room
        id
        shokusyu
        sippei
        keijou
        syushoku
        tokki
        alr
    End Enum

#End Region

    '検索条件を格納するための構造体
    Protected Structure srtCdtn

        Dim srtShisetsu As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
        Dim srtTimeKbn As CdtnSub_No
        Dim srtShokushu As CdtnSub_No
        Dim strTou As String
        Dim strRoom As String
        Dim intKojinCode As Integer
        ''' <summary>
        ''' Stays Nothing until subSetCondition assigns it, and subOvrDataSet indexes it for every
        ''' record.
        ''' </summary>
        Dim intPrintKoumoku() As Integer 'プリントするかもしれない項目

    End Structure

End Class
