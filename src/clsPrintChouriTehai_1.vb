''' <summary>
''' Reuses the clsPrintChouriTehai report unchanged, passing the form straight to its base
''' constructor.
''' </summary>
Public Class clsPrintChouriTehai_1
    Inherits clsPrintChouriTehai

    Public Sub New(ByVal prm_form As frmBasePrintOrg)
        MyBase.New(prm_form)
    End Sub
End Class
