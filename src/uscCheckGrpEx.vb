Imports System.ComponentModel

''' <summary>
''' Shows up to twenty check boxes in a flow panel, fills their titles and integer values from a
''' table according to the chosen kind, and returns the checked entries as values or titles. Each
''' box's Text, its pri_chkBtnVisible flag (derived from the title) and its pri_chkBtnVal entry are
''' kept in step by the numbered title and value properties, which subSetTitle, subSetVal and
''' subSetChecked reach by a one-based number. subSetInit runs subCreateChk to clear and reload the
''' boxes, then checks those whose values match the caller's list. Both getters share
''' subGetCheckedValue, and every later Checked change raises two events with a zero-based index.
''' </summary>
Public Class uscCheckGrpEx
    Inherits uscBaseOrg

    ''' <summary>
    ''' This must stay equal to the twenty designer boxes and the literal 0 To 19 loops in this
    ''' class. Changing one without the others breaks the arrays.
    ''' </summary>
    Private Const pri_conBtnMaxCnt As Integer = 20

    ''' <summary>
    ''' With the default any, the kind setter changes nothing and subCreateChk loads no data.
    ''' </summary>
    Private Const pri_conChkKind As clsEnum.e_chk_kind = clsEnum.e_chk_kind.any 'デフォルト

    ''' <summary>
    ''' Width and height are kept as text so that pri_conBtnSizeStr can serve as the designer
    ''' default of Prp_BtnSize, while the constructor parses these two strings. All three constants
    ''' must therefore describe the same size, here 120 by 23, or the designer will treat the
    ''' constructed size as a changed value.
    ''' </summary>
    Private Const pri_conBtnSizeWidth As String = "120"
    Private Const pri_conBtnSizeHeight As String = "23"
    Private Const pri_conBtnSizeStr As String = "120, 23"
    Private Const pri_conBtnHeight As Integer = 23
    ''' <summary>
    ''' Left padding given to the flow panel by the constructor and also the designer default of
    ''' Prp_PaddingLeft, so the two stay equal.
    ''' </summary>
    Private Const pri_conPaddingLeft As Integer = 18

    ''' <summary>
    ''' Default titles for the twenty boxes, used by the constructor and as the designer defaults of
    ''' Prp_BtnTitle1 to Prp_BtnTitle20. A non-empty title makes its box visible, so after
    ''' construction only boxes 1 to 3 show, as Chk1, Chk2 and Chk3.
    ''' </summary>
    Private Const pri_conBtnTitle1 As String = "Chk1"
    Private Const pri_conBtnTitle2 As String = "Chk2"
    Private Const pri_conBtnTitle3 As String = "Chk3"
    Private Const pri_conBtnTitle4 As String = ""
    Private Const pri_conBtnTitle5 As String = ""
    Private Const pri_conBtnTitle6 As String = ""
    Private Const pri_conBtnTitle7 As String = ""
    Private Const pri_conBtnTitle8 As String = ""
    Private Const pri_conBtnTitle9 As String = ""
    Private Const pri_conBtnTitle10 As String = ""
    Private Const pri_conBtnTitle11 As String = ""
    Private Const pri_conBtnTitle12 As String = ""
    Private Const pri_conBtnTitle13 As String = ""
    Private Const pri_conBtnTitle14 As String = ""
    Private Const pri_conBtnTitle15 As String = ""
    Private Const pri_conBtnTitle16 As String = ""
    Private Const pri_conBtnTitle17 As String = ""
    Private Const pri_conBtnTitle18 As String = ""
    Private Const pri_conBtnTitle19 As String = ""
    Private Const pri_conBtnTitle20 As String = ""

    'デフォルト
    Private Const pri_conBtnChecked As Boolean = False
    ''' <summary>
    ''' Every box starts with this value, and fncSetChkData resets each box to it before a reload.
    ''' Right after construction boxes 1 to 3 are visible and all hold 0, so fncGetIndexByVal(0)
    ''' returns 3, the highest matching box.
    ''' </summary>
    Private Const pri_conBtnVal As Integer = 0
    ''' <summary>
    ''' Default for Prp_BtnEvtRaise; the constructor assigns it, and the property setter stores it
    ''' and repaints.
    ''' </summary>
    Private Const pri_conBtnEvtRaise As Boolean = False

    'デフォルト
    Private Const pri_conSpaceSizeWidth As String = "0"
    Private Const pri_conSpaceSizeHeight As String = "0"
    ''' <summary>
    ''' Built from the two parts above, so the designer default of Prp_SpaceSize reads 0, 0. A zero
    ''' in either dimension makes the Prp_SpaceSize setter hide the spacer panels instead of sizing
    ''' them.
    ''' </summary>
    Private Const pri_conSpaceSizeStr As String = pri_conSpaceSizeWidth & ", " & pri_conSpaceSizeHeight

    'デフォルト
    Private Const pri_conBorderLineVisible As Boolean = False

    ''' <summary>
    ''' Designer default for Prp_FlowDirection and the value the constructor assigns near its end,
    ''' after the kind has already been applied.
    ''' </summary>
    Private Const pri_conFlowDirection As FlowDirection = FlowDirection.LeftToRight

    ''' <summary>
    ''' The twenty designer boxes in display order. Position ii in this array, in pri_chkBtnVal and
    ''' in pri_chkBtnVisible refers to the same box, which is box number ii + 1 in the one-based
    ''' methods.
    ''' </summary>
    Private pri_chkBtn As chkCheckBox()
    ''' <summary>
    ''' Integer value carried by each box. It is written by the constructor's reset and by the
    ''' Prp_BtnValN setters, and read by subGetCheckedValue, fncGetIndexByVal and subSetInit.
    ''' </summary>
    Private pri_chkBtnVal As Integer()
    ''' <summary>
    ''' True when the box has a non-empty title. subBtnVisible copies it into each box's Visible,
    ''' and the reading methods skip boxes where it is False.
    ''' </summary>
    Private pri_chkBtnVisible As Boolean()

    Private pri_blnLoadFlg As Boolean

    ''' <summary>
    ''' Order matters here: the designer must create the boxes before they are gathered into
    ''' pri_chkBtn, the arrays must exist before any property setter writes into them, and the
    ''' CheckedChanged handlers are attached last.
    ''' </summary>
    Public Sub New()
        pri_blnLoadFlg = True
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        pri_chkBtn = New chkCheckBox() {Me.chkBtn1, Me.chkBtn2, Me.chkBtn3, Me.chkBtn4, Me.chkBtn5, _
            Me.chkBtn6, Me.chkBtn7, Me.chkBtn8, Me.chkBtn9, Me.chkBtn10, _
            Me.chkBtn11, Me.chkBtn12, Me.chkBtn13, Me.chkBtn14, Me.chkBtn15, _
            Me.chkBtn16, Me.chkBtn17, Me.chkBtn18, Me.chkBtn19, chkBtn20}
        ' The visibility and value arrays must exist before any title or value property is set,
        ' since those setters write into them.
        ReDim pri_chkBtnVisible(pri_conBtnMaxCnt - 1)
        ReDim pri_chkBtnVal(pri_conBtnMaxCnt - 1)
        ' 19 is pri_conBtnMaxCnt - 1.
        For ii As Integer = 0 To 19
            ' ReDim already leaves both arrays at False and 0; the loop assigns the same defaults
            ' explicitly, so every box starts hidden with value 0 until the title setters below
            ' run.
            pri_chkBtnVisible(ii) = False
            pri_chkBtnVal(ii) = 0
        Next
        '初期値設定
        Prp_ChkKind = pri_conChkKind
        ' The string constants must stay plain integer text, or Parse throws during construction.
        ' This resizes every box from the designer's 85x28 to 120x23.
        Prp_BtnSize = New Size(Integer.Parse(pri_conBtnSizeWidth), _
            Integer.Parse(pri_conBtnSizeHeight))
        Prp_PaddingLeft = pri_conPaddingLeft
        ' Each title setter also reapplies the Visible state of all twenty boxes, so after these
        ' twenty calls boxes 1 to 3 show and boxes 4 to 20 are hidden.
        Prp_BtnTitle1 = pri_conBtnTitle1
        Prp_BtnTitle2 = pri_conBtnTitle2
        Prp_BtnTitle3 = pri_conBtnTitle3
        Prp_BtnTitle4 = pri_conBtnTitle4
        Prp_BtnTitle5 = pri_conBtnTitle5
        Prp_BtnTitle6 = pri_conBtnTitle6
        Prp_BtnTitle7 = pri_conBtnTitle7
        Prp_BtnTitle8 = pri_conBtnTitle8
        Prp_BtnTitle9 = pri_conBtnTitle9
        Prp_BtnTitle10 = pri_conBtnTitle10
        Prp_BtnTitle11 = pri_conBtnTitle11
        Prp_BtnTitle12 = pri_conBtnTitle12
        Prp_BtnTitle13 = pri_conBtnTitle13
        Prp_BtnTitle14 = pri_conBtnTitle14
        Prp_BtnTitle15 = pri_conBtnTitle15
        Prp_BtnTitle16 = pri_conBtnTitle16
        Prp_BtnTitle17 = pri_conBtnTitle17
        Prp_BtnTitle18 = pri_conBtnTitle18
        Prp_BtnTitle19 = pri_conBtnTitle19
        Prp_BtnTitle20 = pri_conBtnTitle20

        ' Applied to every box, including the hidden ones 4 to 20, so no hidden box starts checked
        ' and then counts in the results once it later receives a title.
        Prp_BtnChecked1 = pri_conBtnChecked
        Prp_BtnChecked2 = pri_conBtnChecked
        Prp_BtnChecked3 = pri_conBtnChecked
        Prp_BtnChecked4 = pri_conBtnChecked
        Prp_BtnChecked5 = pri_conBtnChecked
        Prp_BtnChecked6 = pri_conBtnChecked
        Prp_BtnChecked7 = pri_conBtnChecked
        Prp_BtnChecked8 = pri_conBtnChecked
        Prp_BtnChecked9 = pri_conBtnChecked
        Prp_BtnChecked10 = pri_conBtnChecked
        Prp_BtnChecked11 = pri_conBtnChecked
        Prp_BtnChecked12 = pri_conBtnChecked
        Prp_BtnChecked13 = pri_conBtnChecked
        Prp_BtnChecked14 = pri_conBtnChecked
        Prp_BtnChecked15 = pri_conBtnChecked
        Prp_BtnChecked16 = pri_conBtnChecked
        Prp_BtnChecked17 = pri_conBtnChecked
        Prp_BtnChecked18 = pri_conBtnChecked
        Prp_BtnChecked19 = pri_conBtnChecked
        Prp_BtnChecked20 = pri_conBtnChecked

        ' Goes through the properties rather than only the array, so both _Prp_BtnValN and
        ' pri_chkBtnVal hold 0 for every box.
        Prp_BtnVal1 = pri_conBtnVal
        Prp_BtnVal2 = pri_conBtnVal
        Prp_BtnVal3 = pri_conBtnVal
        Prp_BtnVal4 = pri_conBtnVal
        Prp_BtnVal5 = pri_conBtnVal
        Prp_BtnVal6 = pri_conBtnVal
        Prp_BtnVal7 = pri_conBtnVal
        Prp_BtnVal8 = pri_conBtnVal
        Prp_BtnVal9 = pri_conBtnVal
        Prp_BtnVal10 = pri_conBtnVal
        Prp_BtnVal11 = pri_conBtnVal
        Prp_BtnVal12 = pri_conBtnVal
        Prp_BtnVal13 = pri_conBtnVal
        Prp_BtnVal14 = pri_conBtnVal
        Prp_BtnVal15 = pri_conBtnVal
        Prp_BtnVal16 = pri_conBtnVal
        Prp_BtnVal17 = pri_conBtnVal
        Prp_BtnVal18 = pri_conBtnVal
        Prp_BtnVal19 = pri_conBtnVal
        Prp_BtnVal20 = pri_conBtnVal

        ' This runs after Prp_ChkKind, so in the constructor it replaces the flow direction the
        ' kind setter chose. With a kind other than any as default, that kind's direction would be
        ' lost here.
        Prp_FlowDirection = pri_conFlowDirection

        ' The font size has no constant of its own; this value must stay equal to the DefaultValue
        ' on Prp_FlpFontSize, or the designer will treat the constructed font size as a changed
        ' value.
        Prp_FlpFontSize = clsEnum.e_font_size.fontsize_12
        Prp_BtnEvtRaise = pri_conBtnEvtRaise

        ' Uses pri_chkBtn.Length, so this loop covers exactly the boxes gathered at the start of
        ' the constructor.
        For ii As Integer = 0 To pri_chkBtn.Length - 1
            ' A size of 0,0 means no minimum or maximum, so Prp_BtnSize can set any size.
            pri_chkBtn(ii).MinimumSize = New Size(0, 0)
            pri_chkBtn(ii).MaximumSize = New Size(0, 0)

            ' The handler is attached only after every default has been assigned, so the
            ' constructor's own Checked changes raise no events. Any later Checked change raises
            ' both events, including the resets and checks done by subSetInit.
            AddHandler pri_chkBtn(ii).CheckedChanged, AddressOf chkCheckedChanged
        Next
    End Sub

    '============================================================================
    '操作系イベント
    '============================================================================
    ''' <summary>
    '''  選択内容が変更された場合に発生
    ''' </summary>
    Public Event evtCheckedChanged(ByVal prm_Index As Integer)

    ''' <summary>
    ''' Raised right after evtCheckedChanged for the same change and with the same index, for
    ''' handlers that need to know which group control reported it.
    ''' </summary>
    Public Event evtCheckedChangedSender(ByVal sender As Object, ByVal prm_Index As Integer)

    ''' <summary>
    ''' The handler is attached only to boxes in pri_chkBtn, so the sender is always found.
    ''' </summary>
    Private Sub chkCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intSenderNum As Integer = 0

        For intSenderNum = 0 To pri_chkBtn.Length - 1
            ' The index raised by both events is zero-based (first box is 0), while subSetChecked,
            ' subBtnEnable and fncGetIndexByVal use one-based numbers (first box is 1). Add 1
            ' before passing an event index back into those methods.
            If Me.pri_chkBtn(intSenderNum).Equals(sender) Then
                Exit For
            End If
        Next
        ' Both events fire when a box is unchecked as well as when it is checked, so handlers must
        ' read the box state, for example through fncGetCheckedVal, to tell which happened. A
        ' click on box 3 raises both events with index 2.
        RaiseEvent evtCheckedChanged(intSenderNum)
        ' This event passes the user control itself, not the check box, as sender.
        RaiseEvent evtCheckedChangedSender(Me, intSenderNum)
    End Sub

    '親クラスから、オーバーライドされるメソッド
    Protected Overrides Sub subSetFontSize(ByVal prm_value As clsEnum.e_font_size)
        ' Calls to subSetFontSize made through the base type land here and are passed on unchanged
        ' to subSetFontSizeEx.
        subSetFontSizeEx(prm_value)
    End Sub

    '============================================================================
    '取得
    '============================================================================
    Public Function fncGetCheckedVal(Optional ByVal prm_blnMsg As Boolean = False, _
            Optional ByVal prm_title As String = "") As Integer()
        ' ThrowException gets this method's name added via subAddKeiro and is rethrown. Any other
        ' exception is wrapped with the class and method name.
        Try
            ' Both arrays start empty only so that they are defined; subGetCheckedValue replaces
            ' them through ByRef. With boxes 1 and 3 checked and holding the values 10 and 30,
            ' this returns {10, 30}.
            Dim intRet As Integer() = New Integer() {}
            Dim strRet As String() = New String() {}
            ' Both results are always built; only the integer values are returned here.
            Call subGetCheckedValue(intRet, strRet, prm_blnMsg, prm_title)

            Return intRet
        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Same path as fncGetCheckedVal, returning the Text of each counted box instead of its value.
    ''' With boxes 1 and 3 checked and titled A and C, the result is {"A", "C"}.
    ''' </summary>
    Public Function fncGetCheckedNm(Optional ByVal prm_blnMsg As Boolean = False, _
            Optional ByVal prm_title As String = "") As String()
        Try
            Dim intRet As Integer() = New Integer() {}
            Dim strRet As String() = New String() {}
            ' Both results are always built; only the box titles are returned here.
            Call subGetCheckedValue(intRet, strRet, prm_blnMsg, prm_title)

            Return strRet
        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    ''' <summary>
    ''' Fills both results in one pass, so the value at position k and the title at position k
    ''' always belong to the same box. The ByRef parameters are overwritten only after the loop and
    ''' the optional message finish, so on an exception the caller's arrays keep what they held.
    ''' </summary>
    Private Sub subGetCheckedValue(ByRef prm_intVal As Integer(), _
    ByRef prm_strNm As String(), _
    Optional ByVal prm_blnMsg As Boolean = False, _
            Optional ByVal prm_title As String = "")
        Try
            ' An upper bound of -1 gives a zero-length array. When nothing is checked, both
            ' results are empty arrays, never Nothing.
            Dim arrVal(-1) As Integer
            Dim arrStr(-1) As String
            ' Counts the boxes taken so far and is also the next free slot in both arrays.
            Dim intIdx As Integer = 0
            For ii As Integer = 0 To 19
                ' Only boxes with a non-empty title count, even if a hidden box is still checked.
                ' Results follow box order 1 to 20, and the value and name arrays stay
                ' index-aligned.
                If pri_chkBtnVisible(ii) And pri_chkBtn(ii).Checked Then
                    ' Each hit grows both arrays by one with ReDim Preserve, which copies the
                    ' existing elements; with at most twenty boxes the copies stay small.
                    ReDim Preserve arrVal(intIdx)
                    ReDim Preserve arrStr(intIdx)
                    arrVal(intIdx) = pri_chkBtnVal(ii)
                    arrStr(intIdx) = pri_chkBtn(ii).Text
                    intIdx += 1
                End If
            Next

            ' The warning appears only when the caller asks for it and nothing is checked. The
            ' Yes/No answer is not used here; the empty arrays are returned either way.
            If prm_blnMsg And intIdx = 0 Then
                Dim strLabel As String = Me.Prp_LblTitle.Replace(" ", "").Replace(ChrW(12288), "")
                Call clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_selected, prm_title, "", MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, strLabel, False)
            End If

            prm_intVal = arrVal
            prm_strNm = arrStr
        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' 引数で指定された値をもつチェックボックスのインデックスを返します
    ''' </summary>
    ''' <param name="prm_intVal">チェックボックスが持つ値</param>
    ''' <returns>取得したチェックボックスのインデックス</returns>
    Public Function fncGetIndexByVal(ByVal prm_intVal As Integer) As Integer
        ' Example: with boxes 2 and 5 both visible and holding 7, the loop first sets 2, then
        ' overwrites it with 5, which is returned.
        Dim intIdx As Integer = -1
        ' The loop does not stop at the first match. With duplicate values among visible boxes,
        ' the highest index wins. Hidden boxes are ignored, and -1 means no visible box holds the
        ' value.
        For ii As Integer = 0 To 19
            ' And does not short-circuit, so both conditions are evaluated for every box; both are
            ' plain array reads, so this has no side effects.
            If pri_chkBtnVisible(ii) And pri_chkBtnVal(ii) = prm_intVal Then
                ' The returned index is one-based, matching subSetChecked and subBtnEnable.
                intIdx = ii + 1
            End If
        Next
        Return intIdx
    End Function

    '============================================================================
    '設定
    '============================================================================
    Public Sub subBtnEnable(ByVal prm_intIdx As Integer, Optional ByVal prm_blnEnable As Boolean = True)
        ' Out-of-range numbers are ignored instead of raising an error.
        If prm_intIdx < 1 Or prm_intIdx > pri_conBtnMaxCnt Then
            Exit Sub
        End If
        ' Disabling keeps the box's title, value and check mark. A disabled box that is checked
        ' still appears in fncGetCheckedVal and fncGetCheckedNm, since those look only at
        ' visibility and Checked.
        pri_chkBtn(prm_intIdx - 1).Enabled = prm_blnEnable
    End Sub

    ''' <summary>
    ''' Reload first, then apply checks: fncSetChkData clears every check mark, which would undo
    ''' checks made before it. For a kind other than all or withoutZenjitu nothing is cleared, so
    ''' existing check marks remain and the listed values are checked in addition.
    ''' </summary>
    Public Sub subSetInit(ByVal prm_Key As clsShard.srtPrmKey, Optional ByVal prm_intCheckedVal As Integer() = Nothing)
        Call subCreateChk(prm_Key)

        ' With Nothing or an empty array, only the options are loaded and nothing is checked.
        If Not IsNothing(prm_intCheckedVal) AndAlso prm_intCheckedVal.Length > 0 Then

            ' Example: with rows giving boxes 1 to 3 the values 1, 2 and 3, and prm_intCheckedVal
            ' = {3, 9}, box 3 is checked and 9 matches nothing, which raises no error.
            For ii As Integer = 0 To prm_intCheckedVal.Length - 1
                ' Only the first twenty requested values are applied; any further ones are dropped
                ' by leaving the method.
                If ii >= pri_conBtnMaxCnt Then
                    ' With 25 requested values, entries 21 to 25 are never compared, even if some
                    ' of the first twenty matched nothing.
                    Exit Sub
                End If
                ' Every visible box whose value matches is checked, so duplicate values in the
                ' table check several boxes.
                For jj As Integer = 0 To 19
                    ' A box hidden because its row had an empty title is never checked, even when
                    ' its value matches.
                    If pri_chkBtnVisible(jj) Then
                        If pri_chkBtnVal(jj) = prm_intCheckedVal(ii) Then
                            ' Goes through the public one-based setter, so both events are raised
                            ' for each box that changes from unchecked to checked; a box that is
                            ' already checked raises nothing.
                            subSetChecked(jj + 1, True)
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Chooses what to load from Prp_ChkKind at call time, so the kind must be set before
    ''' subSetInit; changing it afterwards alters only the caption, direction and placeholders until
    ''' the next subSetInit.
    ''' </summary>
    Private Sub subCreateChk(ByVal prm_Key As clsShard.srtPrmKey)
        Try
            Dim strWhere As String = ""
            ' The flag is True from construction until a load completes. If the load throws, the
            ' exception leaves it True.
            pri_blnLoadFlg = True

            ' Only all and withoutZenjitu load data. For any other kind, the boxes keep their
            ' current titles, and the flag is still cleared.
            Select Case Prp_ChkKind
                Case clsEnum.e_chk_kind.all
                    ' Loads m_timekbn rows with no where text, using 時間区分 as each box's value and
                    ' 時間区分名正式 as its title.
                    Call fncSetChkData(clsEnum.e_data_kind.m_timekbn, _
                        "時間区分", "時間区分名正式", "")
                ' withoutZenjitu restricts the rows with a filter on the value column; the three
                ' allowed values come from clsEnum.e_time_kbn.
                Case clsEnum.e_chk_kind.withoutZenjitu
                    ' The filter lists the three time values as numbers. It uses the column name
                    ' 時間区分, the same column that supplies each box's value.
                    strWhere = "時間区分 IN ({0}, {1}, {2})"
                    ' Each enum member converts implicitly to its numeric text here, which
                    ' Integer.Parse turns back into a number, so the filter holds three integers
                    ' rather than member names.
                    strWhere = String.Format(strWhere, Integer.Parse(clsEnum.e_time_kbn.Lunch), _
                        Integer.Parse(clsEnum.e_time_kbn.Dinner), _
                        Integer.Parse(clsEnum.e_time_kbn.NextDay_Lunch))

                    Call fncSetChkData(clsEnum.e_data_kind.m_timekbn, _
                        "時間区分", "時間区分名正式", strWhere)
            End Select

            ' Reached only when the load did not throw.
            pri_blnLoadFlg = False
        Catch exThrow As clsShard.ThrowException
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    ''' <summary>
    ''' prm_strItemVal and prm_strItemTitle name the columns read from each row; the first must hold
    ''' integers, while the second may hold anything ToString can turn into text.
    ''' </summary>
    Private Function fncSetChkData(ByVal prm_gyoumu_kind As clsEnum.e_data_kind, _
        ByVal prm_strItemVal As String, ByVal prm_strItemTitle As String, _
        Optional ByVal prm_strWhere As String = "") As Boolean
        Try
            Dim blnRet As Boolean = False

            ' A new clsDbMain is created for each load and is not kept between calls.
            Dim clsDB As New clsDbMain
            Dim intCheckedVal(pri_conBtnMaxCnt - 1) As Integer

            ' Values, check marks and titles of all twenty boxes are cleared before the query. An
            ' empty or failing query therefore leaves every value 0 and every box unchecked. Boxes
            ' without a returned row keep an empty title and stay hidden.
            For ii As Integer = 1 To pri_conBtnMaxCnt
                ' Unchecking a box that was checked raises both events, so handlers see one event
                ' per previously checked box during a reload, before the new titles and values are
                ' in place.
                Call subSetVal(ii, 0)
                Call subSetChecked(ii, False)
                ' Each empty title hides its box and reruns subBtnVisible, so the clear alone
                ' refreshes the Visible state of all twenty boxes twenty times.
                Call subSetTitle(ii, "")
            Next

            ' prm_strWhere is passed through unchanged; the all kind passes an empty string.
            Dim dt As DataTable = clsDB.fncGetTblData(prm_gyoumu_kind, "", prm_strWhere, "", "", "", clsEnum.e_db_kind.none)
            Try

                If dt.Rows.Count > 0 Then
                    For ii As Integer = 0 To dt.Rows.Count - 1
                        ' Rows beyond the twentieth are ignored, because there is no box to hold
                        ' them.
                        If ii >= pri_conBtnMaxCnt Then Exit For

                        ' Row ii fills box ii + 1, so the table's row order decides the box order:
                        ' the first row becomes box 1, the second box 2.
                        Dim drData As DataRow = dt.Rows(ii)

                        ' The value column must convert to an integer. A null or non-numeric value
                        ' throws, and the exception leaves this method as a ThrowException.
                        Call subSetVal(ii + 1, Integer.Parse(drData(prm_strItemVal)))
                        ' A DBNull title becomes an empty string through ToString, which hides
                        ' that box even though its value was set, so the reading methods and
                        ' subSetInit skip it.
                        Call subSetTitle(ii + 1, drData(prm_strItemTitle).ToString())

                    Next
                    ' True only when at least one row was returned.
                    blnRet = True
                End If
            Finally
                ' The table is disposed even when filling the boxes throws.
                If Not IsNothing(dt) Then
                    dt.Dispose()
                End If
            End Try

            Return blnRet

        Catch exThrow As clsShard.ThrowException
            ' Because each method on this path adds itself on the way out, a failed query reaches
            ' the caller of subSetInit with fncSetChkData and then subCreateChk appended in turn;
            ' subSetInit has no handler and adds nothing.
            exThrow.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, _
                System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    '******************************************************
    'プロパティサブルーチン
    '******************************************************
    Private Sub subBtnVisible()
        For ii As Integer = 0 To 19
            ' Visibility always comes from pri_chkBtnVisible, so every title change refreshes all
            ' twenty boxes.
            pri_chkBtn(ii).Visible = pri_chkBtnVisible(ii)
        Next
    End Sub

    ''' <summary>
    ''' intIndex is zero-based here, unlike subSetTitle. Only the title setters call this, each
    ''' passing its own fixed slot, such as 0 from Prp_BtnTitle1.
    ''' </summary>
    Private Sub subSetBtnText(ByVal value As String, ByVal intIndex As Integer)
        ' The box Text is written first; the visibility flag set next only takes effect when
        ' subBtnVisible runs, which every title setter calls right after this method.
        pri_chkBtn(intIndex).Text = value
        ' An empty title (or Nothing, which compares equal to "") hides the box. A hidden box is
        ' also left out of results, lookups and subSetInit.
        pri_chkBtnVisible(intIndex) = IIf(value = "", False, True)
    End Sub

    ''' <summary>
    ''' chkBtn is passed ByRef, but this method only sets a property on it and never reassigns the
    ''' reference.
    ''' </summary>
    Private Sub subSetBtnChecked(ByVal value As Boolean, ByRef chkBtn As chkCheckBox)
        ' Setting Checked raises CheckedChanged only when the value actually changes.
        chkBtn.Checked = value
    End Sub

    ''' <summary>
    ''' Maps box number n to Prp_BtnTitleN: subSetTitle(4, "X") sets Prp_BtnTitle4, which writes box
    ''' 4's text and shows the box.
    ''' </summary>
    Private Sub subSetTitle(ByVal prm_intIdx As Integer, ByVal prm_strTitle As String)
        ' One-based index; out-of-range numbers are ignored.
        Select Case prm_intIdx - 1
            ' Case 0 matches prm_intIdx 1, so each case number is one less than the box number it
            ' serves.
            Case 0
                Prp_BtnTitle1 = prm_strTitle
            Case 1
                Prp_BtnTitle2 = prm_strTitle
            Case 2
                Prp_BtnTitle3 = prm_strTitle
            Case 3
                Prp_BtnTitle4 = prm_strTitle
            Case 4
                Prp_BtnTitle5 = prm_strTitle
            Case 5
                Prp_BtnTitle6 = prm_strTitle
            Case 6
                Prp_BtnTitle7 = prm_strTitle
            Case 7
                Prp_BtnTitle8 = prm_strTitle
            Case 8
                Prp_BtnTitle9 = prm_strTitle
            Case 9
                Prp_BtnTitle10 = prm_strTitle
            Case 10
                Prp_BtnTitle11 = prm_strTitle
            Case 11
                Prp_BtnTitle12 = prm_strTitle
            Case 12
                Prp_BtnTitle13 = prm_strTitle
            Case 13
                Prp_BtnTitle14 = prm_strTitle
            Case 14
                Prp_BtnTitle15 = prm_strTitle
            Case 15
                Prp_BtnTitle16 = prm_strTitle
            Case 16
                Prp_BtnTitle17 = prm_strTitle
            Case 17
                Prp_BtnTitle18 = prm_strTitle
            Case 18
                Prp_BtnTitle19 = prm_strTitle
            Case 19
                Prp_BtnTitle20 = prm_strTitle
        End Select
    End Sub

    ''' <summary>
    ''' The only public setter for a single check mark. It reaches the Prp_BtnCheckedN properties,
    ''' so one call both updates the box and, when the state flips, raises both events.
    ''' </summary>
    Public Sub subSetChecked(ByVal prm_intIdx As Integer, ByVal prm_blnChecked As Boolean)
        ' Indexes are one-based. A number outside 1 to 20 matches no case and does nothing.
        Select Case prm_intIdx - 1
            Case 0
                Prp_BtnChecked1 = prm_blnChecked
            Case 1
                Prp_BtnChecked2 = prm_blnChecked
            Case 2
                Prp_BtnChecked3 = prm_blnChecked
            Case 3
                Prp_BtnChecked4 = prm_blnChecked
            Case 4
                Prp_BtnChecked5 = prm_blnChecked
            Case 5
                Prp_BtnChecked6 = prm_blnChecked
            Case 6
                Prp_BtnChecked7 = prm_blnChecked
            Case 7
                Prp_BtnChecked8 = prm_blnChecked
            Case 8
                Prp_BtnChecked9 = prm_blnChecked
            Case 9
                Prp_BtnChecked10 = prm_blnChecked
            Case 10
                Prp_BtnChecked11 = prm_blnChecked
            Case 11
                Prp_BtnChecked12 = prm_blnChecked
            Case 12
                Prp_BtnChecked13 = prm_blnChecked
            Case 13
                Prp_BtnChecked14 = prm_blnChecked
            Case 14
                Prp_BtnChecked15 = prm_blnChecked
            Case 15
                Prp_BtnChecked16 = prm_blnChecked
            Case 16
                Prp_BtnChecked17 = prm_blnChecked
            Case 17
                Prp_BtnChecked18 = prm_blnChecked
            Case 18
                Prp_BtnChecked19 = prm_blnChecked
            Case 19
                Prp_BtnChecked20 = prm_blnChecked
        End Select
    End Sub

    ''' <summary>
    ''' subSetVal(2, 40) goes through Prp_BtnVal2, storing 40 in _Prp_BtnVal2 and in
    ''' pri_chkBtnVal(1); the box's title and check mark are left alone.
    ''' </summary>
    Private Sub subSetVal(ByVal prm_intIdx As Integer, ByVal prm_intVal As Integer)
        ' One-based index; out-of-range numbers are ignored.
        Select Case prm_intIdx - 1
            Case 0
                Prp_BtnVal1 = prm_intVal
            Case 1
                Prp_BtnVal2 = prm_intVal
            Case 2
                Prp_BtnVal3 = prm_intVal
            Case 3
                Prp_BtnVal4 = prm_intVal
            Case 4
                Prp_BtnVal5 = prm_intVal
            Case 5
                Prp_BtnVal6 = prm_intVal
            Case 6
                Prp_BtnVal7 = prm_intVal
            Case 7
                Prp_BtnVal8 = prm_intVal
            Case 8
                Prp_BtnVal9 = prm_intVal
            Case 9
                Prp_BtnVal10 = prm_intVal
            Case 10
                Prp_BtnVal11 = prm_intVal
            Case 11
                Prp_BtnVal12 = prm_intVal
            Case 12
                Prp_BtnVal13 = prm_intVal
            Case 13
                Prp_BtnVal14 = prm_intVal
            Case 14
                Prp_BtnVal15 = prm_intVal
            Case 15
                Prp_BtnVal16 = prm_intVal
            Case 16
                Prp_BtnVal17 = prm_intVal
            Case 17
                Prp_BtnVal18 = prm_intVal
            Case 18
                Prp_BtnVal19 = prm_intVal
            Case 19
                Prp_BtnVal20 = prm_intVal
        End Select
    End Sub

    '============================================================================
    'プロパティ
    '============================================================================
    Private _Prp_ChkKind As clsEnum.e_chk_kind
    ''' <summary>
    ''' チェックの構成要素による種類
    ''' </summary>
    <Description("チェックボックスの種類を取得・設定します。"), _
        DefaultValue(clsEnum.e_chk_kind.any)> _
    Public Property Prp_ChkKind() As clsEnum.e_chk_kind
        Get
            Return _Prp_ChkKind
        End Get
        Set(ByVal value As clsEnum.e_chk_kind)
            ' For any kind outside the two cases, strTitle stays empty and intMax stays 0, which
            ' turns both later steps off.
            Dim strTitle As String = ""
            Dim intMax As Integer = 0

            ' Only all and withoutZenjitu change the caption, the flow direction and placeholder
            ' titles. For other kinds, only the stored kind changes.
            Select Case value
                Case clsEnum.e_chk_kind.all
                    strTitle = "時　間"
                    ' Set through the property so the stored direction matches the panel.
                    Prp_FlowDirection = FlowDirection.TopDown
                    ' Seven placeholder titles "Chk1" to "Chk7" make boxes 1 to 7 visible before
                    ' data arrives. The loaded rows then replace those titles.
                    intMax = 7

                ' withoutZenjitu shows three placeholder boxes side by side under the same
                ' caption.
                Case clsEnum.e_chk_kind.withoutZenjitu
                    strTitle = "時　間"
                    Prp_FlowDirection = FlowDirection.LeftToRight
                    ' Three placeholders, matching the three values in the filter built by
                    ' subCreateChk.
                    intMax = 3
            End Select
            ' The caption goes to the base class's Prp_LblTitle, the same text subGetCheckedValue
            ' later strips of spaces for its warning.
            If strTitle.Length > 0 Then
                Prp_LblTitle = strTitle
            End If
            ' Placeholders are written only for boxes 1 to intMax, and higher boxes keep their
            ' titles: switching from all to withoutZenjitu rewrites boxes 1 to 3 but leaves Chk4
            ' to Chk7 showing until subCreateChk clears them.
            If intMax > 0 Then
                For iindx As Integer = 1 To intMax
                    Call subSetTitle(iindx, "Chk" & iindx)
                Next
            End If

            ' The kind is stored after the side effects, and subCreateChk reads it later to choose
            ' the query; setting the kind alone loads nothing.
            _Prp_ChkKind = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnSize As Size
    <Description(""), _
        DefaultValue(GetType(Size), pri_conBtnSizeStr)> _
    Public Property Prp_BtnSize() As Size
        Get
            Return _Prp_BtnSize
        End Get
        Set(ByVal value As Size)
            ' Every control whose name does not start with "pnl" gets the new size. Names shorter
            ' than three characters would make Substring throw.
            For Each ctl As Control In flpFlpPnl.Controls
                'パネル以外はサイズ変更
                '生コードで修正
                Dim strPnl As String = ctl.Name.Substring(0, 3)
                ' Spacer panels named with pnl keep their own size, which Prp_SpaceSize controls;
                ' every other control in the panel, including the twenty boxes, is resized.
                If strPnl <> "pnl" Then
                    ctl.Size = value
                End If
            Next

            ' Only controls already in the panel are resized; the stored size is not reapplied
            ' later.
            _Prp_BtnSize = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The designer default 18 matches the constructor's assignment, so an unchanged padding is not
    ''' written into a form's designer code.
    ''' </summary>
    Private _Prp_PaddingLeft As Integer
    <Description(""), _
        DefaultValue(pri_conPaddingLeft)> _
    Public Property Prp_PaddingLeft() As Integer
        Get
            Return _Prp_PaddingLeft
        End Get
        Set(ByVal value As Integer)
            _Prp_PaddingLeft = value
            ' Only the left side is padded; the other sides are set to zero.
            Me.flpFlpPnl.Padding = New System.Windows.Forms.Padding(value, 0, 0, 0)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Each of the twenty title properties follows the same steps: store the text, write it to the
    ''' box and its visibility flag at a fixed slot, then reapply visibility to all boxes. An empty
    ''' string hides the box but leaves its value and check mark unchanged.
    ''' </summary>
    Private _Prp_BtnTitle1 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle1)> _
    Public Property Prp_BtnTitle1() As String
        Get
            Return _Prp_BtnTitle1
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle1 = value
            subSetBtnText(value, 0)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Same steps as Prp_BtnTitle1, for slot 1, which is box 2.
    ''' </summary>
    Private _Prp_BtnTitle2 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle2)> _
    Public Property Prp_BtnTitle2() As String
        Get
            Return _Prp_BtnTitle2
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle2 = value
            subSetBtnText(value, 1)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle3 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle3)> _
    Public Property Prp_BtnTitle3() As String
        Get
            Return _Prp_BtnTitle3
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle3 = value
            subSetBtnText(value, 2)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle4 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle4)> _
    Public Property Prp_BtnTitle4() As String
        Get
            Return _Prp_BtnTitle4
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle4 = value
            subSetBtnText(value, 3)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle5 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle5)> _
    Public Property Prp_BtnTitle5() As String
        Get
            Return _Prp_BtnTitle5
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle5 = value
            subSetBtnText(value, 4)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle6 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle6)> _
    Public Property Prp_BtnTitle6() As String
        Get
            Return _Prp_BtnTitle6
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle6 = value
            subSetBtnText(value, 5)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle7 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle7)> _
    Public Property Prp_BtnTitle7() As String
        Get
            Return _Prp_BtnTitle7
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle7 = value
            subSetBtnText(value, 6)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle8 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle8)> _
    Public Property Prp_BtnTitle8() As String
        Get
            Return _Prp_BtnTitle8
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle8 = value
            subSetBtnText(value, 7)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle9 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle9)> _
    Public Property Prp_BtnTitle9() As String
        Get
            Return _Prp_BtnTitle9
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle9 = value
            subSetBtnText(value, 8)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle10 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle10)> _
    Public Property Prp_BtnTitle10() As String
        Get
            Return _Prp_BtnTitle10
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle10 = value
            subSetBtnText(value, 9)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle11 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle11)> _
    Public Property Prp_BtnTitle11() As String
        Get
            Return _Prp_BtnTitle11
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle11 = value
            subSetBtnText(value, 10)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle12 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle12)> _
    Public Property Prp_BtnTitle12() As String
        Get
            Return _Prp_BtnTitle12
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle12 = value
            subSetBtnText(value, 11)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle13 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle13)> _
    Public Property Prp_BtnTitle13() As String
        Get
            Return _Prp_BtnTitle13
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle13 = value
            subSetBtnText(value, 12)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle14 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle14)> _
    Public Property Prp_BtnTitle14() As String
        Get
            Return _Prp_BtnTitle14
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle14 = value
            subSetBtnText(value, 13)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle15 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle15)> _
    Public Property Prp_BtnTitle15() As String
        Get
            Return _Prp_BtnTitle15
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle15 = value
            subSetBtnText(value, 14)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle16 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle16)> _
    Public Property Prp_BtnTitle16() As String
        Get
            Return _Prp_BtnTitle16
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle16 = value
            subSetBtnText(value, 15)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle17 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle17)> _
    Public Property Prp_BtnTitle17() As String
        Get
            Return _Prp_BtnTitle17
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle17 = value
            subSetBtnText(value, 16)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle18 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle18)> _
    Public Property Prp_BtnTitle18() As String
        Get
            Return _Prp_BtnTitle18
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle18 = value
            subSetBtnText(value, 17)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnTitle19 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle19)> _
    Public Property Prp_BtnTitle19() As String
        Get
            Return _Prp_BtnTitle19
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle19 = value
            subSetBtnText(value, 18)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Last of the title properties, for slot 19, which is box 20.
    ''' </summary>
    Private _Prp_BtnTitle20 As String
    <Description(""), _
        DefaultValue(pri_conBtnTitle20)> _
    Public Property Prp_BtnTitle20() As String
        Get
            Return _Prp_BtnTitle20
        End Get
        Set(ByVal value As String)
            _Prp_BtnTitle20 = value
            subSetBtnText(value, 19)
            Call subBtnVisible()
            Me.Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' The getter reads chkBtn1.Checked, not this field, so it reports clicks made by the user. The
    ''' field only records the last value assigned through the setter and can differ from what the
    ''' box shows.
    ''' </summary>
    Private _Prp_BtnChecked1 As Boolean
    <Description(""), _
        DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked1() As Boolean
        Get
            Return chkBtn1.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked1 = value
            Call subSetBtnChecked(value, chkBtn1)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked2 As Boolean
    <Description(""), _
        DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked2() As Boolean
        Get
            Return chkBtn2.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked2 = value
            Call subSetBtnChecked(value, chkBtn2)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked3 As Boolean
    <Description(""), _
        DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked3() As Boolean
        Get
            Return chkBtn3.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked3 = value
            Call subSetBtnChecked(value, chkBtn3)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked4 As Boolean
    <Description(""), _
        DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked4() As Boolean
        Get
            Return chkBtn4.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked4 = value
            Call subSetBtnChecked(value, chkBtn4)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked5 As Boolean
    <Description(""), _
        DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked5() As Boolean
        Get
            Return chkBtn5.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked5 = value
            Call subSetBtnChecked(value, chkBtn5)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked6 As Boolean
    <Description(""), _
        DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked6() As Boolean
        Get
            Return chkBtn6.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked6 = value
            Call subSetBtnChecked(value, chkBtn6)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked7 As Boolean
    <Description(""), _
        DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked7() As Boolean
        Get
            Return chkBtn7.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked7 = value
            Call subSetBtnChecked(value, chkBtn7)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked8 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked8() As Boolean
        Get
            Return chkBtn8.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked8 = value
            Call subSetBtnChecked(value, chkBtn8)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked9 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked9() As Boolean
        Get
            Return chkBtn9.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked9 = value
            Call subSetBtnChecked(value, chkBtn9)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked10 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked10() As Boolean
        Get
            Return chkBtn10.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked10 = value
            Call subSetBtnChecked(value, chkBtn10)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked11 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked11() As Boolean
        Get
            Return chkBtn11.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked11 = value
            Call subSetBtnChecked(value, chkBtn11)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked12 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked12() As Boolean
        Get
            Return chkBtn12.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked12 = value
            Call subSetBtnChecked(value, chkBtn12)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked13 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked13() As Boolean
        Get
            Return chkBtn13.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked13 = value
            Call subSetBtnChecked(value, chkBtn13)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked14 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked14() As Boolean
        Get
            Return chkBtn14.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked14 = value
            Call subSetBtnChecked(value, chkBtn14)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked15 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked15() As Boolean
        Get
            Return chkBtn15.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked15 = value
            Call subSetBtnChecked(value, chkBtn15)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked16 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked16() As Boolean
        Get
            Return chkBtn16.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked16 = value
            Call subSetBtnChecked(value, chkBtn16)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked17 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked17() As Boolean
        Get
            Return chkBtn17.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked17 = value
            Call subSetBtnChecked(value, chkBtn17)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked18 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked18() As Boolean
        Get
            Return chkBtn18.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked18 = value
            Call subSetBtnChecked(value, chkBtn18)
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnChecked19 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked19() As Boolean
        Get
            Return chkBtn19.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked19 = value
            Call subSetBtnChecked(value, chkBtn19)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' As with box 1, the getter of this last check property reads the box itself, so it follows
    ''' user clicks.
    ''' </summary>
    Private _Prp_BtnChecked20 As Boolean
    <Description(""), _
      DefaultValue(pri_conBtnChecked)> _
    Public Property Prp_BtnChecked20() As Boolean
        Get
            Return chkBtn20.Checked
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnChecked20 = value
            Call subSetBtnChecked(value, chkBtn20)
            Me.Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' Unlike the check properties, the getter returns the stored field rather than anything read
    ''' from the box; the value is never shown on screen.
    ''' </summary>
    Private _Prp_BtnVal1 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal1() As Integer
        Get
            Return _Prp_BtnVal1
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal1 = value
            ' The array copy is what searches and results read, so it must follow every value
            ' change.
            pri_chkBtnVal(0) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal2 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal2() As Integer
        Get
            Return _Prp_BtnVal2
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal2 = value
            pri_chkBtnVal(1) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal3 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal3() As Integer
        Get
            Return _Prp_BtnVal3
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal3 = value
            pri_chkBtnVal(2) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal4 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal4() As Integer
        Get
            Return _Prp_BtnVal4
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal4 = value
            pri_chkBtnVal(3) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal5 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal5() As Integer
        Get
            Return _Prp_BtnVal5
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal5 = value
            pri_chkBtnVal(4) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal6 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal6() As Integer
        Get
            Return _Prp_BtnVal6
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal6 = value
            pri_chkBtnVal(5) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal7 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal7() As Integer
        Get
            Return _Prp_BtnVal7
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal7 = value
            pri_chkBtnVal(6) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal8 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal8() As Integer
        Get
            Return _Prp_BtnVal8
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal8 = value
            pri_chkBtnVal(7) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal9 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal9() As Integer
        Get
            Return _Prp_BtnVal9
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal9 = value
            pri_chkBtnVal(8) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal10 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal10() As Integer
        Get
            Return _Prp_BtnVal10
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal10 = value
            pri_chkBtnVal(9) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal11 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal11() As Integer
        Get
            Return _Prp_BtnVal11
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal11 = value
            pri_chkBtnVal(10) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal12 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal12() As Integer
        Get
            Return _Prp_BtnVal12
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal12 = value
            pri_chkBtnVal(11) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal13 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal13() As Integer
        Get
            Return _Prp_BtnVal13
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal13 = value
            pri_chkBtnVal(12) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal14 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal14() As Integer
        Get
            Return _Prp_BtnVal14
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal14 = value
            pri_chkBtnVal(13) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal15 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal15() As Integer
        Get
            Return _Prp_BtnVal15
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal15 = value
            pri_chkBtnVal(14) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal16 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal16() As Integer
        Get
            Return _Prp_BtnVal16
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal16 = value
            pri_chkBtnVal(15) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal17 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal17() As Integer
        Get
            Return _Prp_BtnVal17
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal17 = value
            pri_chkBtnVal(16) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal18 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal18() As Integer
        Get
            Return _Prp_BtnVal18
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal18 = value
            pri_chkBtnVal(17) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal19 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal19() As Integer
        Get
            Return _Prp_BtnVal19
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal19 = value
            pri_chkBtnVal(18) = value
            Me.Invalidate()
        End Set
    End Property

    Private _Prp_BtnVal20 As Integer
    <Description(""), _
      DefaultValue(pri_conBtnVal)> _
    Public Property Prp_BtnVal20() As Integer
        Get
            Return _Prp_BtnVal20
        End Get
        Set(ByVal value As Integer)
            _Prp_BtnVal20 = value
            pri_chkBtnVal(19) = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Each assignment creates a new Font for the panel; the boxes inside pick it up as long as
    ''' they do not set a font of their own.
    ''' </summary>
    Private _Prp_FlpFontSize As clsEnum.e_font_size
    <Description("FLPパネルの、フォントサイズを取得・設定します。"), _
        DefaultValue(clsEnum.e_font_size.fontsize_12)> _
    Public Property Prp_FlpFontSize() As clsEnum.e_font_size
        Get
            Return _Prp_FlpFontSize
        End Get
        Set(ByVal value As clsEnum.e_font_size)
            _Prp_FlpFontSize = value
            ' The enum's numeric value is used directly as the point size, e.g. fontsize_12 gives
            ' 12 points, as in the designer.
            Me.flpFlpPnl.Font = New System.Drawing.Font("ＭＳ ゴシック", CInt(value))
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False through pri_conBtnEvtRaise, which the constructor assigns.
    ''' </summary>
    Private _Prp_BtnEvtRaise As Boolean
    <Description("前回の選択インデックスと同一の場合にイベントを発生させるかを取得・設定します。"), _
        DefaultValue(pri_conBtnEvtRaise)> _
    Public Property Prp_BtnEvtRaise() As Boolean
        Get
            Return _Prp_BtnEvtRaise
        End Get
        Set(ByVal value As Boolean)
            _Prp_BtnEvtRaise = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The constructor never assigns this property, so the field stays at 0, 0 until a caller or
    ''' the designer sets it, and the spacers keep whatever state they already had until then.
    ''' </summary>
    Private _Prp_SpaceSize As Size
    <Description(""), _
      DefaultValue(GetType(Size), pri_conSpaceSizeStr)> _
    Public Property Prp_SpaceSize() As Size
        Get
            Return _Prp_SpaceSize
        End Get
        Set(ByVal value As Size)
            For Each ctl As Control In flpFlpPnl.Controls
                'パネル以外はサイズ変更
                '生コードで修正
                Dim strPnl As String = ctl.Name.Substring(0, 3)
                ' Only controls named with "pnl" are affected. A zero width or height hides them
                ' instead of sizing them.
                If strPnl = "pnl" Then
                    ' Example: Size(10, 0) hides every spacer, while Size(10, 5) resizes each one
                    ' to 10 by 5 and shows it.
                    If value.Height = 0 Or value.Width = 0 Then
                        ctl.Visible = False
                    Else
                        ctl.Size = value
                        ctl.Visible = True
                    End If
                End If
            Next
            _Prp_SpaceSize = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The constructor does not set this, so each box keeps its own Prp_BoderLineVisible until the
    ''' first assignment here; the getter returns only the stored field.
    ''' </summary>
    Private _Prp_BorderLineVisible As Boolean
    <Description("オプションのみ表示の場合に、フォーカスを設定するかの設定"), _
        DefaultValue(pri_conBorderLineVisible)> _
    Public Property Prp_BoderLineVisible() As Boolean
        Get
            Return _Prp_BorderLineVisible
        End Get
        Set(ByVal value As Boolean)
            _Prp_BorderLineVisible = value
            ' Forwarded to every box, whether visible or not.
            For ii As Integer = 0 To pri_chkBtn.Length - 1
                pri_chkBtn(ii).Prp_BoderLineVisible = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Prp_ChkKind writes through this property, so after the kind setter runs, the getter reports
    ''' TopDown for all and LeftToRight for withoutZenjitu.
    ''' </summary>
    Private _Prp_FlowDirection As FlowDirection
    <Description("チェックボックスの配置順序を設定"), _
    DefaultValue(pri_conFlowDirection)> _
    Public Property Prp_FlowDirection As FlowDirection
        Get
            Return _Prp_FlowDirection
        End Get
        Set(value As FlowDirection)
            ' The panel and the stored field are both set, so the getter matches the layout.
            flpFlpPnl.FlowDirection = value
            _Prp_FlowDirection = value
            Invalidate()
        End Set
    End Property

End Class
