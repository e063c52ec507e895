''' <summary>
''' Declares the class without adding any members or inheritance here.
''' </summary>
Public Class frmDkKakunin

End Class
