' Subclass of Timer that adds no members or behaviour.
Option Strict On

Public Class tmrTimer
    Inherits Timer
End Class
