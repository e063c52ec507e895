''' <summary>
''' A user control with ten branch-number check boxes that takes its captions from a database table
''' and reports which boxes are checked. subSetInit must be called first: it gathers chkEda0 to
''' chkEda9 into pri_chkEda, then loads captions, enabling only the boxes whose index appears in the
''' table's KEY1 column and checking the box of the first row. Every reader of the selection goes
''' through subGetCheckedValue, which scans the array in index order. A check change on any box is
''' passed on as evtCheckedChanged, and each method wraps failures in clsShard.ThrowException,
''' adding its class and method name through subAddKeiro before rethrowing.
''' </summary>
Public Class uscEdaChk
    Inherits uscBaseOrg

#Region " 列挙 "
    ''' <summary>
    ''' These values bound the box indices 0 to 9. max_kbn sizes the array and ends every loop, so
    ''' adding a box means changing this value, the array fill and the Handles list together.
    ''' </summary>
    Protected Enum e_eda
        min_kbn = 0
        max_kbn = 9
    End Enum
#End Region

#Region "イベント"
    ''' <summary>
    ''' Raised with no arguments for any of the ten boxes, including changes made in code by
    ''' subSetEdaTxt, subCheckedEdaKbn and subCheckedAll.
    ''' </summary>
    Public Event evtCheckedChanged()
#End Region

#Region " メンバー "

    Private pri_srtPrmkey As clsShard.srtPrmKey
    ''' <summary>
    ''' Stays Nothing until subSetInit runs. subGetCheckedValue checks for that, but subSetEdaTxt,
    ''' subCheckedEdaKbn and subCheckedAll index it directly.
    ''' </summary>
    Private pri_chkEda As chkCheckBox()                         '枝 コントロール配列
    ''' <summary>
    ''' KEY1 of the first row read by subSetEdaTxt. It stays 0 when the table has no rows, and it is
    ''' the fallback of fncGetFisrtEdaKbn.
    ''' </summary>
    Private pri_intFirstEda As Integer


#End Region

#Region " 処理 "

    '***************************************************
    '　名称：Sub Constractor
    '　機能：new時に初期処理を行う
    '　引数：なし
    '　戻値：
    '　機能説明：初期値の設定
    '　備考：
    '***************************************************
    Public Sub New()
        Call Me.InitializeComponent()
        '構造もフォントサイズの初期値は
        '親クラスuscLblChkでFontSize=12なので初期値も12にする
        Me.Prp_FontSize = clsEnum.e_font_size.fontsize_12
    End Sub

    '***************************************************
    '　名称：Sub chkEda_CheckedChanged
    '　機能：Checkedイベント
    '　引数：
    '　戻値：
    '　機能説明：制御のため新たにイベントを発生
    '　備考：
    '***************************************************
    Private Sub chkEda_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles _
                chkEda0.CheckedChanged, chkEda1.CheckedChanged, chkEda2.CheckedChanged, chkEda3.CheckedChanged, chkEda4.CheckedChanged, chkEda5.CheckedChanged, chkEda6.CheckedChanged, chkEda7.CheckedChanged, chkEda8.CheckedChanged, chkEda9.CheckedChanged
        ' Handlers see only that something changed; they read the current selection back through
        ' the public getters.
        RaiseEvent evtCheckedChanged()
    End Sub



    '***************************************************
    '　名称：Sub subSetInit
    '　機能：
    '　引数：
    '　戻値：
    '　機能説明：
    '　備考：
    '***************************************************
    Public Sub subSetInit(ByVal prmKey As clsShard.srtPrmKey)
        Try

            '項目名称が不ぞろいの場合があるため、コントロール配列にしておき、一括設定する

            'コントロール配列の識別
            Call subSetControlArray()

            pri_srtPrmkey = prmKey

            'テキストのセット
            Call subSetEdaTxt()

        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            ' A bare Throw keeps the original stack trace after the route has been added.
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '***************************************************
    '　名称：Sub subSetEdaTxt
    '　機能：
    '　引数：
    '　戻値：
    '　機能説明：
    '　備考：
    '***************************************************
    Private Sub subSetEdaTxt()
        Try
            Dim clsDbMain As New clsDbMain

            Dim intCount As Integer = 0
            Dim intCnt As Integer = 0
            Dim intKbn As Integer = 0

            ' All ten boxes are first blanked and disabled, so indices absent from the table stay
            ' unusable. Checked is not cleared here, so a box checked before a repeat call keeps
            ' its state.
            For intcnt = intCount To e_eda.max_kbn
                pri_chkEda(intcnt).Text = " "
                pri_chkEda(intcnt).Enabled = False
            Next

            Using dt As DataTable = clsDbMain.fncGetTblData(clsEnum.e_data_kind.n_eda)
                '枝名称の読込
                If dt.Rows.Count > 0 Then
                    For intCnt = 0 To dt.Rows.Count - 1
                        ' KEY1 is used directly as the array index and must parse to 0 to 9.
                        ' Anything else fails and is rewrapped as ThrowException. For example,
                        ' KEY1 "3" with 枝番名 " A " gives chkEda3 the caption "A" and enables it.
                        intKbn = Integer.Parse(dt.Rows(intCnt).Item("KEY1"))
                        With pri_chkEda(intKbn)
                            .Text = dt.Rows(intCnt).Item("枝番名").ToString.Trim
                            .Enabled = True
                            ' Only the first row in table order is checked, not the smallest KEY1.
                            ' For example, rows with KEY1 5 then 2 check box 5 and set
                            ' pri_intFirstEda to 5.
                            If intCnt = 0 Then
                                .Checked = True
                                pri_intFirstEda = intKbn
                            End If
                        End With
                    Next
                End If
            End Using

        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    '***************************************************
    '　名称：Sub subSetControlArray
    '　機能：
    '　引数：なし
    '　戻値：なし
    '　機能説明：コントロール配列の作成
    '　備考：
    '***************************************************
    Private Sub subSetControlArray()
        Dim ContolNo As Integer

        Try
            ContolNo = e_eda.max_kbn
            ' ReDim with upper bound 9 gives ten elements, indices 0 to 9, matching the ten
            ' assignments below.
            ReDim pri_chkEda(ContolNo)

            pri_chkEda(0) = chkEda0
            pri_chkEda(1) = chkEda1
            pri_chkEda(2) = chkEda2
            pri_chkEda(3) = chkEda3
            pri_chkEda(4) = chkEda4
            pri_chkEda(5) = chkEda5
            pri_chkEda(6) = chkEda6
            pri_chkEda(7) = chkEda7
            pri_chkEda(8) = chkEda8
            pri_chkEda(9) = chkEda9

        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''***************************************************
    ''　名称：Function fncGetCheckedEdaKbn
    ''　機能：
    ''　引数：
    ''　戻値：Integer()   チェックされている枝番の区分
    ''　機能説明：
    ''　備考：
    ''***************************************************
    Public Function fncGetCheckedEdaKbn(Optional ByVal prm_blnMsg As Boolean = False, Optional ByVal prm_title As String = "") As Integer()
        Try
            Dim intArray As Integer() = New Integer() {}
            Dim strArray As String() = New String() {}
            ' Both arrays are filled, but only the indices are returned. An empty array means
            ' nothing was checked.
            Call subGetCheckedValue(intArray, strArray, prm_blnMsg, prm_title)
            Return intArray
        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function


    ''***************************************************
    ''　名称：Function fncGetCheckedEdaNm
    ''　機能：
    ''　引数：
    ''　戻値：String()   チェックされている枝番の名称
    ''　機能説明：
    ''　備考：
    ''***************************************************
    Public Function fncGetCheckedEdaNm(Optional ByVal prm_blnMsg As Boolean = False, Optional ByVal prm_title As String = "") As String()
        Try
            Dim intArray As Integer() = New Integer() {}
            Dim strArray As String() = New String() {}
            ' Same scan as fncGetCheckedEdaKbn, so the names come back in ascending index order,
            ' parallel to that result.
            Call subGetCheckedValue(intArray, strArray, prm_blnMsg, prm_title)
            Return strArray
        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    ''' <summary>
    ''' The index and name arrays grow together one element per checked box, so they stay parallel
    ''' and ascending. For example, with boxes 1 and 4 checked the results are {1, 4} and their two
    ''' captions. A box that is checked but disabled still counts.
    ''' </summary>
    Private Sub subGetCheckedValue(ByRef prm_intEdaKbn() As Integer _
                                   , ByRef prm_strEdaNm() As String _
                                   , Optional ByVal prm_blnMsg As Boolean = False _
                                   , Optional ByVal prm_title As String = "")
        Try
            Dim intArray As Integer()
            Dim strArray As String()
            Dim intCnt As Integer

            intArray = New Integer() {}
            strArray = New String() {}
            intCnt = 0


            If pri_chkEda Is Nothing = True Then
                ' Returning here leaves the caller's arrays as passed in; every caller passes
                ' empty ones.
                Exit Sub
            End If

            For i = 0 To e_eda.max_kbn
                'コントロールがチェックされていれば再定義しながら値を取得
                If pri_chkEda(i).Checked = True Then
                    ReDim Preserve intArray(intCnt)
                    ReDim Preserve strArray(intCnt)

                    intArray(intCnt) = i
                    strArray(intCnt) = pri_chkEda(i).Text
                    intCnt = intCnt + 1
                End If
            Next

            ' The warning is shown only when the caller asks and nothing is checked. Its answer is
            ' ignored, and the arrays are still returned empty.
            If prm_blnMsg = True Then
                If intCnt = 0 Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_selected, prm_title, "", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, "枝番")
                End If
            End If

            ' The ByRef arguments are written only at the end, so an exception during the scan
            ' leaves the caller's arrays unchanged.
            prm_intEdaKbn = intArray
            prm_strEdaNm = strArray


        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Public Function fncGetFisrtEdaKbn() As Integer
        Try
            Dim intArray As Integer() = New Integer() {}
            Dim strArray As String() = New String() {}
            Call subGetCheckedValue(intArray, strArray)
            ' With nothing checked, the box that subSetEdaTxt checked on load is reported. For
            ' example, if the first row had KEY1 2, the result is 2. With boxes 3 and 7 checked,
            ' the result is 3, the lowest checked index.
            If intArray.Length = 0 Then
                ReDim intArray(0)
                intArray(0) = pri_intFirstEda
            End If
            fncGetFisrtEdaKbn = intArray(0)
        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function

    Public Sub subCheckedEdaKbn(ByVal prm_intEdaKbn As Integer)
        Try
            ' Other boxes are not unchecked. An index outside 0 to 9 fails and is rewrapped.
            ' CheckedChanged, and so evtCheckedChanged, fires only if the state actually changes.
            pri_chkEda(prm_intEdaKbn).Checked = True
        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub

    Public Sub subCheckedAll(ByVal prm_blnCheck As Boolean)
        Try
            For i = 0 To e_eda.max_kbn
                With pri_chkEda(i)
                    ' Only enabled boxes are changed, so slots with no table row keep their
                    ' current state.
                    If .Enabled = True Then
                        .Checked = prm_blnCheck
                    End If
                End With
            Next
        Catch ex As clsShard.ThrowException
            '再スロー
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            'キャッチした例外をクラスに設定しスロー
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Sub


#End Region

End Class
