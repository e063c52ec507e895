' Declares the designer half of a Windows Forms editing screen derived from
' ComCalLib.frmBaseEditOrgTl: its ComCalLib controls and the private state fields that the rest of
' the partial class works with. Disposal releases the designer's component container first and
' then hands off to the base form. The fields hold a screen name, sort settings, the dishes chosen
' for renaming with current and total counts, and a hashtable keyed by subject code. None of them
' is initialized here, so each starts at its type's default.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBaseEditRyoMstCnv
    Inherits ComCalLib.frmBaseEditOrgTl

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the form holds no non-visual components, so this guard
        ' avoids a null call; when disposing is False (the finalizer path), managed cleanup is
        ' skipped.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base disposal runs on both branches, so the base form's own resources are released
        ' even when there is no container.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers elsewhere in the class attach through Handles clauses, and
    ''' assigning a new control to the field moves those handlers to it.
    ''' </summary>
    Friend WithEvents btnCopy As ComCalLib.btnButton
    Friend WithEvents btnPaste As ComCalLib.btnButton
    Friend WithEvents btnClear As ComCalLib.btnButton
    Friend WithEvents btnReadRyoShn As ComCalLib.btnButton
    Friend WithEvents lblKensu As ComCalLib.lblLabel
    Friend WithEvents lblGuide As ComCalLib.lblLabel
    Friend WithEvents spdList As ComCalLib.uscComList
    Friend WithEvents lGuide As ComCalLib.lblLabel
    Friend WithEvents uscAllergyCmb As ComCalLib.uscComCmb
    Friend WithEvents uscDateFromTo As ComCalLib.uscComDateFromTo
    Friend WithEvents uscSerchChar As ComCalLib.uscComText
    Friend WithEvents spdTani As ComCalLib.uscComList
    ''' <summary>
    ''' pnlRename and the rename controls after it are only declared here and stay Nothing until an
    ''' instance is assigned.
    ''' </summary>
    Friend WithEvents pnlRename As ComCalLib.pnlPanel
    Friend WithEvents LblLabel2 As ComCalLib.lblLabel
    Friend WithEvents lblRyoriCnt As ComCalLib.lblLabel
    Friend WithEvents btnSubCancel As ComCalLib.btnButton
    Friend WithEvents btnSubSkip As ComCalLib.btnButton
    Friend WithEvents btnSubExec As ComCalLib.btnButton
    Friend WithEvents lblGuide2 As ComCalLib.lblLabel
    Friend WithEvents lblComment As ComCalLib.lblLabel
    Friend WithEvents LblLabel1 As ComCalLib.lblLabel
    Friend WithEvents uscChkRyoNmEdit As ComCalLib.uscComChk
    Friend WithEvents btnChkAllOff As ComCalLib.btnButton
    Friend WithEvents btnChkAllOn As ComCalLib.btnButton
    Friend WithEvents grpRenameBef As ComCalLib.grpGroupBox
    Friend WithEvents grpRenameBefore As ComCalLib.grpGroupBox
    Friend WithEvents grpRenameAfter As ComCalLib.grpGroupBox
    Friend WithEvents lblRyoriNmBef As ComCalLib.lblLabel
    Friend WithEvents LblCornerLabel3 As ComCalLib.lblCornerLabel
    Friend WithEvents lblRyoKanaBef As ComCalLib.lblLabel
    Friend WithEvents LblCornerLabel1 As ComCalLib.lblCornerLabel
    Friend WithEvents LblLabel3 As ComCalLib.lblLabel
    Friend WithEvents uscCmbChouriDai As ComCalLib.uscComCmb
    Friend WithEvents uscSelectSitei As ComCalLib.uscRadioGrpEx12
    Friend WithEvents lblRyoShnName As ComCalLib.lblCornerLabel
    Friend WithEvents btnSiteiClear As ComCalLib.btnButton
    Friend WithEvents uscSerchText As ComCalLib.uscComText
    Friend WithEvents btnItiran As ComCalLib.btnButton
    Friend WithEvents lblSerch As ComCalLib.lblLabel
    Friend WithEvents uscCmbChouriSho As ComCalLib.uscComCmb

#Region "定数定義"

    ''' <summary>画面名称</summary>
    Private pri_strGmnNm As String


    ''' <summary>備考入力　最大値（？？？？.??）</summary>
    Private Const pro_conDisp_Hb_Max As Double = 9999.99

    ''' <summary>使用フラグ未設定の料理食品参照数</summary>
    ''' <remarks>200件</remarks>
    Private Const pri_conShnReadMatome As Integer = 200
    ''' <summary>
    ''' The array is Nothing until it is assigned, so code that reads it must first check that it
    ''' has been set.
    ''' </summary>
    Private pri_intSortBaseColAry() As Int32

    ''' <summary>料理かなの表示有無</summary>
    Private pri_blnRyoKanaShow As Boolean


    ''' <summary>
    ''' Both counts start at zero until they are set.
    ''' </summary>
    Private pri_TagItemNum_Ryori As Integer
    Private pri_TagItemNum_Shn As Integer

#End Region

#Region "リスト"

    '選択した料理名のリスト
    Private pri_srtRyoRename() As srtRyoRenameTyp

    '料理名変更用
    ''' <summary>料理名変更対象の調理品コードの配列</summary>
    Private pri_ryo_reno() As Integer

    ''' <summary>現行選択されている料理名の件数</summary>
    Private pri_ryo_now_cnt As Integer

    ''' <summary>変換の対象とする件数</summary>
    Private pri_ryo_ttl_cnt As Integer
    ''' <summary>科目コードから料理の数を得るためのハッシュ</summary>
    ''' <remarks>key = 科目コード (Integer)
    '''          Data = ReadTotal の index (Integer)</remarks>
    Private pri_key_to_meicnt As Hashtable
#End Region


    ''' <summary>
    ''' Starts as False.
    ''' </summary>
    Private pri_del_chk As Boolean

    ''' <summary>
    ''' Starts at zero, like the other numeric state fields in this class.
    ''' </summary>
    Private pri_hiden_row_count As Integer

    ''' <summary>昇順ならtrue。</summary>
    Private pri_sort_asc As Boolean
End Class
