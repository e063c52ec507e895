' Fills a sheet print through clsBasePrint override hooks, giving each 献立日 its own page.
' subSetCondition stores the school, the eda and the date range in pri_srtCdtn. fncOvrGetDataTable
' and subOvrHeadItemSet read those values later, so subSetCondition has to run before the base
' class calls them. fncOvrInitBefore loads every row with a non-empty 検食項目 once, into three
' category lists. subOvrDataSet then prints each date, that date's dishes and, through
' subListDataKenshoku, the same check-item block on every date page.
Option Explicit On 

Imports System.Data.OleDb

Public Class clsPrintKenshoku
    Inherits clsBasePrint

    '検索条件
    Dim pri_srtCdtn As srtCdtn

    '検食情報
    Dim pri_ListKenshoku(3) As ArrayList
    ''' <summary>
    ''' Creates ArrayLists only for pri_ListKenshoku(1) to (3). Element 0 of the four-slot array
    ''' stays Nothing, so every loop over the lists here starts at 1.
    ''' </summary>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        Dim i As Integer

        For i = 1 To pri_ListKenshoku.Length - 1
            pri_ListKenshoku(i) = New ArrayList
        Next

    End Sub
    ''' <summary>
    ''' row_start_item is both the row passed to subSetRowStart and the first row of the check-item
    ''' block in subListDataKenshoku.
    ''' </summary>
    Private Enum c_list As Integer
        row_start_header = 1
        row_start_item = 6
    End Enum

    ''' <summary>
    ''' Only stores the values, with no validation or query. The date strings reach fncGetSqlWhere
    ''' unchanged.
    ''' </summary>
    Public Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                                    ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                                    ByVal prm_strDateS As String, ByVal prm_strDateE As String)
        pri_srtCdtn.srtSchool.intNo = prm_intSchoolNo
        pri_srtCdtn.srtSchool.strNm = prm_strSchoolNm

        pri_srtCdtn.srtEda.intNo = prm_intEdaNo
        pri_srtCdtn.srtEda.strNm = prm_strEdaNm

        pri_srtCdtn.srtDate.strS = prm_strDateS
        pri_srtCdtn.srtDate.strE = prm_strDateE

    End Sub

    ''' <summary>
    ''' 初期処理オリジナル関数(派生先関数はBase情報を使用することが出来る)【エラークラス対応】
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrInitBefore() As Boolean

        Try

            Call Me.subSetRowStart(c_list.row_start_item)

            ' Loaded once per print, so every date page repeats the same check items.
            Call Me.subGetKenshokuInfo()

            Return True

        Catch ex As clsShard.ThrowException
            ' A ThrowException raised deeper down only gets this method appended to its route
            ' before being rethrown. Any other exception is wrapped once with this method's name,
            ' so the same pattern in each method builds up the call path.
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    Private Sub subGetKenshokuInfo()

        Try
            Dim i As Integer

            ' Clearing first keeps a repeated call from appending duplicate entries.
            For i = 1 To pri_ListKenshoku.Length - 1
                pri_ListKenshoku(i).Clear()
            Next

            Dim strWhere As String

            strWhere = ""
            ' Only rows whose 検食項目 is not empty are fetched.
            strWhere = "検食項目 <> ''"

            Using dt As DataTable = Me.fncGetDb.fncGetTblData(clsEnum.e_data_kind.p_Print12, , strWhere)

                For i = 0 To dt.Rows.Count - 1
                    Dim dr As DataRow = dt.Rows(i)

                    ' Slot 0 holds the item and slots 1 to 3 hold 検食内容1 to 検食内容3.
                    ' subListDataKenshoku later writes them to columns 4, 5, 7 and 12.
                    Dim astrTmp(3) As String
                    astrTmp(0) = dr("検食項目").ToString

                    Dim intTmp As Integer

                    For intTmp = 1 To 3
                        astrTmp(intTmp) = dr("検食内容" & intTmp).ToString
                    Next

                    Dim intRyouriKbn As Integer
                    ' 料理区分 is treated as 1-based. A value that does not parse as an integer raises
                    ' an exception, which the Catch below wraps.
                    intRyouriKbn = Integer.Parse(dr("料理区分")) - 1

                    Dim intInzDiv As Integer

                    ' Example: 料理区分 1 gives 0 and goes to list 1, printed as 主食. 2 gives 1 and
                    ' goes to list 2, printed as 副食. 3, 0 or any other number falls to list 3,
                    ' which prints with a blank label.
                    Select Case intRyouriKbn
                        Case 0
                            intInzDiv = 1
                        Case 1
                            intInzDiv = 2
                        Case Else
                            intInzDiv = 3
                    End Select

                    ' Within each list, rows keep the order in which fncGetTblData returned them.
                    pri_ListKenshoku(intInzDiv).Add(astrTmp)
                Next
            End Using

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub

    Protected Overrides Function fncOvrGetDataTable() As System.Data.DataTable
        Try
            Dim strWhere As String = ""

            ' The filter on T_献立予定料理 is built from the stored school number, eda number and date
            ' range.
            strWhere = Me.pro_clsPrintFunc.fncGetSqlWhere("T_献立予定料理", pri_srtCdtn.srtSchool.intNo, _
                                                        pri_srtCdtn.srtEda.intNo, pri_srtCdtn.srtDate.strS, pri_srtCdtn.srtDate.strE)

            ' subOvrDataSet walks this returned table row by row.
            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_yti, , strWhere)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    Protected Overrides Sub subOvrHeadItemSet()
        Try
            Dim intRow As Integer = 1
            ' The title goes to column 3, row 1. The eda name, school name and print date share
            ' row 3, at columns 2, 11 and 14.
            Call subHeadItemSetTitle(3, intRow)
            intRow = 3
            Call subHeadItemSetItem(2, intRow, pri_srtCdtn.srtEda.strNm)
            Call subHeadItemSetItem(11, intRow, pri_srtCdtn.srtSchool.strNm)
            Call subHeadItemSetPrintDate(14, intRow)

            Call subHeadItemSetOuin_S(8, 1)

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' A new page begins whenever 献立日 differs from the previous row's. For dates A, A, B: the first
    ''' A writes the date and the check block with no page break, the second A only adds its dish,
    ''' and B calls subNewPage before writing its own date and block. A date that reappears after
    ''' another date starts a further page.
    ''' </summary>
    Protected Overrides Sub subOvrDataSet(ByVal prm_dt As System.Data.DataTable)

        Try
            Dim intRow As Integer
            Dim strData As String
            Dim strYoteiDateLast As String = ""

            Dim i As Integer
            For i = 0 To prm_dt.Rows.Count - 1

                Dim dr As DataRow = prm_dt.Rows(i)
                Dim strYoteiDate As String = dr("献立日").ToString

                If strYoteiDate <> strYoteiDateLast Then
                    If strYoteiDateLast <> "" Then
                        Call subNewPage("Sheet1")
                    End If
                    intRow = 3
                    strData = pro_clsDate.fncGetYmdJp(strYoteiDate, True, True)
                    ' Each page gets its formatted date in column 1, row 3.
                    Call subDataItemSet(1, intRow, strData)
                    Call subListDataKenshoku()
                    strYoteiDateLast = strYoteiDate
                End If

                strData = dr("料理名").ToString
                ' Dish names go down column 1 from pro_intRowCnt, which this loop advances by one
                ' per row. This method never resets it when the date changes.
                Call subDataItemSet(1, Me.pro_intRowCnt, strData)

                Me.pro_intRowCnt += 1

                ' A False result stops output early and leaves the rows already written.
                If fncPrgrsBarCountUp() = False Then
                    Exit Sub
                End If

            Next

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub

    ''' <summary>
    ''' Writes the non-empty lists from row 6 downward. Example: with 2 items in list 1 and 3 in
    ''' list 2, the groups fill rows 6–7 and 8–10. Column 3 is then merged over 6–7 and over 8–10.
    ''' </summary>
    Private Sub subListDataKenshoku()

        Try
            Dim intRow As Integer
            intRow = c_list.row_start_item

            For i As Integer = 1 To pri_ListKenshoku.Length - 1

                Dim intCnt As Integer = pri_ListKenshoku(i).Count

                If intCnt = 0 Then
                    Continue For
                End If

                Dim strData As String
                Select Case i
                    Case 1
                        strData = "主食"
                    Case 2
                        strData = "副食"
                    Case Else
                        strData = ""
                End Select
                ' The label is written only on the group's first row. The merge below stretches it
                ' over the rest of the group.
                Call subDataItemSet(3, intRow, strData)

                For Each astrKenshoku() As String In pri_ListKenshoku(i)
                    Call subDataItemSet(4, intRow, astrKenshoku(0))
                    Call subDataItemSet(5, intRow, astrKenshoku(1))
                    Call subDataItemSet(7, intRow, astrKenshoku(2))
                    Call subDataItemSet(12, intRow, astrKenshoku(3))
                    intRow += 1
                Next
                ' intRow has already moved one past the group, so intRow - 1 is the group's last
                ' row.
                Call subSetLineBottom(3, 3, intRow - 1)

                ' A one-entry group stays a single cell.
                If intCnt > 1 Then
                    Dim intS As Integer
                    Dim intE As Integer

                    intS = intRow - intCnt
                    intE = intRow - 1
                    Call subMergeCells(3, intS, 3, intE)
                End If

            Next

        Catch ex As clsShard.ThrowException
            Call ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                    System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try


    End Sub

    ''' <summary>
    ''' 検食
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetKenshokuInfo() As ArrayList()
        ' Returns the array itself, not a copy. Callers therefore see element 0 as Nothing, and
        ' any change they make reaches the lists this class prints.
        Return pri_ListKenshoku
    End Function


    ''' <summary>
    ''' 検索条件
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure srtCdtn
        ''' <summary>
        ''' Filled only by subSetCondition. School and eda each carry a number and a name; the date
        ''' member carries start and end strings.
        ''' </summary>
        Dim srtSchool As CdtnSub_No
        Dim srtEda As CdtnSub_No
        Dim srtDate As CdtnSub_RangeDt
    End Structure

End Class

''' <summary>
''' Only forwards the form to the clsPrintKenshoku constructor, so it prints exactly as its base
''' does.
''' </summary>
Public Class clsPrintKenshoku_1 'モック用
    Inherits clsPrintKenshoku

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub

End Class
