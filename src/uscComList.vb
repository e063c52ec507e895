' Partial class holding the designer-built layout of a user control derived from uscBaseOrgPnl,
' along with the events it exposes and its private working state. InitializeComponent creates a
' FarPoint Spread grid with a single sheet, fills pnlPanel with it, and also creates a tmrTimer.
' Layout is suspended while the properties are assigned and resumed at the end.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.Drawing.Drawing2D


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class uscComList
    Inherits uscBaseOrgPnl

    '---------------------------------------------------------------------
    '   コントロール変数
    '---------------------------------------------------------------------
    Public Event evtCellRightClick As evtCellRightClickEventHandler
    Public Event evtCellClick As evtCellClickEventHandler
    Public Event evtCellDoubleClick As evtCellDoubleClickEventHandler

    '---------------------------------------------------------------------
    '   ユーザーコントロール定義（Spread）
    '---------------------------------------------------------------------
    Public Event evtButtonClicked As evtButtonClickedEventHandler
    Public Event evtValidating As evtValidatingEventHandler     '027
    Public Event evtLeaveCell As evtLeaveCellEventHandler
    Public Event evtChange As evtChangeEventHandler
    Public Event evtComboSelChange As evtComboSelChangeEventHandler
    Public Event evtTopChange As evtTopChangeEventHandler
    Public Event evtLeftChange As evtLeftChangeEventHandler

    Public Event evtEditModeOff As evtEditModeOffEventHandler
    Public Event evtEditModeOffNoChange As evtEditModeOffNoChangeEventHandler
    Public Event evtEditModeOn As evtEditModeOnEventHandler
    Public Event evtEditModeStarting As evtEditModeStartingEventHandler
    Public Event evtMouseMove As evtMouseMoveEventHandler
    Public Event evtMouseMoveEx As evtMouseMoveExEventHandler
    Public Event evtMouseClick As evtMouseClickEventHandler

    '---------------------------------------------------------------------
    '   内部変数
    '---------------------------------------------------------------------
    Private WithEvents pri_Model As DefaultSheetDataModel
    Private objCellRange() As CellRange
    Private objContextMenu As System.Windows.Forms.ContextMenuStrip
    Private pri_UndoSeq() As srtUndo
    Private pri_blnCurrentRowBackColor() As System.Drawing.Color
    Private col_ime_mode() As System.Windows.Forms.ImeMode
    Private pri_CellType As clsEnum.e_spd_cell_typ
    Private pri_CellTypeNum As NumberCellType
    Private pri_selection() As clsShard.srtListSelection
    Private pri_edit_on_value As Object
    Private pri_edit_off_value As Object
    Private pri_edit_update As Boolean
    Private Const pri_conTimerInterval As Integer = 0

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is never assigned in InitializeComponent, so the Nothing check
        ' keeps Dispose from failing. It is disposed only on the explicit path, where disposing is
        ' True.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Base disposal runs on both the explicit and finalizer paths, and always after the
        ' container has been released.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DefaultFocusIndicatorRenderer1 As FarPoint.Win.Spread.DefaultFocusIndicatorRenderer = New FarPoint.Win.Spread.DefaultFocusIndicatorRenderer
        Dim DefaultScrollBarRenderer1 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer
        Dim DefaultScrollBarRenderer2 As FarPoint.Win.Spread.DefaultScrollBarRenderer = New FarPoint.Win.Spread.DefaultScrollBarRenderer
        Me.spdList = New FarPoint.Win.Spread.FpSpread
        Me.spdList_Sheet1 = New FarPoint.Win.Spread.SheetView
        Me.TmrTimer = New ComCalLib.tmrTimer
        Me.pnlPanel.SuspendLayout()
        CType(Me.spdList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spdList_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPanel
        '
        Me.pnlPanel.Controls.Add(Me.spdList)
        Me.pnlPanel.Size = New System.Drawing.Size(296, 249)
        '
        'spdList
        '
        Me.spdList.AccessibleDescription = ""
        Me.spdList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdList.FocusRenderer = DefaultFocusIndicatorRenderer1
        Me.spdList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!)
        Me.spdList.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButto" & _
                "n")
        Me.spdList.HorizontalScrollBar.Name = ""
        Me.spdList.HorizontalScrollBar.Renderer = DefaultScrollBarRenderer1
        Me.spdList.HorizontalScrollBar.TabIndex = 0
        Me.spdList.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.spdList.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.spdList.Location = New System.Drawing.Point(0, 0)
        Me.spdList.Name = "spdList"
        Me.spdList.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spdList_Sheet1})
        Me.spdList.Size = New System.Drawing.Size(296, 249)
        Me.spdList.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Classic
        Me.spdList.TabIndex = 0
        Me.spdList.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButto" & _
                "n")
        Me.spdList.VerticalScrollBar.Name = ""
        Me.spdList.VerticalScrollBar.Renderer = DefaultScrollBarRenderer2
        Me.spdList.VerticalScrollBar.TabIndex = 1
        Me.spdList.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.spdList.VisualStyles = FarPoint.Win.VisualStyles.Off
        '
        'spdList_Sheet1
        '
        Me.spdList_Sheet1.Reset()
        Me.spdList_Sheet1.SheetName = "Sheet1"
        Me.spdList_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.spdList_Sheet1.ColumnFooter.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdList_Sheet1.ColumnFooter.DefaultStyle.Parent = "HeaderDefault"
        Me.spdList_Sheet1.ColumnFooterSheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdList_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerDefault"
        Me.spdList_Sheet1.ColumnHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdList_Sheet1.ColumnHeader.DefaultStyle.Parent = "HeaderDefault"
        Me.spdList_Sheet1.RowHeader.DefaultStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdList_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderDefault"
        Me.spdList_Sheet1.SheetCornerStyle.NoteIndicatorColor = System.Drawing.Color.Red
        Me.spdList_Sheet1.SheetCornerStyle.Parent = "CornerDefault"
        Me.spdList_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'uscComList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.Name = "uscComList"
        Me.Size = New System.Drawing.Size(296, 249)
        Me.pnlPanel.ResumeLayout(False)
        CType(Me.spdList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spdList_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Docked Fill inside pnlPanel, so its 296x249 design size tracks the panel. WithEvents lets
    ''' Handles clauses attach to its events.
    ''' </summary>
    Friend WithEvents spdList As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' This is the grid's only sheet. Reset() runs before any style is assigned, so the designer
    ''' values are applied over the defaults.
    ''' </summary>
    Friend WithEvents spdList_Sheet1 As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' Created in InitializeComponent but never added to pnlPanel or to the control's Controls
    ''' collection.
    ''' </summary>
    Friend WithEvents TmrTimer As tmrTimer

End Class
