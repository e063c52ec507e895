' A PictureBox subclass that adds no members or behaviour of its own.
Option Explicit On
Option Strict On

Public Class picPictureBox
    Inherits System.Windows.Forms.PictureBox

End Class
