' Overrides the pre-initialization hook to run only the base step; a clsShard.ThrowException gets
' this method's name appended and is rethrown, and any other exception is wrapped in a new one.
Imports System.Reflection

Public Class frmBasePrintHoukoku

    ''' <summary>
    ''' FORMイベント：初期処理（直前）処理
    ''' </summary>
    Protected Overrides Sub subOvrInitBefore()
        Try
            MyBase.subOvrInitBefore()

        Catch oExcept As clsShard.ThrowException
            oExcept.subAddKeiro(MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name)
            Throw
        Catch oExcept As Exception
            Throw New clsShard.ThrowException(oExcept.Message, oExcept, MethodBase.GetCurrentMethod.DeclaringType.ToString, MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub   'subOvrInitBefore

End Class
