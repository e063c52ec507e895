''' <summary>
''' 印刷基本個別クラスー当月献立
''' </summary>
''' <remarks></remarks>
Public Class clsPrintGekkanKon_Gen
    Inherits clsPrintGekkanKon

    ''' <summary>
    ''' Header label for draft menus, copied into pro_strKonKindNm by the constructor. It hides the
    ''' base constant of the same name.
    ''' </summary>
    Private Const pri_conKonKind As String = "原案献立"

    ''' <summary>
    ''' Kept apart from the base class's private conditions. It holds only the kanzan value given to
    ''' subSetCondition.
    ''' </summary>
    Private Structure srtCdtn
        Dim dblKanzan As Double
    End Structure

    Private pri_srtCdtn As srtCdtn

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)

        pro_strKonKindNm = pri_conKonKind
        ' Draft nutrients are keyed by menu number, so subOvrDataSet reads the 献立番号 column.
        ' fncGetEiyo then parses that value as an integer, so the column must hold integer text.
        pro_strEiyoKey = "献立番号"

    End Sub

    Public Overloads Sub subSetCondition(ByVal prm_intSchoolNo As Integer, ByVal prm_strSchoolNm As String, _
                                         ByVal prm_intEdaNo As Integer, ByVal prm_strEdaNm As String, _
                                         ByVal prm_strDate As String,
                                         ByVal prm_intSisetuKbn As Integer, ByVal prm_strSisetuKbnNm As String, _
                                         ByVal prm_dblKanzan As Double,
                                         ByVal prm_blnDonichi As Boolean)

        ' Stores the shared conditions through the base method. The kanzan value is kept here for
        ' fncOvrInitBefore and fncGetEiyo.
        MyBase.subSetCondition(prm_intSchoolNo, prm_strSchoolNm, _
                               prm_intEdaNo, prm_strEdaNm, _
                                prm_strDate, prm_blnDonichi)

        pri_srtCdtn.dblKanzan = prm_dblKanzan

    End Sub

    Protected Overrides Function fncOvrInitBefore() As Boolean

        Dim iSstKbn As Integer

        Try

            '管理栄養士換算値
            iSstKbn = pro_clsCom.fncGetSstKbn(fncGetCdtnSchool.intNo)
            pro_clsPrintFunc.fncUpdGmnData_Kanzan(iSstKbn, pri_srtCdtn.dblKanzan)

            Return MyBase.fncOvrInitBefore()

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' [オーバーライド関数]データテーブルの取得 当月献立表
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function fncOvrGetDataTable() As DataTable

        Dim strSQL As String
        Dim strSQLWhere As String
        Dim strkey As String


        Try

            ' The month and branch filter comes from fncGetGenSqlWhere; the weekday bounds are
            ' appended to it.
            strSQLWhere = pro_clsPrintFunc.fncGetGenSqlWhere(fncGetCdtnDate, fncGetCdtnEda.intNo)

            'Sheet1と2の振り分け
            If fncGetCdtnPrintDonichi() = False Then
                strSQL = ""
                ' The date column name carries the school number, so school 3 filters on 反映年月日3.
                ' As in the base class, the bounds keep Monday to Friday under SQL Server's
                ' default DATEFIRST.
                strSQL = "AND DATEPART(weekday, T_献立基本.反映年月日{0}) > " & 1 & System.Environment.NewLine
                strSQL &= "AND DATEPART(weekday, T_献立基本.反映年月日{0}) < " & 7 & System.Environment.NewLine

                strSQLWhere &= String.Format(strSQL, fncGetCdtnSchool.intNo)
            End If

            ' The school number is also passed to fncGetTblData as a key string.
            strkey = fncGetCdtnSchool.intNo

            Return pro_clsDb.fncGetTblData(clsEnum.e_data_kind.p_Print3_gen, , strSQLWhere, , strkey)


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    Protected Overrides Function fncGetEiyo(ByVal prm_strEiyoInfo() As srtEiyoka, ByVal prm_strEiyoKey As String) As Double()

        Dim iSstKbn As Integer

        Dim dblEiyoka As Double()

        Try

            ' This value comes from fncGetKijunKodukeNo, not from fncGetSstKbn as in
            ' fncOvrInitBefore, although it goes into a variable of the same name.
            iSstKbn = pro_clsCom.fncGetKijunKodukeNo(fncGetCdtnSchool.intNo)

            ' Draft nutrient values are looked up by the menu number parsed from the key, the
            ' month, the kbn values, the branch and the stored kanzan value. An empty or
            ' non-numeric key fails Integer.Parse and reaches the caller as a ThrowException.
            dblEiyoka = pro_clsCom.fncGetGenEiyoka(prm_strEiyoInfo, _
                                                   pro_konGenNo, _
                                                   fncGetCdtnDate, _
                                                   pro_timeKbn, _
                                                   pro_shokushuKbn, _
                                                   fncGetCdtnEda.intNo, _
                                                   Integer.Parse(prm_strEiyoKey), _
                                                   , _
                                                   pro_sys_inf.netu, _
                                                   , _
                                                   , _
                                                   iSstKbn, _
                                                   pri_srtCdtn.dblKanzan)


            Return pro_clsPrintFunc.fncEiyoDecKetaFormat(dblEiyoka, pro_srtEiyoInfo)


        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

    ''' <summary>
    ''' 管理栄養士換算値 取得 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetKanzan() As Double

        Dim iSstKbn As Integer

        Try

            ' Looks up the school's facility kbn, the same key fncOvrInitBefore used to store the
            ' value.
            iSstKbn = pro_clsCom.fncGetSstKbn(fncGetCdtnSchool.intNo)

            Return pro_clsPrintFunc.fncGetGmnData_Kanzan(iSstKbn)

        Catch ex As ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

    End Function

End Class
