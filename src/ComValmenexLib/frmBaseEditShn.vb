Imports ComCalLib
Namespace Global.ComValmenexLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBaseEditShn
    Inherits ComValmenexLib.frmBaseEditOrg
    '=============================================================================
    'Administrator     電算商品マスタBase画面(共通処理)
    'CreateDate        2012/06/18
    '=============================================================================

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Child components are released only on an explicit Dispose. On the finalizer path
        ' (disposing False) they may already be finalized. The components field stays Nothing when
        ' the designer adds no container-owned component, so the null check is needed.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs on both paths and after the local cleanup, so frmBaseEditOrg always gets to
        ' release its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields are declared WithEvents. Assigning another control to one of them detaches
    ''' every Handles-clause handler from the old instance and attaches it to the new one. Until a
    ''' field is set, its handlers receive no events.
    ''' </summary>
    Friend WithEvents UcpCornerLabel6 As ComValmenexLib.lblCornerLabel
    Friend WithEvents UcpCornerLabel28 As ComValmenexLib.lblCornerLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblLabel2 As ComValmenexLib.lblLabel
    Friend WithEvents BtnButton1 As ComValmenexLib.btnButton
    Friend WithEvents btnFront As ComValmenexLib.btnButton
    Friend WithEvents btnNext As ComValmenexLib.btnButton
    Friend WithEvents btnFukugo As ComValmenexLib.btnButton
    Friend WithEvents uscShnNameYobina As ComValmenexLib.uscComText
    Friend WithEvents lblFukugou As ComValmenexLib.lblLabel
    Friend WithEvents uscKanriCode As ComValmenexLib.uscComText
    Friend WithEvents uscKikaku As ComValmenexLib.uscComText
    Friend WithEvents uscShnNameHiragana As ComValmenexLib.uscComText
    Friend WithEvents uscShnNameKondate As ComValmenexLib.uscComText
    Friend WithEvents uscShnNameSyuho As ComValmenexLib.uscComText
    Friend WithEvents chkFlag As ComValmenexLib.chkCheckBox
    Friend WithEvents chkHozonFlag As ComValmenexLib.chkCheckBox
    Friend WithEvents chkKokuFlag As ComValmenexLib.chkCheckBox
    Friend WithEvents chkKomugiFlag As ComValmenexLib.chkCheckBox
    Friend WithEvents uscHachuTani As ComValmenexLib.uscComCmb
    Friend WithEvents uscHachuKbn As ComValmenexLib.uscComCmb
    Friend WithEvents uscKazeiKbn As ComValmenexLib.uscComCmb
    Friend WithEvents uscNouhinShitei As ComValmenexLib.uscComCmb
    Friend WithEvents uscUnit1 As ComValmenexLib.uscComUnit
    Friend WithEvents btnDelete As ComValmenexLib.btnButton
    Friend WithEvents uscShnCode As ComValmenexLib.uscShnCode
    Friend WithEvents uscSanchi As ComValmenexLib.uscComNum12
    Friend WithEvents btnGyosya As ComValmenexLib.btnButton
    Friend WithEvents uscGyosya As ComValmenexLib.uscComNum12
    Friend WithEvents lblGyosya As ComValmenexLib.lblLabel
    Friend WithEvents lblSanchi As ComValmenexLib.lblLabel
    Friend WithEvents uscModoshi As ComValmenexLib.uscComNum12
    Friend WithEvents uscHaiki As ComValmenexLib.uscComNum12
    Friend WithEvents pnlSerch As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlShnMove As System.Windows.Forms.Panel
    Friend WithEvents pnlHatyu As System.Windows.Forms.Panel
    Friend WithEvents pnlTani As System.Windows.Forms.Panel
    Friend WithEvents btnSanchi As ComValmenexLib.btnButton
    Friend WithEvents uscSixshn As ComValmenexLib.uscComCmb
    Friend WithEvents btnShiharai As ComValmenexLib.btnButton
    Friend WithEvents uscShiharai As ComValmenexLib.uscComNum12
    Friend WithEvents btnShnksi As ComValmenexLib.btnButton
    Friend WithEvents uscShnksi As ComValmenexLib.uscComNum12
    Friend WithEvents btnSyuho As ComValmenexLib.btnButton
    Friend WithEvents uscSyuho As ComValmenexLib.uscComNum12
    Friend WithEvents tabMain As ComValmenexLib.tabTabControl
    Friend WithEvents tabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblSeibun As ComValmenexLib.lblLabel
    Friend WithEvents uscEiyokaList As ComValmenexLib.uscEiyokaList
    Friend WithEvents uscAllergyList As ComValmenexLib.uscAllergyList
    Friend WithEvents lblShnksi As ComValmenexLib.lblLabel
    Friend WithEvents lblSyuho As ComValmenexLib.lblLabel
    Friend WithEvents lblShiharai As ComValmenexLib.lblLabel
    Friend WithEvents LblCornerLabel2 As ComValmenexLib.lblCornerLabel
    Friend WithEvents LblCornerLabel1 As ComValmenexLib.lblCornerLabel
    Friend WithEvents lblSeiMsg As ComValmenexLib.lblLabel
    Friend WithEvents pnlAllergyGuide As ComValmenexLib.pnlPanel
    Friend WithEvents lblAllergy2 As ComValmenexLib.lblLabel
    Friend WithEvents lblAllergy1 As ComValmenexLib.lblLabel
    Friend WithEvents uscHachu2 As ComValmenexLib.uscComCmb
    Friend WithEvents uscHachu1 As ComValmenexLib.uscComCmb
    Friend WithEvents uscZeirituKbn As ComValmenexLib.uscComCmb

#Region " プライベート変数 "
    Private pri_strGmnNm As String
    Private Const pri_conStrSumi As String = "設定済み"
    Private Const pri_conStrMi As String = "未設定"
#End Region

#Region " パブリック変数 "

    ''' <summary>
    ''' Both arrays are Private, so only this class can fill or read them.
    ''' </summary>
    Private strItems_sixshn() As String
    Private strItemData_sixshn() As String

#End Region

    ''' <summary>
    ''' 製品商品かどうかを保持する
    ''' </summary>
    ''' <remarks></remarks>
    Private pri_blnSeibunShn As Boolean

End Class
End Namespace
