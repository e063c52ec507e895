' Lists the base-menu dishes for the facility chosen in a combo box, and sets up the shared list
' form in date mode with 13 display rows. Choosing another facility writes it into the shared key
' and reads the list again. The base form's data fetch is answered by querying T_献立基本料理, filtered
' by the caller's WHERE clause and that facility.
Imports ComCalLib.clsEnum

Public Class frmBaseListSelGenDate : Inherits frmBaseListSelGen

    Private Sub uscSerch_Changed() Handles uscSisetuCmb.evtSelectedIndexChanged
        ' Combo changes are ignored while pro_blnExecFlg is True, so no read starts while that
        ' flag is set.
        If pro_blnExecFlg = True Then
            Exit Sub
        End If

        ' fncOvrGetDataTable reads the facility from this key, so the key must hold the new value
        ' before the read starts.
        pro_srtPrmkey.sisetu = uscSisetuCmb.Prp_SelectedValue
        subOvrRead()
    End Sub

    Sub New()
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        '○リスト種別
        pro_ListMode = e_list_mode.gen_date
        '○行数設定
        pro_intDispRowCnt = 13
    End Sub
    Protected Overrides Sub subOvrInitSet()
        Try
            MyBase.subOvrInitSet()

            ' Runs after the base initialisation and preselects the facility already stored in the
            ' key.
            uscSisetuCmb.subSetInit(pro_srtPrmkey, pro_srtPrmkey.sisetu, "", "", "")

        Catch oExcept As clsShard.ThrowException
            Throw

        Catch ex As Exception
            Dim oMethod As System.Reflection.MethodBase = System.Reflection.MethodBase.GetCurrentMethod
            Throw New clsShard.ThrowException(ex.Message, ex, oMethod.DeclaringType.ToString, oMethod.Name)
        End Try
    End Sub

    Protected Overrides Function fncOvrGetDataTable(ByVal prm_strWhere As String) As DataTable
        Try
            Dim strSisetu As String = pro_srtPrmkey.sisetu

            Return pro_clsDb.fncGetTblData(e_data_kind.k_gen10, _
                                           "", _
                                           prm_strWhere, _
                                           "T_献立基本料理", _
                                           strSisetu, _
                                           "", _
                                           e_db_kind.cal)

        Catch oExcept As clsShard.ThrowException
            ' Known errors get this method added to their route and are passed on, while any other
            ' exception is wrapped below.
            oExcept.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try
    End Function
End Class
