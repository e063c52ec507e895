''' <summary>
''' ホストの印刷画面
''' 処理概要 : ライブラリの印刷基底画面から派生し、コマンドラインで指定された帳票クラスを作成して、
'''            抽出条件を設定し、印刷処理を開始する（印刷・画面確認・Excel・CSV はボタンで選ぶ）。
''' </summary>
Public Class frmPrintHost
    Inherits ComCalLib.frmBasePrintOrg

    Protected Overrides Sub subOvrMakePrintData(ByVal prm_printKind As clsEnum.e_print_kind)
        ' The class named after print on the command line is looked up in the library assembly.
        ' Passing True makes an unknown name throw.
        Dim typPrint As Type = GetType(clsBasePrint).Assembly.GetType("ComCalLib." & pub_strPrintClass, True)
        Dim objPrint As Object = Activator.CreateInstance(typPrint, New Object() {Me})
        ' The first subSetCondition whose parameter count equals the number of leftover arguments
        ' is taken. Each argument is converted in order to its parameter's type. If none matches,
        ' printing runs without conditions.
        Dim mthCond = typPrint.GetMethods().FirstOrDefault(Function(m) m.Name = "subSetCondition" AndAlso m.GetParameters().Length = pub_strConditions.Count)
        If mthCond IsNot Nothing Then
            mthCond.Invoke(objPrint, mthCond.GetParameters().Select(Function(p, i) fncConvert(pub_strConditions(i), p.ParameterType)).ToArray())
        End If
        objPrint.subPrintMain(prm_printKind)
    End Sub

End Class
