''' <summary>
''' Builds a print form that takes an order-group combo and a date range. Initialization sets up
''' both controls after the base setup. When the initial date is today and the to-date is visible,
''' the to-date is set to match the from-date. The date button handler builds a yyyyMMdd string for
''' the from or to side, then fills the caller's parameter key with that date and the first facility
''' number of the selected group. It shows any error as a message instead of passing it up.
''' </summary>
Public Class frmHPrintBaseHacchu

    Private Sub uscDate_evtBtnClick(ByVal fromTo As clsEnum.e_from_to, ByRef prmkey As clsShard.srtPrmKey) Handles uscDate.evtBtnClick
        Dim ex As clsShard.ThrowException
        Try
            Dim strDate As String = ""
            If fromTo = clsEnum.e_from_to.date_from Then
                ' In month format the day is forced to the first, so a to-date in month 3 gives a
                ' string ending in 0301, not the month's last day.
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    strDate = uscDate.Prp_FromDate.ToString("yyyyMMdd")
                Else
                    strDate = uscDate.Prp_FromDate.ToString("yyyyMM") + "01"
                End If
            Else
                If uscDate.Prp_FmtYmd = clsEnum.e_ymd_kind.yyyymmdd Then
                    strDate = uscDate.Prp_ToDate.ToString("yyyyMMdd")
                Else
                    strDate = uscDate.Prp_ToDate.ToString("yyyyMM") + "01"
                End If

            End If
            ' Only the first element is used. An empty array raises an exception, which the
            ' general handler below shows.
            Dim intArr() As Integer = Me.pro_clsCom.fncGetHattyuGrpSisetuNo(Me.uscHacchuuGrpCmb.Prp_SelectedValue)
            ' Because prmkey is passed ByRef, the caller receives the filled key, with kon kind
            ' set to yotei.
            prmkey.subSetKey(Nothing, CStr(intArr(0)), strDate, "0", Nothing, Nothing, Nothing, clsEnum.e_kon_kind.yotei, Nothing, Nothing, Nothing, False, Nothing, Nothing)

        Catch exSys As clsShard.ThrowException
            ' Errors are shown to the user here and not rethrown, since this is an event handler.
            exSys.subErrMsgDisp(exSys.strClassName, exSys.strMethodName, Me.Text, exSys.Message, MessageBoxIcon.Hand, "なし")

        Catch ex1 As Exception
            ex = New clsShard.ThrowException(ex1.Message, ex1, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            ex.subErrMsgDisp(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Text, ex1.Message, MessageBoxIcon.Hand, "なし")

        Finally
            ' Resets the cursor whether or not an error occurred.
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Protected Overrides Sub subOvrInitBefore()

        Try
            '印刷帳票｛○○○○｝範囲指定基本フォーム（出荷帳票以外）の場合
            '
            '　PG名　　frmHPrintBaseHacchu
            '　概要　　印刷帳簿・印刷帳票｛○○○○｝範囲指定（出荷帳票以外）フォーム仮基本フォーム
            '　覚書　　該当の画面では使用できないコントロールの non Visible を設定する。

            MyBase.subOvrInitBefore()

            '印刷条件の初期表示（コントロール毎に設定）

            Me.uscHacchuuGrpCmb.subSetInit(Me.pro_srtPrmkey, 0, "", "", "")

            ' The date control must be initialized before its init-date and visibility properties
            ' are read below.
            Me.uscDate.subSetInit(Me.pro_srtPrmkey, "")

            With Me.uscDate

                If .Prp_InitDate = clsEnum.e_init_date.today Then
                    If .Prp_VisibleTo = True Then
                        ' Makes a today-based range cover a single day.
                        .Prp_ToDate = .Prp_FromDate
                    End If
                End If

            End With

        Catch exce As ComCalLib.clsShard.ThrowException
            ' Adds this method to the route and rethrows, leaving the display to the caller.
            exce.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")

        End Try

    End Sub

End Class
