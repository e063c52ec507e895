''' <summary>
''' Declares an empty UserControl base with no members beyond those inherited.
''' </summary>
Public Class uscBaseOrgFlPnl
    Inherits System.Windows.Forms.UserControl

#Region "定数定義"

#End Region
End Class
