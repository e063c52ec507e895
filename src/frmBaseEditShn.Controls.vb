' Declares the controls of the frmBaseEditShn screen (labels, buttons, panels and tab pages) and
' disposes the form's component container before passing disposal on to frmBaseEditOrg.
Imports ComCalLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBaseEditShn
    Inherits frmBaseEditOrg
    '=============================================================================
    'Administrator     電算商品マスタBase画面(共通処理)
    'CreateDate        2012/06/18
    '=============================================================================

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose (disposing True), not during
        ' finalization, and the null check covers a form that never created a component container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not the container was disposed, so frmBaseEditOrg always gets to release
        ' its own resources after this form's.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class bind to these controls' events with a Handles clause,
    ''' and Friend makes each control reachable from any code in the same assembly.
    ''' </summary>
    Friend WithEvents UcpCornerLabel6 As ComCalLib.lblCornerLabel
    Friend WithEvents UcpCornerLabel28 As ComCalLib.lblCornerLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblLabel2 As ComCalLib.lblLabel
    Friend WithEvents BtnButton1 As ComCalLib.btnButton
    Friend WithEvents btnFront As ComCalLib.btnButton
    Friend WithEvents btnNext As ComCalLib.btnButton
    Friend WithEvents btnFukugo As ComCalLib.btnButton
    Friend WithEvents btnGyosya As ComCalLib.btnButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlHatyu As System.Windows.Forms.Panel
    Friend WithEvents pnlTani As System.Windows.Forms.Panel
    Friend WithEvents btnSanchi As ComCalLib.btnButton
    Friend WithEvents btnShiharai As ComCalLib.btnButton
    Friend WithEvents btnShnksi As ComCalLib.btnButton
    Friend WithEvents tabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents LblCornerLabel2 As ComCalLib.lblCornerLabel
    Friend WithEvents LblCornerLabel1 As ComCalLib.lblCornerLabel
    Friend WithEvents lblAllergy2 As ComCalLib.lblLabel
    Friend WithEvents lblAllergy1 As ComCalLib.lblLabel

End Class
