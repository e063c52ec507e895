' Stand-in for the commercial Excel-template report library, over NPOI.
' Only the types and members the library calls are here; the values are this stand-in's own.
Namespace AdvanceSoftware.VBReport7

    ''' <summary>
    ''' 色：&amp;H70000000 + n はExcelのパレット番号 n（n = 0 はテンプレートのまま）、それ以外は &amp;HBBGGRR のRGB値
    ''' </summary>
    Public Enum xlColor
        Automatic = &H70000000
        ColorAuto = &H70000000
        NO_COLOR = &H70000000
        Transparent = &H70000000
        xlNone = &H70000000
        xlcolorNone = &H70000000
        ' The reports pass the white names as font and back colour together, meaning "leave it as it is".
        RGB_WHITE = &H70000000
        xlColorRgnWhite = &H70000000
        Black = &H70000008
        BLACK_ = &H70000008
        RGB_BLACK = &H70000008
        xlBlack = &H70000008
        Gray15 = &H70000016
        clrBkGray00 = &H70000016
    End Enum

    ''' <summary>
    ''' 罫線：上位1バイトが線種（0 なし, 1 細線, 2 中線, 3 破線, 4 点線, 5 太線, 6 二重線, 7 極細線）
    ''' </summary>
    Public Enum BorderStyle
        None = 0
        Thin = &H1000000
        ThinBorder = &H1000000
        ThinHorizontal = &H1000000
        SingleHorizontal = &H1000000
        Medium = &H2000000
        Dash = &H3000000
        Dot = &H4000000
        [Double] = &H6000000
        DoubleBorder = &H6000000
        DoubleHorizontal = &H6000000
    End Enum

    Public Enum CellClearMode
        Text = 1
    End Enum

    Public Enum ErrorNo
        NoError = 0
        FileNotFound = 1
        SheetNotFound = 2
        NotStarted = 3
        FormulaError = 4
    End Enum

    Public Enum FontStyle
        Bold = 1
    End Enum

    Public Enum HorizontalAlignment
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum xlScaleMode
        xlScale_PaperSize = 0
    End Enum

    Public Enum xlsLineStyle
        xlLineStyle_SOLID = 0           'Init の既定値
        xlLineStyle_NONE = 1
    End Enum

    Public Enum xlsShapeType
        xlShapeText = 0
    End Enum

    Public Enum xlsTextAlign
        xlText_Align_Left = 0           'Init の既定値
        xlText_Align_Center = 1
    End Enum

    Public Enum xlsTextAnchor
        xlText_Anchor_Top = 0
        xlText_Anchor_BottmeCenter = 1
    End Enum

    Public Enum xlsVersion
        xls2003 = 0
    End Enum

    ''' <summary>
    ''' 印刷向き。呼び出し側が型を Imports するため（Format が Enum.Format に結び付かないよう）列挙型ではなく構造体
    ''' </summary>
    Public Structure PageOrientation
        Private pri_intValue As Integer
        ''' <summary>テンプレートの向きのまま</summary>
        Public Shared ReadOnly orientation_Auto As New PageOrientation()
    End Structure

    ''' <summary>
    ''' セル書式（宣言だけで使われる型）
    ''' </summary>
    Public Class CellFormat
    End Class

    Public Class ReportErrorEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub ReportErrorEventHandler(ByVal sender As Object, ByVal e As ReportErrorEventArgs)

End Namespace
