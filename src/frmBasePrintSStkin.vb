''' <summary>
''' Adds a payment-classification range combo to a base print form. Initialization runs the base
''' setup first, then initializes the combo from the form's parameter key, sets the kon kind to
''' jisseki and gives the combo the form's back color. Validation runs the base checks before the
''' combo's item-count and input checks, and moves focus to the combo when either fails. The two
''' accessors return the combo's from and to values as the range bounds.
''' </summary>
Public Class frmBasePrintSStkin

    Protected Overrides Sub subOvrInitBefore()

        Try
            '印刷基本フォーム（出荷別）の場合
            '印刷条件の初期表示（コントロール毎に設定）
            MyBase.subOvrInitBefore()

            Me.uscShiharaiCmb.subSetInit(Me.pro_srtPrmkey, "", "") '支払分類

            Me.pro_intKonKind = clsEnum.e_kon_kind.jisseki

            Me.uscShiharaiCmb.subSetBackColor(BackColor)

        Catch exce As ComCalLib.clsShard.ThrowException
            ' Records this method on the exception's call route, then rethrows the same exception.
            exce.subAddKeiro(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            ' Wraps any other exception with this class and method name so callers only see
            ' ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Sub

    Protected Overrides Function fncOvrChkInputData() As Boolean

        Dim blnRet As Boolean = False

        blnRet = MyBase.fncOvrChkInputData()
        If blnRet = False Then
            ' Returns the initial False, so the combo checks are skipped.
            Exit Function
        End If

        '印刷基本フォーム（出荷別）の場合
        If Me.uscShiharaiCmb.fncChkItemCount(Me.pro_strGmnNm) = False Or _
           Me.uscShiharaiCmb.fncChkInputData(Me.pro_strGmnNm) = False Then
            ' Both checks always run, because Or does not short-circuit.
            Me.uscShiharaiCmb.Focus()
            Exit Function
        End If

        blnRet = True

        Return blnRet

    End Function


    Protected Function fncGetShriBunCdS() As Integer

        Return Me.uscShiharaiCmb.Prp_SelectedValueF

    End Function

    Protected Function fncGetShriBunCdE() As Integer

        Return Me.uscShiharaiCmb.Prp_SelectedValueT

    End Function

End Class
