' Turns the selection in the uscRdoShurui radio group into a menu kind, either planned (yotei) or
' actual (jisseki), for a print form. When the date button is clicked, the form stores that kind
' in pro_intKonKind. fncGetShurui and fncGetShuruiNm let other code read the same selection as an
' enum value or as a title.
Option Strict On
Option Explicit On
Imports ComCalLib.clsShard
Imports ComCalLib.clsEnum
Imports System.Reflection

Public Class frmHPrintBaseKon

#Region "Enum定義"
    ''' <summary>
    ''' 種別
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum c_idx_shurui As Integer
        yti = 0         '【予定献立】
        jsk = 1         '【実績献立】
    End Enum
#End Region

#Region "Class定義（Class用に拡張しました）"

#End Region

#Region "定数定義"

#End Region

#Region " 変数定義 "
#End Region

#Region " 初期処理 "
    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        '=======================
        '画面コントロールの配置
        '=======================
        InitializeComponent()
    End Sub

    Protected Overrides Sub subOvrEvtDateBtnClick(ByVal fromTo As clsEnum.e_from_to, _
                                                  ByVal prmkey As clsShard.srtPrmKey)
        Try
           ' Any other index leaves pro_intKonKind unchanged. fromTo and prmkey are not used here.
           Select Case uscRdoShurui.Prp_BtnSelectedIdx
                Case c_idx_shurui.yti
                    Me.pro_intKonKind = e_kon_kind.yotei
                Case c_idx_shurui.jsk
                    Me.pro_intKonKind = e_kon_kind.jisseki
            End Select
        Catch ThrowEx As ThrowException
            ThrowEx.subAddKeiro(MethodBase.GetCurrentMethod().DeclaringType.ToString, MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, _
                                        MethodBase.GetCurrentMethod().DeclaringType.ToString, _
                                       MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' 種別名称取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetShuruiNm() As String
        Return uscRdoShurui.fncGetBtnSelectedTitle()
    End Function

    Protected Function fncGetShurui() As e_kon_kind
        ' The value -1 stays as the result when the index matches neither case, so callers must
        ' handle this out-of-range kind.
        Dim retVal As e_kon_kind = CType(-1, e_kon_kind)

        Select Case uscRdoShurui.Prp_BtnSelectedIdx
            Case c_idx_shurui.yti
                retVal = e_kon_kind.yotei
            Case c_idx_shurui.jsk
                retVal = e_kon_kind.jisseki
        End Select

        Return retVal
    End Function
End Class
