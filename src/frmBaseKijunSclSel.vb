''' <summary>
''' Fills a facility-type combo box from a data table and preselects it from the caller's first key.
''' It also keeps the caller's key array. On execute, it restores those keys, builds a PFC graph
''' print object from keys 1 to 6, shows its preview and closes the form. Execution relies on the
''' array saved during initialisation.
''' </summary>
Public Class frmBaseKijunSclSel
   Sub New()
      MyBase.New()
      ' この呼び出しは、Windows フォーム デザイナで必要です。
      InitializeComponent()

      ' InitializeComponent() 呼び出しの後で初期化を追加します。

   End Sub
#Region "--初期処理--"
   '呼出元の条件（読込後に基底クラスが prm_ary_key を消すため、実行用に残す）
   Private pri_ary_key As Object()
   'クラス名：frmBaseKijunSclSel
   'クラス説明        ：本module.xlsmのダイアログ画面のベースクラス
   '機能              :(なし)
   '備考              :(なし)
   '******************************************************************
   'サブルーチン名    :subOvrInitBefore
   'サブルーチン説明  :ComCmdオブジェクトコンボデータセット
   '機能              :(なし)
   '備考              :(なし)
   '******************************************************************
   Protected Overrides Sub subOvrInitBefore()
      Try
         'オブジェクト生成
         Dim cmCom As New clsCommon
         Dim cmDB As New clsDbMain

         'ボタンにアイコン設定
         cmCom.subSetIconBtn(btnExecute, My.Resources.pre, 3)
         cmCom.subSetIconBtn(btnEnd, My.Resources._end, 0)
         '学校区分  ComboBox     : uscSisetuKbn
         uscSisetuKbn.subSetDataSource("KEY1", "施設区分名", cmDB.fncGetTblData(clsEnum.e_data_kind.n_sisetukbn))
         ' Key 0 must convert to Integer; otherwise CType throws and the catch below wraps it.
         uscSisetuKbn.Prp_SelectedValue = CType(pro_srtPrmkey.prm_ary_key(0), Integer)
         pri_ary_key = pro_srtPrmkey.prm_ary_key

      Catch cd As clsShard.ThrowException
         ' Adds this class and method to the exception's route, then rethrows it unchanged.
         cd.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
         Throw
      Catch ex As Exception
         ' Any other error is wrapped as ThrowException carrying this location, so callers handle
         ' one type.
         Throw New clsShard.ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
      End Try

   End Sub
#End Region
#Region "--終了処理--"
   '******************************************************************
   'サブルーチン名    :subOvrExecute
   'サブルーチン説明  :確認ボタン押下イベント
   '機能              :(なし)
   '備考              : 
   '******************************************************************
   Protected Overrides Sub subOvrExecute()

      Dim cmDB As New clsDbMain

      ' Sets the PFC graph print number and restores the saved keys before the print object
      ' receives pro_srtPrmkey.
      pro_srtPrmkey.gmn_prt_no = clsEnum.e_gmn_prt_no.p_PfcGraph
      pro_srtPrmkey.prm_ary_key = pri_ary_key
      Dim clsP001 As New clsPrintPFCGraph_Gen(Me, 68, clsEnum.e_youshi.a4, pro_srtPrmkey, cmDB)

      ' Needs keys 1 to 6; a shorter array throws here, uncaught, since this method has no Try.
      clsP001.subSetCondition(CType(pro_srtPrmkey.prm_ary_key(1), Integer), "", _
                               CType(pro_srtPrmkey.prm_ary_key(2), Integer), "", _
                               CType(pro_srtPrmkey.prm_ary_key(3), Integer), _
                              CType(pro_srtPrmkey.prm_ary_key(4), String), _
                              CType(pro_srtPrmkey.prm_ary_key(5), String), _
                              CType(pro_srtPrmkey.prm_ary_key(6), Integer))

      clsP001.subPreviewMain()
      subOvrFormClose()
   End Sub

#End Region
End Class
