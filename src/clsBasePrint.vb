' Builds report output from a template workbook through the VBReport Xls report object, while
' subclasses supply the data and layout by overriding the fncOvr/subOvr hooks. A constructor
' records the calling form, the database class and the parameter key, then loads the screen/report
' master row, the stamp labels and the nutrient definitions. subPreviewMain, subPrintMain or
' subGetDataMain then call fncOvrInitBefore and fncOvrGetDataTable and pass the rows on.
' subPrintThread opens the report and a page, lets the subclass set header positions and fill
' cells, then closes both; for CSV it collects text lines instead. subOutput then prints,
' previews, saves the workbook or writes the CSV, chosen by pri_printKind, and the protected
' helpers take 1-based column and row numbers and convert them to the report object's 0-based
' positions.
Option Explicit On
Imports System.Drawing.Printing
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports AdvanceSoftware.VBReport7
Imports AdvanceSoftware.VBReport7.PageOrientation
Imports System.Runtime.InteropServices
Imports ComCalLib.clsEnum
Imports ComCalLib.clsShard

''' <summary>
''' One instance holds the state of one report run in its fields. subSetInitData resets the per-run
''' values at the start of each run, while the screen info, stamp slots and nutrient list loaded by
''' the constructor stay for the object's lifetime. Subclasses override the Overridable members and
''' call the protected helpers from inside them; most helpers write straight into pri_rpXls, so they
''' are meant to run while a report page is open.
''' </summary>
Public Class clsBasePrint

    ''' <summary>
    ''' 画面帳票情報
    ''' 作成日時：2013/01/24
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure srtPrintGmnInfo

        ''' <summary>
        ''' The backing fields of the screen/report master row that subGetGmnInfo fills. Because
        ''' this is a Structure, pro_GmnInfo holds the value itself: setting a property on that
        ''' field writes into it, but a copy taken into a local variable would not change the stored
        ''' row.
        ''' </summary>
        Private _intGmnNo As Integer
        Private _strGmnName As String
        ''' <summary>
        ''' Backs sgShowNo and holds an Integer, despite the str prefix in its name.
        ''' </summary>
        Private _strShowNo As Integer
        Private _strFileName As String
        Private _strGmnTitle As String
        ''' <summary>
        ''' Backs sgShowCount and is read from the 出力栄養価数 column of the master row.
        ''' </summary>
        Private _intShowCount As Integer

        ''' <summary>
        ''' 画面番号
        ''' </summary>
        ''' <remarks></remarks>
        Public Property sgGmnNo As Integer
            Get
                Return _intGmnNo
            End Get
            Set(ByVal value As Integer)
                _intGmnNo = value
            End Set
        End Property
        ''' <summary>
        ''' 画面名
        ''' </summary>
        ''' <remarks></remarks>
        Public Property sgGmnName As String
            Get
                Return _strGmnName
            End Get
            Set(ByVal value As String)
                _strGmnName = value
            End Set
        End Property
        ''' <summary>
        ''' 表示順序
        ''' </summary>
        ''' <remarks></remarks>
        Public Property sgShowNo As Integer
            Get
                Return _strShowNo
            End Get
            Set(ByVal value As Integer)
                _strShowNo = value
            End Set
        End Property
        ''' <summary>
        ''' ファイル名
        ''' </summary>
        ''' <remarks></remarks>
        Public Property sgFileName As String
            Get
                Return _strFileName
            End Get
            Set(ByVal value As String)
                _strFileName = value
            End Set
        End Property
        ''' <summary>
        ''' 画面帳票タイトル
        ''' </summary>
        ''' <remarks></remarks>
        Public Property sgGmnTitle As String
            Get
                Return _strGmnTitle
            End Get
            Set(ByVal value As String)
                _strGmnTitle = value
            End Set
        End Property
        ''' <summary>
        ''' 出力栄養価数
        ''' </summary>
        ''' <remarks></remarks>
        Public Property sgShowCount As Integer
            Get
                Return _intShowCount
            End Get
            Set(ByVal value As Integer)
                _intShowCount = value
            End Set
        End Property

    End Structure

    ''' <summary>
    ''' Small condition holders for subclasses. CdtnSub_RangeDt is the one this class reads, in
    ''' fncGetYmdJp.
    ''' </summary>
    Protected Structure CdtnSub_No
        Dim intNo As Integer
        Dim strNm As String
    End Structure
    Protected Structure CdtnSub_RangeDt
        ''' <summary>
        ''' Start and end dates kept as strings and handed unchanged to clsDate, which does the
        ''' formatting.
        ''' </summary>
        Dim strS As String
        Dim strE As String
    End Structure
    Protected Structure CdtnSub_RangeNo
        Dim intS As Integer
        Dim intE As Integer
    End Structure

    ''' <summary>
    ''' 印刷起動元
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_print_parent As Integer
        ''' <summary>
        ''' The constructor that takes a frmBasePrintOrg sets print and the other two constructors
        ''' set gmn. subOutput copies the parent form's caption onto the preview form only when the
        ''' value is print.
        ''' </summary>
        print = 1       ' 一覧印刷部から
        gmn = 2         ' 個別画面から
    End Enum
    ''' <summary>
    ''' 印刷処理状況
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum c_print_status As Integer
        ''' <summary>
        ''' Tracks what pri_rpXls has open. subReportStart moves it to report_open, subPageStart to
        ''' page_open, subPageEnd back to report_open and subReportEnd to none. The Finally block of
        ''' subPrintThread reads it to close whatever an exception left open.
        ''' </summary>
        none = 0
        report_open
        page_open
    End Enum

    ''' <summary>
    ''' ヘッダ項目
    ''' </summary>
    ''' <remarks></remarks>
    Structure srtPrintHeader
        ''' <summary>
        ''' A fresh value is created at the start of every subPrintThread run and then filled by the
        ''' subHeadItemSet* helpers inside subOvrHeadItemSet. subHeaderSet writes the title, print
        ''' date, items and nutrient names and units at each page start. The stamp position is drawn
        ''' by subHeaderOuinSet, and srtPage is stored but not written by subHeaderSet.
        ''' </summary>
        Dim srtTitle As srtPrintHeaderSub               '0.タイトル情報
        Dim srtPrintDate As srtPrintHeaderSub           '1.印刷日情報
        Dim srtPage As srtPrintHeaderSub                '2.ページ数情報
        Dim srtItemNm() As srtPrintHeaderSub         '3.一般項目
        ''' <summary>
        ''' Number of used entries in srtItemNm. subHeadItemSetItem grows the array by exactly one
        ''' element per call, so the array length always equals this count.
        ''' </summary>
        Dim intItemCnt As Integer
        Dim srtOuinPos As srtPrintHeaderSub             '4.押印位置情報
        ''' <summary>
        ''' The array index equals the nutrient index. Each single-entry setter ReDims with Preserve
        ''' up to the index it is given, so the entries must be set in ascending order; calling with
        ''' a smaller index afterwards would cut off the higher entries.
        ''' </summary>
        Dim srtEiyoNmPos() As srtPrintHeaderSub         '5.栄養価名情報
        Dim srtEiyoTaniPos() As srtPrintHeaderSub       '6.栄養価単位情報
    End Structure

    ''' <summary>
    ''' ヘッダ項目（サブ）
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure srtPrintHeaderSub
        ''' <summary>
        ''' subHeaderSet skips any entry whose blnPrint is False. When blnNumFlg is set, strValue is
        ''' parsed back to a Double before it is written, so the cell gets a number. dblX, dblY and
        ''' intSize are used only for the stamp position.
        ''' </summary>
        Dim blnPrint As Boolean             '印刷有無
        Dim strValue As String              'データ値
        Dim intCol As Integer               '列
        Dim intRow As Integer               '行
        Dim blnNumFlg As Boolean            '数値フラグ
        Dim dblX As Double                  'X座標
        Dim dblY As Double                  'Y座標
        Dim intSize As e_com_size           'サイズ（押印）
    End Structure

    ''' <summary>
    ''' 押印情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure srtPrintOuinInfo
        ''' <summary>
        ''' One stamp slot. subGetOuinInfo fills the slots from the right-hand end, and
        ''' subDataItemSetOuin draws one label box and one empty box for each slot that has blnPrint
        ''' set.
        ''' </summary>
        Dim blnPrint As Boolean         '印刷有無
        Dim strValue As String          '押印値
    End Structure

    ''' <summary>
    ''' 献立種類
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure srtShnKey
        ''' <summary>
        ''' Key of one food row, filled by fncCreateShnKey from the 食品群, 食品コード and 食品枝番 columns.
        ''' </summary>
        Dim intGun As Integer       '食品群
        Dim intCode As Integer      '食品コード
        Dim strEda As String        '食品枝番
    End Structure
    ''' <summary>
    ''' 献立構成情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure srtShnKsi
        Dim intPos As Integer           '表示位置
        Dim strNm As String             '食品名
        Dim decBase As Decimal          '基本量
        Dim decTotal As Decimal         '総使用量
        Dim decAverage As Decimal       '平均使用量
        Dim decRation As Decimal        '変換率
        Dim decEiyoTotal() As Decimal   '栄養価(総使用量)
        Dim dblEiyo() As Double         '栄養価(食品100g中)
    End Structure

    ''' <summary>
    ''' 食数情報
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure srtShokusu
        Dim strGakunen_nm As String
        Dim intJitu_nin As Integer
        Dim dblKan_nin As Double
        Dim decKan_ritu As Decimal

    End Structure

    ''' <summary>
    ''' Number of stamp slots. It is also the upper bound of the 出力項目番号 filter in subGetOuinInfo and
    ''' the upper index of pri_srtOuinInfo, which therefore has indexes 0 to 4; slot 0 is never
    ''' used.
    ''' </summary>
    Private Const pri_conMaxOuinCnt As Integer = 4              '押印最大数

    '固定行列サイズ一覧
    Protected Const pro_conMaxGakunenNo As Integer = 13         '学年数
    Protected Const pro_conShnKsiGrpCd As Integer = 0           '献立構成ボタンの食品群コード
    ''' <summary>
    ''' Font used for the text boxes drawn by subDataItemSetTxtBox and by the stamp routine.
    ''' </summary>
    Private Const pri_conFontNm As String = "ＭＳ ゴシック"     'フォント名(基本)
    '進捗バー文言
    Private Const pri_conPrgrsBarMsg_print As String = "を印刷中"         '進捗バー文言（印刷中）
    ''' <summary>
    ''' Each of these suffixes is appended to sgGmnName to form the progress dialog text. For
    ''' example, a screen named 献立表 in print mode shows 献立表を印刷中. Only the list-print constructor
    ''' copies them into pri_strPrgrsBarMsg, indexed by e_print_kind.
    ''' </summary>
    Private Const pri_conPrgrsBarMsg_preview As String = "をﾌﾟﾚﾋﾞｭｰ中"   '進捗バー文言（プレビュー中）
    Private Const pri_conPrgrsBarMsg_excel_out As String = "をExcel出力中" '進捗バー文言（Excel出力中）
    Private Const pri_conPrgrsBarMsg_csv_out As String = "をCSV出力中"    '進捗バー文言（CSV出力中）
    '印刷時に記載するコメント文字列
    Protected Const pro_conAlrComment As String = "※「表示設定」を行ったアレルギー食品には★を表示しています"
    Protected Const pro_conZanshoku As String = "残食量加味"
    Protected Const pro_conTaxComment = "※税込表示です"
    Protected Const pro_conKeigenComment As String = "※印は軽減税率対象食品です"
    Protected Const pro_conRyoShokusuuComment As String = "※料理毎の食数設定は反映されません"
    ''' <summary>
    ''' Index 0 is an empty string and indexes 1 to 3 hold the labels, so the array can be indexed
    ''' directly by a kind number that starts at 1.
    ''' </summary>
    Protected pro_strKonKind() As String = New String() {"", "基本", "予定", "実績"}

    Protected pro_form As frmBaseOrg                            '親フォーム
    ''' <summary>
    ''' Set only by the list-print constructor and Nothing for the other two. With Nothing,
    ''' subPrintMain returns at once, fncCheckAbort returns False, progress count-up changes
    ''' nothing, and subHeadItemSetPrintDate always prints the date.
    ''' </summary>
    Protected pro_form_pri As frmBasePrintOrg                   '印刷フォーム
    Protected pro_clsCom As New clsCommon                       '共通関数クラス
    Protected pro_srtPrmkey As clsShard.srtPrmKey               'パラメータキー情報
    Protected pro_clsDb As clsDbMain                            'データベースクラス
    Protected pro_clsDate As New clsDate()                      '日付クラス
    ''' <summary>
    ''' Taken from gmn_prt_no of the parameter key. It selects the master rows in subGetGmnInfo,
    ''' subGetOuinInfo and the nutrient loaders.
    ''' </summary>
    Protected pro_printNo As clsEnum.e_gmn_prt_no               '一覧・画面から判定する帳票No
    ''' <summary>
    ''' subSetInitData resets it and the main routines set it to True when the fetched table has
    ''' rows. subPrintThread builds output only when it is True, and subOutput shows the no-data
    ''' message when it is False.
    ''' </summary>
    Protected pro_blnDataExistsFlg As Boolean = False           '印刷データ存在有無

    ''' <summary>
    ''' Set to pri_intRowStart before the data fetch and again at every page start in subPageStart.
    ''' Subclasses advance it while writing rows, so after subNewPage it starts over from the
    ''' configured start row.
    ''' </summary>
    Protected pro_intRowCnt As Integer                          '行数
    Protected pro_konGenNo As Integer                           '献立世代
    Protected pro_timeKbn As Integer                            '時間区分
    Protected pro_shokushuKbn As Integer                        '食種区分
    Protected pro_picDir As String                              '画像ディレクトリ
    Protected pro_sys_inf As clsShard.srtSystem                 'システム情報
    Protected pro_srtEiyoInfo() As clsShard.srtEiyoka           '栄養価情報
    ''' <summary>
    ''' Entry count of pro_srtEiyoInfo after the last load. The loaders reset it to 0 first, so with
    ''' no master rows it stays 0 and every loop over nutrients is skipped.
    ''' </summary>
    Protected pro_intEiyoMax As Integer                         '栄養価最大数
    Protected pro_clsPrintFunc As clsPrintFunc                  '印刷共通関数クラス

    ''' <summary>
    ''' When not empty, subNewPage uses it in place of its own argument, and subPrintThread opens
    ''' the first page with it; an empty value opens the first page as Sheet1.
    ''' </summary>
    Protected pro_strSheetNm As String = ""                     'シート名
    ''' <summary>
    ''' subInit resets it to an empty string, and only the constructor called from a print screen
    ''' then sets it to pub_strWkPlace.
    ''' </summary>
    Protected pro_strTblNm_Pre As String                        'テーブル名接頭辞
    ''' <summary>
    ''' subGetDataMain sets it to False; this class itself never reads it, so it is there for
    ''' subclass code.
    ''' </summary>
    Protected pro_blnOutput As Boolean = True                   'データセット終了後の出力処理有無
    Protected pro_srtPrmkey_Form As clsShard.srtPrmKey          'パラメータキー情報
    Protected pro_strUserNm As String                           'ログインユーザー名

    Private pri_parent As c_print_parent
    Private pri_intRowStart As Integer                              '行開始位置
    Private pri_srtHeader As srtPrintHeader                         'ヘッダ項目
    ''' <summary>
    ''' Set by subSetInitData at the start of every run. It selects the branch in subPrintThread and
    ''' subOutput and which flag subPageBreak honours.
    ''' </summary>
    Private pri_printKind As clsEnum.e_print_kind                   '印刷/プレビュー区分
    Private pri_intPageCnt As Integer                               'ページ数(内部使用)
    ''' <summary>
    ''' When False, preview opens the template without ExcelMode, apart from one named template.
    ''' subSetExcelCalc changes it, and subSetInitData does not reset it between runs.
    ''' </summary>
    Private pri_blnExcelCalc As Boolean = False                     'Excelの計算結果有無(プレビュー用)
    Private pri_blnCngSheet As Boolean                              'シート作成有無
    Private pri_orient As PageOrientation                           '印刷向き
    ''' <summary>
    ''' pri_scale and pri_paperKind are passed to the page size setting in subPageStart for every
    ''' page.
    ''' </summary>
    Private pri_scale As Integer                                    '拡大率
    Private pri_paperKind As PaperKind                              ''用紙

    ''' <summary>
    ''' Read from the print form by the list-print constructor. excel_out and csv_out write to this
    ''' path, and a preview sent to Excel overwrites it with the path of a temporary file.
    ''' </summary>
    Private pri_strOutputFile As String                             '出力ファイル

    Private pri_blnPrintStatus As c_print_status                    '印刷処理状況

    ''' <summary>
    ''' Row count of the last fetched table. It becomes the progress bar maximum unless a subclass
    ''' has set one.
    ''' </summary>
    Private pri_intDataCnt As Integer                               '印刷データ数
    ''' <summary>
    ''' A value of 0 means the bar maximum is the data row count. subSetInitData resets it each run,
    ''' so a subclass must call subPrgrsBarSetMaxValue afterwards, in fncOvrInitBefore or
    ''' fncOvrGetDataTable, for its value to take effect.
    ''' </summary>
    Private pri_intPrgrsBarMaxValue As Integer = 0                               'プログレスバー最大値

    ''' <summary>
    ''' The directory is joined directly to the template file name by fncGetInputFile, so it must
    ''' already end with a path separator.
    ''' </summary>
    Private pri_excel_dir As String
    ''' <summary>
    ''' Caption used for message boxes. subInit derives it from the parent form's Text.
    ''' </summary>
    Private pri_strCaption As String

    ''' <summary>
    ''' Set to True just before subPrintMain starts the form's background processing, so its Finally
    ''' block leaves the cursor as it is instead of resetting it.
    ''' </summary>
    Private pri_blnBgProcExec As Boolean = False
    ''' <summary>
    ''' One string per CSV line. A new list is created in the CSV branch of subPrintThread,
    ''' subWriteCsv appends to it, and subOutput writes it out.
    ''' </summary>
    Private pri_strCsvData As ArrayList
    ''' <summary>
    ''' The single report object of the instance. Every helper writes into it, and each constructor
    ''' attaches xlsReport_Error to its Error event once.
    ''' </summary>
    Private pri_rpXls As New AdvanceSoftware.VBReport7.Xls.XlsReport()
    ''' <summary>
    ''' The table of the current run. subPrintThread passes it to subOvrDataSet or subOvrCsvDataSet.
    ''' </summary>
    Private pri_dt As DataTable
    ''' <summary>
    ''' 進捗ダイアログのタイトル文言項目
    ''' </summary>
    ''' <remarks></remarks> 
    Private pri_strPrgrsBarMsg(4) As String
    ''' <summary>
    ''' Filled by subGetGmnInfo. The constructor called from a report screen does not load it, so
    ''' with that constructor it keeps its default values.
    ''' </summary>
    Protected Friend pro_GmnInfo As srtPrintGmnInfo                     '画面帳票情報

    ''' <summary>
    ''' Declared with an upper bound of pri_conMaxOuinCnt, so it holds five slots; only indexes 1 to
    ''' 4 are read and written.
    ''' </summary>
    Private pri_srtOuinInfo(pri_conMaxOuinCnt) As srtPrintOuinInfo      '押印情報


    ''' <summary>
    ''' コンストラクタ（一覧印刷から呼ばれるもの）
    ''' </summary>
    ''' <param name="prm_form">印刷元親フォーム</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBasePrintOrg)

        MyBase.New()

        ' Constructor for list printing. The database class and the parameter key are taken from
        ' the print form itself, and subInit must run first because the master loaders below read
        ' pro_printNo and pro_clsDb through fncGetDb.
        pri_parent = c_print_parent.print

        '初期化処理
        subInit(prm_form, prm_form.fncGetClsDb, prm_form.fncGetPrmkey)

        ' Assigned only here, which is why subPrintMain and the progress helpers work only with
        ' this constructor.
        pro_form_pri = prm_form

        '印刷画面と共通パラメータ
        pri_scale = prm_form.fncGetScale                                        '拡大率
        ' The form's e_youshi value is converted to the PaperKind used by the page size setting.
        pri_paperKind = fncGetYoushi(prm_form.fncGetYoushi)                     '用紙

        ' The output path is read once at construction, so a later change on the form is not seen
        ' by this instance.
        pri_strOutputFile = prm_form.pub_strOutputFile

        '画面帳票情報取得
        subGetGmnInfo()
        '押印情報取得
        subGetOuinInfo()
        '栄養価情報取得
        subGetEiyoMInfo()


        '印刷待機フォーム内で使用する項目
        pri_strPrgrsBarMsg(e_print_kind.print) = pri_conPrgrsBarMsg_print
        ' Only this constructor fills the progress messages. subPrintMain, their only reader,
        ' exits early unless pro_form_pri is set, and only this constructor sets it, so the other
        ' constructors never need them.
        pri_strPrgrsBarMsg(e_print_kind.preview) = pri_conPrgrsBarMsg_preview
        pri_strPrgrsBarMsg(e_print_kind.excel_out) = pri_conPrgrsBarMsg_excel_out
        pri_strPrgrsBarMsg(e_print_kind.csv_out) = pri_conPrgrsBarMsg_csv_out

        ' The form receives this instance before clsPrintFunc is created, so at this point the
        ' instance already has its master data loaded.
        pro_form_pri.subSetClsPrint(Me)

        '印刷共通関数クラス作成
        pro_clsPrintFunc = New clsPrintFunc(Me)

        ' Report errors raised by pri_rpXls go to xlsReport_Error, which shows them and stops
        ' processing with a UserException.
        AddHandler pri_rpXls.Error, AddressOf xlsReport_Error

    End Sub

    ''' <summary>
    ''' コンストラクタ（印刷画面から呼ばれるもの）
    ''' </summary>
    ''' <param name="prm_form">印刷元親フォーム</param>
    ''' <param name="prm_scale">拡大率</param>
    ''' <param name="prm_paperKind">用紙</param>
    ''' <param name="prm_srtPrmkey">パラメータキー情報</param>
    ''' <param name="prm_clsDb">データベースクラス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBaseOrg, ByVal prm_scale As Integer, ByVal prm_paperKind As e_youshi, ByVal prm_srtPrmkey As clsShard.srtPrmKey, ByVal prm_clsDb As clsDbMain)
        MyBase.New()

        ' Constructor for printing from a single screen. The caller supplies scale, paper,
        ' parameter key and database class instead of reading them from a print form.
        pri_parent = c_print_parent.gmn

        subInit(prm_form, prm_clsDb, prm_srtPrmkey)

        ' subInit has just reset the table prefix to an empty string, so this assignment must come
        ' after it.
        pro_strTblNm_Pre = pub_strWkPlace

        '印刷画面と共通パラメータ
        pri_scale = prm_scale                    '拡大率

        '用紙を書き換え（印字範囲が異なるため）
        pri_paperKind = fncGetYoushi(prm_paperKind)    '用紙

        ' The same method as subGetGmnInfo, since Visual Basic names are case-insensitive. An
        ' empty master result ends construction with a UserException.
        SubGetGmnInfo()

        '押印情報取得
        subGetOuinInfo()
        '栄養価情報取得
        subGetEiyoMInfo()

        '印刷共通関数クラス作成
        pro_clsPrintFunc = New clsPrintFunc(Me)

        AddHandler pri_rpXls.Error, AddressOf xlsReport_Error

    End Sub


    ''' <summary>
    ''' コンストラクタ（帳票画面から呼ばれるもの）
    ''' </summary>
    ''' <param name="prm_form">印刷元親フォーム</param>
    ''' <param name="prm_srtPrmkey">パラメータキー情報</param>
    ''' <param name="prm_clsDb">データベースクラス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prm_form As frmBaseOrg, ByVal prm_srtPrmkey As clsShard.srtPrmKey, ByVal prm_clsDb As clsDbMain)
        ' Constructor for report screens. It loads only the nutrient definitions, so pro_GmnInfo,
        ' the stamp slots, the scale and the paper keep their default values with this
        ' constructor.
        MyBase.New()

        pri_parent = c_print_parent.gmn


        subInit(prm_form, prm_clsDb, prm_srtPrmkey)

        SubGetEiyoMInfo()
        '印刷共通関数クラス作成
        pro_clsPrintFunc = New clsPrintFunc(Me)

        AddHandler pri_rpXls.Error, AddressOf xlsReport_Error
    End Sub

    Private Sub xlsReport_Error(ByVal sender As Object, ByVal e As ReportErrorEventArgs)

        ' Builds the message detail as number, colon, text; error 12 with message X gives "12:X".
        Dim strMsg As String = pri_rpXls.ErrorNo.ToString & ":" & pri_rpXls.ErrorMessage
        clsShard.fncShowMessage(clsEnum.e_msg_no.e_print, pri_strCaption, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, strMsg, False)

        ' Throwing after the message stops the running report work, so processing does not
        ' continue past a reported error.
        Throw New UserException("", MessageBoxIcon.Exclamation, -1)


    End Sub

    ''' <summary>
    ''' 初期化処理あつめ
    ''' </summary>
    ''' <param name="prm_form">印刷元フォーム</param>
    ''' <param name="prm_clsDb">データベースクラス</param>
    ''' <param name="prm_srtPrmkey">パラメータキー情報</param>
    ''' <remarks></remarks>
    Private Sub subInit(ByVal prm_form As frmBaseOrg, ByVal prm_clsDb As clsDbMain, ByVal prm_srtPrmkey As clsShard.srtPrmKey)

        ' Copies the parameter key items into fields that subclasses and the getters read. The
        ' whole key is also kept in pro_srtPrmkey_Form for fncGetPrmkey_Form.
        pro_form = prm_form
        pro_clsDb = prm_clsDb
        pro_printNo = prm_srtPrmkey.gmn_prt_no
        pro_konGenNo = prm_srtPrmkey.kon_gen_no           ' 献立世代
        pro_timeKbn = prm_srtPrmkey.time_div        ' 時間区分
        pro_shokushuKbn = prm_srtPrmkey.shokusyu_kbn     ' 食種区分
        pro_picDir = prm_srtPrmkey.pic_dir
        pro_sys_inf = prm_srtPrmkey.sys_inf
        pro_strUserNm = prm_srtPrmkey.user_nm
        pri_excel_dir = prm_srtPrmkey.excel_dir
        pro_srtPrmkey_Form = prm_srtPrmkey

        ' Removes the system-name prefix from the form title. If pub_SysNm is ABC and the form
        ' text is "ABC - 献立表", the caption becomes "献立表"; text without that prefix is kept whole.
        pri_strCaption = pro_form.Text.Replace(pub_SysNm & " - ", "")
        pro_strTblNm_Pre = ""

    End Sub

    ''' <summary>
    ''' 用紙を変換する
    ''' </summary>
    ''' <param name="prm_paperKind">用紙</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncGetYoushi(ByVal prm_paperKind As e_youshi) As PaperKind

        ' Maps the three paper sizes the application offers onto the printing library's PaperKind
        ' values.
        Select Case prm_paperKind
            Case clsEnum.e_youshi.a4
                Return PaperKind.A4
            Case clsEnum.e_youshi.a3
                Return PaperKind.A3
            Case clsEnum.e_youshi.b4
                Return PaperKind.B4
        End Select

    End Function

    ''' <summary>
    ''' 印刷実処理(プレビュー用)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subPreviewMain()

        ' Synchronous preview path: it resets run state for preview, runs the subclass hooks,
        ' builds the report in the current thread through subPrintThread, and then calls
        ' subOutput, which opens the viewer or Excel. subOutput also runs when no rows were found
        ' and then shows the no-data message.
        Dim blnInitRtn As Boolean
        Dim dtTable As DataTable

        Try

            subSetInitData(e_print_kind.preview)

            '印刷処理前処理
            blnInitRtn = fncOvrInitBefore()
            ' A False result from the subclass aborts quietly, before any data is fetched and
            ' without a message.
            If blnInitRtn = False Then Return

            ' Reset before the fetch, so a subclass fetch that reads pro_intRowCnt sees the
            ' configured start row.
            pro_intRowCnt = pri_intRowStart

            '変数にデータテーブルの格納
            dtTable = fncOvrGetDataTable()     'オーバーライドで各クラスから

            ' The Using block disposes the table when it ends. subPrintThread runs inside the
            ' block, so pri_dt is still usable during the whole build.
            Using dtTable
                pri_dt = dtTable

                If dtTable.Rows.Count > 0 Then

                    pro_blnDataExistsFlg = True

                    pri_intDataCnt = dtTable.Rows.Count

                    '印刷スレッド呼び出し
                    subPrintThread()

                End If
            End Using

            subOutput()

        Catch ex As ThrowException
            ' The base exception type decides the outcome: a ComCalLib.PrintException ends the
            ' preview silently, also skipping subOutput, and any other ThrowException goes up
            ' unchanged.
            Dim strTrow_nm As String = ex.GetBaseException.GetType.ToString

            If strTrow_nm = "ComCalLib.PrintException" Then
            Else
                Throw
            End If

        Catch ex As Exception
            ' Any other exception is wrapped with this class and method name, so the caller
            ' receives one exception type.
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub


    ''' <summary>
    ''' 印刷実処理(印刷用)
    ''' </summary>
    ''' <param name="prm_printKind">印刷種別</param>
    ''' <remarks></remarks>
    Public Sub subPrintMain(ByVal prm_printKind As e_print_kind)

        ' Entry point for print, Excel and CSV output started from the list-print form. It resets
        ' run state, runs the subclass hooks, starts the progress bar when rows exist, and then
        ' starts the form's background processing; this method itself neither builds nor outputs
        ' the report.
        Dim blnInitRtn As Boolean
        Dim dtTable As DataTable
        Dim strInfo As String
        Dim intValue As Integer

        Try

            '親が存在しない場合は閉じることとする。
            If IsNothing(pro_form_pri) Then
                ' Without a print form there is no progress bar or background runner to use, so
                ' the call does nothing.
                Exit Sub
            End If

            '初期値設定
            subSetInitData(prm_printKind)

            '印刷処理前処理
            blnInitRtn = fncOvrInitBefore()
            If blnInitRtn = False Then Exit Sub

            pro_intRowCnt = pri_intRowStart

            '変数にデータテーブルの格納
            'オーバーライドで各クラスから
            dtTable = fncOvrGetDataTable()

            Using dtTable

                pri_dt = dtTable

                '印刷するデータがある場合
                If dtTable.Rows.Count > 0 Then
                    pro_blnDataExistsFlg = True
                    pri_intDataCnt = dtTable.Rows.Count

                    ' Progress text and maximum. With 120 rows and no subclass maximum the bar
                    ' runs to 120; if fncOvrInitBefore called subPrgrsBarSetMaxValue(40), it runs
                    ' to 40.
                    strInfo = pro_GmnInfo.sgGmnName & pri_strPrgrsBarMsg(prm_printKind)
                    intValue = CInt(IIf(pri_intPrgrsBarMaxValue = 0, pri_intDataCnt, pri_intPrgrsBarMaxValue))

                    pro_form_pri.subPrgrsBarStart(strInfo, intValue, 0)

                    ' The form's controls stay disabled while output runs; nothing in this class
                    ' enables them again.
                    pro_form_pri.subCtrlAllDisabled()

                End If

                ' Set before the hand-off whether or not rows were found; the later steps check
                ' pro_blnDataExistsFlg themselves.
                pri_blnBgProcExec = True

                pro_form_pri.subPrintThreadStart()     'バックグラウンド非同期処理呼び出し

            End Using

            '親フォームが無効のままなので最後まで実行するクラス内にて実行

        Catch ex As ThrowException
            Dim strTrow_nm As String = ex.GetBaseException.GetType.ToString

            If strTrow_nm = "ComCalLib.PrintException" Then
                ' A PrintException ends the run, and the wait cursor is reset here because no
                ' background work was started.
                pro_form.Cursor = Cursors.Default
            Else
                Throw
            End If

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        Finally

            ' When the background work was started, the cursor is left for that path to restore.
            If pri_blnBgProcExec = False Then
                pro_form.Cursor = Cursors.Default
            End If

        End Try

    End Sub

    ''' <summary>
    ''' 印刷データ取得実処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subGetDataMain()

        ' Fetches the data and passes it straight to subOvrDataSet without resetting run state,
        ' opening a report or calling subOutput. pri_printKind and the other run fields therefore
        ' keep the values of the last run.
        Dim blnInitRtn As Boolean
        Dim dtTable As DataTable

        Try

            '印刷処理前処理
            pro_blnOutput = False
            blnInitRtn = fncOvrInitBefore()
            If blnInitRtn = False Then Exit Sub

            'オーバーライドで各クラスから
            dtTable = fncOvrGetDataTable()

            Using dtTable
                '印刷するデータがある場合
                If dtTable.Rows.Count > 0 Then
                    subOvrDataSet(dtTable)
                End If
            End Using

        Catch ex As ThrowException
            Dim strTrow_nm As String = ex.GetBaseException.GetType.ToString

            If strTrow_nm = "ComCalLib.PrintException" Then
            Else
                Throw
            End If

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub
    ''' <summary>
    ''' 初期値設定
    ''' </summary>
    ''' <param name="prm_printKind">印刷種別</param>
    ''' <remarks></remarks>
    Private Sub subSetInitData(ByVal prm_printKind As e_print_kind)
        ' Resets the per-run state. The page counter goes back to 0, so the pages of this run are
        ' named Page1, Page2 and so on.
        pri_blnPrintStatus = c_print_status.none
        pri_intPageCnt = 0

        pri_printKind = prm_printKind

        pro_blnDataExistsFlg = False

        'クラス継承で上書きできるように
        pri_intPrgrsBarMaxValue = 0
        pri_blnCngSheet = False                                         'シート作成無

        ' pri_blnCngSheet ends up True for every kind except excel_out.
        If prm_printKind <> e_print_kind.excel_out Then
            pri_blnCngSheet = True                                          'シート作成有
        End If

    End Sub

    ''' <summary>
    ''' 印刷スレッド呼び出し
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subPrintThread()


        ' Public so the print form can run it. It builds the output for pri_dt only when rows
        ' exist: a workbook for print, preview and Excel output, or text lines for CSV.
        Try
            'データが取得できている場合
            If pro_blnDataExistsFlg = True Then

                '印刷オブジェクト作成開始
                If pri_printKind <> e_print_kind.csv_out Then

                    '構造体初期化
                    pri_srtHeader = New srtPrintHeader

                    'ヘッダ情報設定（オーバーライド）
                    subOvrHeadItemSet()

                    'レポート開始
                    subReportStart()

                    ' The first page takes pro_strSheetNm; when that is empty, subPageStart falls
                    ' back to Sheet1.
                    subPageStart(pro_strSheetNm)

                    'データ印字
                    subOvrDataSet(pri_dt)

                    subPageEnd()

                    subReportEnd()

                Else
                    ' A new list per run keeps lines from an earlier CSV run out of this file.
                    pri_strCsvData = New ArrayList

                    subOvrCsvDataSet(pri_dt)

                End If
            End If

            If fncCheckAbort() Then
                Exit Sub
            End If

        Catch ex As ThrowException

            Dim strTrow_nm As String = ex.GetBaseException.GetType.ToString

            If strTrow_nm = "ComCalLib.PrintException" Then
            Else
                Throw ex
            End If

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        Finally

            ' After a normal run the status is already none, so nothing happens here. After an
            ' exception an open page is closed first, which sets the status to report_open, so the
            ' second check then closes the report too; that is why these are two separate Ifs and
            ' not an ElseIf.
            If pri_blnPrintStatus = c_print_status.page_open Then
                subPageEnd()
            End If

            If pri_blnPrintStatus = c_print_status.report_open Then
                subReportEnd()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' 印刷ループ中断かどうか
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncCheckAbort() As Boolean

        ' Without a print form there is nothing that can request an abort, so the result stays
        ' False.
        fncCheckAbort = False

        If Not IsNothing(pro_form_pri) Then
            If pro_form_pri.fncCheckAbort = True Then
                fncCheckAbort = True
            End If
        End If

    End Function

    ''' <summary>
    ''' プログレスバーの上限を設定する
    ''' </summary>
    ''' <param name="prm_intMax">プログレスバーの上限数</param>
    ''' <remarks></remarks>
    Protected Sub subPrgrsBarSetMaxValue(ByVal prm_intMax As Integer)

        pri_intPrgrsBarMaxValue = prm_intMax

    End Sub

    ''' <summary>
    ''' プログレスバーをカウントアップする
    ''' </summary>
    ''' <returns>カウントアップ  True / 中断   False </returns>
    ''' <remarks></remarks>
    Protected Function fncPrgrsBarCountUp() As Boolean

        ' The abort check comes first, so when the user has asked to stop the bar is not advanced
        ' and the caller gets False. Without a print form the result is True.
        fncPrgrsBarCountUp = True

        If fncCheckAbort() Then
            fncPrgrsBarCountUp = False
            Exit Function
        End If

        If Not IsNothing(pro_form_pri) Then
            pro_form_pri.subPrgrsBarCountUp()
        End If

    End Function

    ''' <summary>
    ''' プログレスバーをカウントアップする（カウント数指定）
    ''' </summary>
    ''' <param name="prm_intCnt">カウント数</param>
    ''' <returns>カウントアップ  True / 中断   False </returns>
    ''' <remarks></remarks>
    Protected Function fncPrgrsBarCountUp(ByVal prm_intCnt As Integer) As Boolean
        Dim intCnt As Integer

        ' A count below 1 returns the Boolean default, False, without touching the bar. Otherwise
        ' it counts up one step at a time and stops at the first abort: for a count of 3 with an
        ' abort seen on the second step, the bar advances once and the result is False.
        If prm_intCnt < 1 Then
            Exit Function
        End If

        For intCnt = 1 To prm_intCnt
            fncPrgrsBarCountUp = fncPrgrsBarCountUp()
            If fncPrgrsBarCountUp = False Then
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' 事前共通処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrInitBefore() As Boolean

        ' The base version always allows the run to continue.
        Return True

    End Function

    ''' <summary>
    ''' データテーブル作成関数
    ''' </summary>
    ''' <returns>印刷用データテーブル</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncOvrGetDataTable() As DataTable

        ' The base version returns an empty table, so a subclass that does not override it always
        ' ends in the no-data path.
        Return New DataTable

    End Function

    ''' <summary>
    ''' 印刷データ設定
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrDataSet(ByVal prm_dt As DataTable)

    End Sub

    ''' <summary>
    ''' csv印刷データ設定
    ''' </summary>
    ''' <param name="prm_dt">データテーブル</param>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrCsvDataSet(ByVal prm_dt As DataTable)

    End Sub

    ''' <summary>
    ''' ヘッダ項目設定
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrHeadItemSet()

    End Sub

    ''' <summary>
    ''' タイトルのセットを行います。
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_strGmnTitle">帳票画面タイトル変更があった場合のタイトル文字列</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetTitle(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, Optional ByVal prm_strGmnTitle As String = "")

        ' Only one title is kept, so a later call replaces the earlier position and text.
        pri_srtHeader.srtTitle.blnPrint = True                                          '印刷有り
        pri_srtHeader.srtTitle.intRow = prm_row_idx                                     '行
        pri_srtHeader.srtTitle.intCol = prm_col_idx                                     '列

        ' The text is wrapped in brackets: a master title of 献立表 is stored as "[ 献立表 ]". Passing a
        ' title replaces the master title only for this report.
        If prm_strGmnTitle = "" Then
            pri_srtHeader.srtTitle.strValue = "[ " & pro_GmnInfo.sgGmnTitle & " ]"          'タイトル
        Else
            pri_srtHeader.srtTitle.strValue = "[ " & prm_strGmnTitle & " ]"                 'タイトル

        End If


    End Sub


    ''' <summary>
    ''' 印刷日のセットを行います。
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetPrintDate(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer)

        pri_srtHeader.srtPrintDate.blnPrint = True                                          '印刷有り
        pri_srtHeader.srtPrintDate.intRow = prm_row_idx                                     '行
        pri_srtHeader.srtPrintDate.intCol = prm_col_idx                                     '列

        '印刷日印刷の確認[行いたくない場合もあるため]
        Dim wkDatePrintChk As Boolean = True
        ' The print form decides whether the date appears. Without a print form the date is always
        ' printed.
        If Not IsNothing(pro_form_pri) Then wkDatePrintChk = pro_form_pri.fncGetDatePrintChk()

        If wkDatePrintChk = True Then
            ' When the form turns the date off, strValue stays Nothing while blnPrint is True, and
            ' subDataItemSet then writes no value into that cell.
            pri_srtHeader.srtPrintDate.strValue = Format(Today, "yyyy-MM-dd") & " 印刷"          '印刷日付
        End If

    End Sub

    ''' <summary>
    ''' Pageのセットを行います。
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetPage(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer)

        ' Only the position is stored here; subHeaderSet does not write a page value.
        pri_srtHeader.srtPage.blnPrint = True                                           '印刷有り
        pri_srtHeader.srtPage.intRow = prm_row_idx                                      '行
        pri_srtHeader.srtPage.intCol = prm_col_idx                                      '列

    End Sub

    ''' <summary>
    ''' 一般項目のセットを行います。（文字列）
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_strVal">設定値</param>
    ''' <param name="prm_blnNumFlg">数値フラグ</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetItem(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, Optional ByVal prm_strVal As String = "", Optional ByVal prm_blnNumFlg As Boolean = False)

        ' Appends one general header item. Items accumulate until subPrintThread replaces the
        ' header at the start of the next run, and subHeaderSet writes them in the order they were
        ' added.
        Dim srtItem As New srtPrintHeaderSub
        Dim srtTmp() As srtPrintHeaderSub
        Dim intIdx As Integer

        srtItem.blnPrint = True                                 '印刷有り
        srtItem.intRow = prm_row_idx                            '行
        srtItem.intCol = prm_col_idx                            '列
        srtItem.strValue = prm_strVal                     'データ値
        srtItem.blnNumFlg = prm_blnNumFlg                       '数値フラグ

        srtTmp = pri_srtHeader.srtItemNm
        ' Grows the array by one slot. With 2 items already set, ReDim Preserve srtTmp(2) gives 3
        ' elements, the new item goes to index 2 and the count becomes 3. On the first call the
        ' array is Nothing, and ReDim Preserve simply creates it.
        ReDim Preserve srtTmp(pri_srtHeader.intItemCnt)
        intIdx = pri_srtHeader.intItemCnt
        srtTmp(intIdx) = srtItem
        pri_srtHeader.srtItemNm = srtTmp
        pri_srtHeader.intItemCnt = pri_srtHeader.intItemCnt + 1                                '項目数

    End Sub

    ''' <summary>
    ''' 一般項目のセットを行います。（数値）
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_dblVal">設定値</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetItem(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_dblVal As Double)
        ' A number is stored as its ToString text with the numeric flag set; subHeaderSet turns it
        ' back into a Double with Double.Parse, so the cell receives a number and not text.
        Call subHeadItemSetItem(prm_col_idx, prm_row_idx, prm_dblVal.ToString, True)
    End Sub

    ''' <summary>
    ''' 押印欄のセットを行います。
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_offset_x">位置調整値X</param>
    ''' <param name="prm_offset_y">位置調整値Y</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetOuin(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, Optional ByVal prm_offset_x As Double = 0, Optional ByVal prm_offset_y As Double = 0)

        ' Only one stamp position is kept, so the last call wins. The default box size is midium.
        pri_srtHeader.srtOuinPos.blnPrint = True                                          '印刷有り
        pri_srtHeader.srtOuinPos.intRow = prm_row_idx                                     '行
        pri_srtHeader.srtOuinPos.intCol = prm_col_idx                                      '列
        pri_srtHeader.srtOuinPos.dblX = prm_offset_x                                   'X座標
        pri_srtHeader.srtOuinPos.dblY = prm_offset_y                                   'Y座標
        pri_srtHeader.srtOuinPos.intSize = e_com_size.midium                                   'マス目サイズ（押印）

    End Sub

    ''' <summary>
    ''' 押印欄のセットを行います。
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_offset_x">位置調整値X</param>
    ''' <param name="prm_offset_y">位置調整値Y</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetOuin_S(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, Optional ByVal prm_offset_x As Double = 0, Optional ByVal prm_offset_y As Double = 0)

        Call subHeadItemSetOuin(prm_col_idx, prm_row_idx, prm_offset_x, prm_offset_y)
        ' Reuses the normal setter and then switches to the small box size, which
        ' subDataItemSetOuin draws 26 wide and 14 high instead of 21 by 12.
        pri_srtHeader.srtOuinPos.intSize = e_com_size.small
    End Sub

    ''' <summary>
    ''' 栄養価名のセットを行います。
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_strVal">設定値</param>
    ''' <param name="prm_idx">インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetEiyoNm(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_strVal As String, ByVal prm_idx As Integer)

        ' Resizing to exactly prm_idx keeps the lower entries and drops any higher ones, so
        ' entries must be set from index 0 upward.
        ReDim Preserve pri_srtHeader.srtEiyoNmPos(prm_idx)

        With pri_srtHeader.srtEiyoNmPos(prm_idx)
            .blnPrint = True                                '印刷有り
            .intRow = prm_row_idx                           '行
            .intCol = prm_col_idx                           '列
            .strValue = prm_strVal                     'データ値
        End With

    End Sub

    ''' <summary>
    ''' 栄養価単位のセットを行います。
    ''' </summary>
    ''' <param name="prm_col_idx">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_strVal">設定値</param>
    ''' <param name="prm_idx">インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetEiyoTani(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_strVal As String, ByVal prm_idx As Integer)

        ReDim Preserve pri_srtHeader.srtEiyoTaniPos(prm_idx)

        With pri_srtHeader.srtEiyoTaniPos(prm_idx)
            .blnPrint = True                                '印刷有り
            .intRow = prm_row_idx                           '行
            .intCol = prm_col_idx                           '列
            .strValue = prm_strVal                     'データ値
        End With

    End Sub

    ''' <summary>
    ''' 栄養価名の項目行のセットを行います。
    ''' </summary>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_col_idx_s">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_interval">栄養価項目間隔</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetEiyoNm(ByVal prm_row_idx As Integer, _
                                       ByVal prm_col_idx_s As Integer, _
                                       Optional ByVal prm_interval As Integer = 1)

        Dim intCol As Integer
        Dim intLoop As Integer

        Try

            ' With no nutrient definitions loaded, no name cells are set.
            If pro_intEiyoMax = 0 Then
                Exit Sub
            End If

            intCol = prm_col_idx_s

            ' Places one name per nutrient, moving prm_interval columns each time. Starting at
            ' column 5 with an interval of 2 and three nutrients, the names go to columns 5, 7 and
            ' 9 as entries 0, 1 and 2.
            For intLoop = 0 To pro_intEiyoMax - 1

                Call subHeadItemSetEiyoNm(intCol, prm_row_idx, pro_srtEiyoInfo(intLoop).name, intLoop)

                intCol += prm_interval                              '列を間隔分進める

            Next

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 栄養価単位の項目行のセットを行います。
    ''' </summary>
    ''' <param name="prm_row_idx">出力対象のセル開始位置の行インデックス</param>
    ''' <param name="prm_col_idx_s">出力対象のセル開始位置の列インデックス</param>
    ''' <param name="prm_interval">栄養価項目間隔</param>
    ''' <remarks></remarks>
    Protected Sub subHeadItemSetEiyoTani(ByVal prm_row_idx As Integer, _
                                          ByVal prm_col_idx_s As Integer, _
                                          Optional ByVal prm_interval As Integer = 1)

        Dim intCol As Integer
        Dim intLoop As Integer

        Try

            ' With no nutrient definitions loaded, no unit cells are set; otherwise the units are
            ' laid out exactly like the names in the method above.
            If pro_intEiyoMax = 0 Then
                Exit Sub
            End If

            intCol = prm_col_idx_s

            For intLoop = 0 To pro_intEiyoMax - 1

                Call subHeadItemSetEiyoTani(intCol, prm_row_idx, pro_srtEiyoInfo(intLoop).tani, intLoop)

                intCol += prm_interval                              '列を間隔分進める

            Next

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 行開始位置の設定
    ''' </summary>
    ''' <param name="prm_intRowStart">行開始位置</param>
    ''' <remarks></remarks>
    Protected Sub subSetRowStart(ByVal prm_intRowStart As Integer)

        ' subPageStart copies this value into pro_intRowCnt on every page, so it must be set
        ' before the first page opens, for example in subOvrHeadItemSet.
        pri_intRowStart = prm_intRowStart

    End Sub

    ''' <summary>
    ''' 行開始位置の取得
    ''' </summary>
    ''' <returns>行開始位置</returns>
    ''' <remarks></remarks>
    Protected Function fncGetRowStart() As Integer

        fncGetRowStart = pri_intRowStart

    End Function

    ''' <summary>
    ''' Excelの計算結果有無設定
    ''' </summary>
    ''' <param name="prm_blnExcelCalc">Excelの計算結果有無</param>
    ''' <remarks>プレビュー時に反映</remarks>
    Protected Sub subSetExcelCalc(ByVal prm_blnExcelCalc As Boolean)

        ' Read by subReportStart when the report is opened, so it must be set before that point to
        ' affect the current run.
        pri_blnExcelCalc = prm_blnExcelCalc

    End Sub

    ''' <summary>
    ''' 改ページ処理（新しいシートの挿入）
    ''' </summary>
    ''' <param name="prm_strSheetName">シート名</param>
    ''' <remarks>引数がない場合sheet1シート名を使用</remarks>
    Protected Sub subNewPage(Optional ByVal prm_strSheetName As String = "Sheet1")

        ' Starts a new worksheet page. The header, the subclass page format and the stamp are all
        ' written again by subPageStart, and the row counter goes back to the start row.
        Dim strSheetName As String

        Try

            strSheetName = prm_strSheetName

            '既存のシートを使うために追加
            If pro_strSheetNm <> "" Then
                ' A non-empty pro_strSheetNm always takes priority over the argument, so every new
                ' page then uses the same template sheet.
                strSheetName = pro_strSheetNm
            End If

            ' The open page must be closed before the next one starts, so that the status moves
            ' from page_open to report_open and back to page_open.
            subPageEnd()

            subPageStart(strSheetName)

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' 改ページ処理（規定行数ごとの改ページ）
    ''' </summary>
    ''' <param name="prm_intHeaderRowCnt">ヘッダー行数</param>
    ''' <param name="prm_intMaxRowCnt">一ページに表示可能な規定行数</param>
    ''' <param name="prm_intTotalRowCnt">総行数</param>
    ''' <param name="prm_intFooterRowCnt">フッター部の行数</param>
    ''' <remarks></remarks>
    Protected Sub subNewPageLine(ByVal prm_intHeaderRowCnt As Integer, _
                                 ByVal prm_intMaxColCnt As Integer, _
                                 ByVal prm_intMaxRowCnt As Integer, _
                                 ByVal prm_intTotalRowCnt As Integer, _
                                 Optional ByVal prm_intFooterRowCnt As Integer = 0, _
                                 Optional ByVal prm_blnHeadCopy As Boolean = False)

        ' Sets page breaks in one long sheet every prm_intMaxRowCnt data rows plus the footer
        ' rows. In preview, or when prm_blnHeadCopy is set, it also repeats the header rows at the
        ' top of each new page, copying both cell contents and the stamp.
        Dim intPageLineCnt As Integer
        Dim intLoop As Integer
        Dim intTotalLoop As Integer
        Dim intTargetRow As Integer
        Dim intRowSize As Integer
        Dim intInsCnt As Integer

        Try

            ' Rows that fit on one page need no break and no header copy.
            If prm_intTotalRowCnt <= prm_intMaxRowCnt Then
                Exit Sub                                                                            '改ページなし
            End If

            ' Each page holds its data rows plus the footer rows, and the footer rows also count
            ' toward the total.
            intPageLineCnt = prm_intMaxRowCnt + prm_intFooterRowCnt
            intRowSize = prm_intTotalRowCnt + prm_intFooterRowCnt

            '改ページ用の全ページ数を求める
            intTotalLoop = CInt(pro_clsCom.fncHasuShori(e_hasu_mode.kirisute, CDec(intRowSize / intPageLineCnt), 0))

            ' The break count comes from intRowSize divided by intPageLineCnt through fncHasuShori
            ' (kirisute, 0 digits), and it is reduced by one when the division has no remainder,
            ' so no break is placed after the last full page.
            If (intRowSize Mod intPageLineCnt = 0) Then                                             '余りがない時は
                intTotalLoop = intTotalLoop - 1                                                     '１つ減らす
            End If

            For intLoop = 1 To intTotalLoop

                If pri_printKind = e_print_kind.preview Then        'プレビューの場合は

                    ' In preview, header rows are inserted at every earlier break, so each page
                    ' before the target is longer by the header rows. With 3 header rows and 42
                    ' lines per page the breaks fall at rows 46, 91, 136 and so on.
                    intTargetRow = intLoop * (intPageLineCnt + prm_intHeaderRowCnt) + 1             '現在の行数を求める

                Else

                    ' Without inserted headers, the breaks follow the fixed header at the top.
                    ' With 3 header rows and 42 lines per page they fall at rows 46, 88, 130 and
                    ' so on.
                    intTargetRow = intLoop * intPageLineCnt + prm_intHeaderRowCnt + 1               '現在の行数を求める

                End If

                ' The break flag is set on the column 1 cell of the first row of the new page.
                fncGetCellObj(1, intTargetRow).Break = True

                ' Copying the header rows is slow, so it is done only when the page has to show
                ' the header again: always in preview, otherwise only when the caller asks for it.
                If (pri_printKind = e_print_kind.preview Or prm_blnHeadCopy) Then
                    '  クリア情報が含まれるとスピードが落ちるので必要なときのみ行う

                    For intInsCnt = prm_intHeaderRowCnt To 1 Step -1        'ヘッダ−行数分

                        ' Going from the last header row to the first, each copied row is inserted
                        ' at the same target row, so afterwards the rows from the target down
                        ' appear in the original header order 1, 2, 3.
                        subRowInsertCopied(intInsCnt, intTargetRow)

                    Next

                    ' The inserted rows are then overwritten with the header block from row 1, so
                    ' its cell contents are copied as well as the row copies.
                    subDataCopy(1, 1, prm_intMaxColCnt, prm_intHeaderRowCnt)        'コピー
                    subDataPaste(1, intTargetRow)                                   '貼り付け
                    ' The stamp is drawn again with its row shifted by target minus 1, so it sits
                    ' on the copied header just as it sits on the first page.
                    subHeaderOuinSet(intTargetRow - 1)

                End If

            Next

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' ページブレイク設定
    ''' </summary>
    ''' <param name="prm_intTgtRow">対象行</param>
    ''' <param name="prm_blnPrintBreak">印刷時ブレークフラグ</param>
    ''' <param name="prm_blnPreviewBreak">プレビュー時ブレークフラグ</param>
    ''' <remarks></remarks>
    Protected Sub subPageBreak(ByVal prm_intTgtRow As Integer, Optional ByVal prm_blnPrintBreak As Boolean = False, Optional ByVal prm_blnPreviewBreak As Boolean = False, Optional ByVal prm_blnExcelBreak As Boolean = False)

        Try

            ' Exits unless the flag for the current output kind is set. For example, in print mode
            ' with prm_blnPrintBreak True the first test is not False, so the break is set; the
            ' same flag has no effect in preview or Excel output.
            If (pri_printKind = e_print_kind.print And prm_blnPrintBreak) = False _
                And (pri_printKind = e_print_kind.preview And prm_blnPreviewBreak) = False _
                And (pri_printKind = e_print_kind.excel_out And prm_blnExcelBreak) = False Then
                Exit Sub
            End If

            fncGetCellObj(1, prm_intTgtRow).Break = True


        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excelフォーマットへの印字処理（文字列）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_strVal">文字列</param>
    ''' <param name="prm_blnBold">太字</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSet(ByVal prm_col_idx As Integer, _
                                 ByVal prm_row_idx As Integer, _
                                 ByVal prm_strVal As String, _
                                 Optional ByVal prm_blnBold As Boolean = False, _
                                 Optional ByVal prm_Color As xlColor = 1879048192, _
                                 Optional ByVal prm_backColor As xlColor = 1879048192)

        ' Writes text into one cell. Text starting with an apostrophe or an equals sign is altered
        ' so that it reaches the cell as text, and colour and bold are applied only when given.
        Dim objCell As Xls.Cell

        Try

            objCell = fncGetCellObj(prm_col_idx, prm_row_idx)

            ' A Nothing value leaves the cell content as it is, but the colour, bold and
            ' background settings below are still applied.
            If IsNothing(prm_strVal) = False Then

                'ExcelではAlt+0782が使えないため置き換え
                '対象文字：＝、’
                '半角－全角
                'これは文字列で入れる
                Const STR As Boolean = True

                ' Select Case on the constant True runs the first Case whose expression is True,
                ' so the apostrophe test wins over the equals test.
                Select Case STR

                    Case prm_strVal.StartsWith("'")

                        ' Adds one more apostrophe so that the original leading apostrophe stays
                        ' visible: 'abc is stored as ''abc.
                        objCell.Value = "'" & prm_strVal

                    Case prm_strVal.StartsWith("=")

                        ' Every half-width equals sign is replaced, not only the first: =A1+=B1
                        ' becomes ＝A1+＝B1, so the text is not read as a formula.
                        objCell.Value = prm_strVal.Replace("=", "＝")

                    Case Else

                        objCell.Value = prm_strVal

                End Select

            End If

            ' The default value 1879048192 means that no colour was passed; only other values
            ' change the font colour.
            If prm_Color <> 1879048192 Then
                objCell.Attr.FontColor = prm_Color
            End If

            If prm_blnBold = True Then
                objCell.Attr.FontStyle = AdvanceSoftware.VBReport7.FontStyle.Bold
            End If

            ' The same default value means no background colour was passed, so the cell keeps its
            ' template background.
            If prm_backColor <> 1879048192 Then
                objCell.Attr.BackColor = prm_backColor
            End If

            objCell = Nothing

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excelフォーマットへの印字処理（整数型）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_intVal">整数型の値</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSet(ByVal prm_col_idx As Integer, _
                                 ByVal prm_row_idx As Integer, _
                                 ByVal prm_intVal As Integer, _
                                 Optional ByVal prm_Color As xlColor = 1879048192)

        Dim objCell As Xls.Cell

        Try

            objCell = fncGetCellObj(prm_col_idx, prm_row_idx)

            ' Stores the value as an Integer, so the cell holds a number and the template's number
            ' format applies to it.
            objCell.Value = prm_intVal

            If prm_Color <> 1879048192 Then
                objCell.Attr.FontColor = prm_Color
            End If

            objCell = Nothing

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excelフォーマットへの印字処理（小数型）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_dblVal">小数型の値</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSet(ByVal prm_col_idx As Integer, _
                                 ByVal prm_row_idx As Integer, _
                                 ByVal prm_dblVal As Double, _
                                 Optional ByVal prm_Color As xlColor = 1879048192)

        Dim objCell As Xls.Cell

        Try

            objCell = fncGetCellObj(prm_col_idx, prm_row_idx)

            ' Stores the value as a Double. subCellFormat is usually called first to fix the
            ' number of decimals shown.
            objCell.Value = prm_dblVal

            If prm_Color <> 1879048192 Then
                objCell.Attr.FontColor = prm_Color
            End If

            objCell = Nothing

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub


    ''' <summary>
    ''' Excelフォーマットへの印字処理
    ''' </summary>
    ''' <param name="prm_strItemNm">項目名</param>
    ''' <param name="prm_strVal">設定値</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSet(ByVal prm_strItemNm As String, _
                                 ByVal prm_strVal As String)

        Dim objCell As Xls.Cell

        Try

            ' Looks the cell up by its name in the template instead of by position. Unlike the
            ' positional overload, a Nothing value fails in StartsWith and reaches the caller as a
            ' ThrowException.
            objCell = pri_rpXls.Cell(prm_strItemNm)

            'ExcelではAlt+0782が使えないため置き換え
            '対象文字：＝、’
            '半角－全角
            'これは文字列で入れる
            Const STR As Boolean = True

            Select Case STR

                Case prm_strVal.StartsWith("'")

                    objCell.Value = "'" & prm_strVal

                Case prm_strVal.StartsWith("=")

                    objCell.Value = prm_strVal.Replace("=", "＝")

                Case Else

                    objCell.Value = prm_strVal

            End Select

            objCell = Nothing

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excelフォーマットへのイメージ印字処理
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <param name="prm_strImageFile">画像ファイル名</param>
    ''' <param name="prm_strImagePath">画像パス</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSetImage(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_col2_idx As Integer, ByVal prm_row2_idx As Integer, ByVal prm_strImageFile As String, Optional ByVal prm_strImagePath As String = "")

        ' Path and file name are joined with no separator added, so a given path must end with a
        ' separator, just like pro_picDir.
        Dim strImagePath As String = pro_picDir
        Dim strImageFile As String = "NonImage.jpg"
        Dim img As Image

        Try

            If prm_strImagePath <> "" Then
                strImagePath = prm_strImagePath
            End If

            If prm_strImageFile <> "" Then
                strImageFile = prm_strImageFile
            End If

            ' An empty file name draws the noimage resource instead of reading a file.
            If prm_strImageFile.Length > 0 Then
                fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx).Drawing.AddImage(strImagePath & strImageFile)

            Else

                img = My.Resources.noimage
                fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx).Drawing.AddImage(img)
            End If

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch fne As IO.FileNotFoundException

            ' When the image file does not exist, the full path is written into the top-left cell
            ' as text in place of the picture, and the run continues.
            subDataItemSet(prm_col_idx, prm_row_idx, strImagePath & strImageFile)

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try


    End Sub

    ''' <summary>
    ''' Excelフォーマットへのイメージ印字処理（料理）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <param name="prm_strImageFile">画像ファイル名</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSetImageRyori(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_col2_idx As Integer, ByVal prm_row2_idx As Integer, ByVal prm_strImageFile As String)

        ' Draws a dish image stored in the database over the given cell range. An empty file name,
        ' or a lookup that returns no bytes, draws nothing and leaves the cells as they are.
        Dim data() As Byte
        Dim objCm As clsCommon
        Dim imgScrScrn As Image

        Try

            data = Nothing

            If prm_strImageFile.Length > 0 Then
                data = pro_clsDb.fncGetImageByte(prm_strImageFile)
            End If


            If IsNothing(data) OrElse data.Length = 0 Then
                'データがありません。
                Exit Sub
            Else

                'データを変換
                objCm = New clsCommon
                'ByteArrayToImageでイメージに変換

                imgScrScrn = objCm.ByteArrayToImage(data)

                ' The image spans the range from the first cell to the second; the bytes are
                ' turned into an Image by clsCommon.ByteArrayToImage.
                fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx).Drawing.AddImage(imgScrScrn)

            End If

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try


    End Sub

    ''' <summary>
    ''' Excelフォーマットへのテキストボックス印字処理
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_offset_x">位置調整値X</param>
    ''' <param name="prm_offset_y">位置調整値Y</param>
    ''' <param name="prm_strData">データ項目列</param>
    ''' <param name="prm_size_w">サイズ調整値W</param>
    ''' <param name="prm_size_h">サイズ調整値H</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSetTxtBox(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_offset_x As Integer, ByVal prm_offset_y As Integer, ByVal prm_strData() As String, ByVal prm_size_w As Double, ByVal prm_size_h As Double)

        ' Draws one text box per string in a row, side by side, all anchored to one cell, with
        ' centred bottom-anchored text in the base font and no border.
        Dim intIdx As Integer
        Dim dblX As Double
        Dim dblY As Double
        Dim dblSizeW As Double
        Dim dblSizeH As Double
        Dim intMaxGakunen As Integer
        Dim strData As String

        Try

            ' The first box starts one unit left of the given offset, and each next box starts one
            ' width further right. An offset of 5, a width of 20 and three strings give x
            ' positions 4, 24 and 44.
            dblX = prm_offset_x - 1
            dblY = prm_offset_y
            dblSizeW = prm_size_w
            dblSizeH = prm_size_h
            intMaxGakunen = pro_conMaxGakunenNo

            With fncGetCellObj(prm_col_idx, prm_row_idx).Drawing

                .TextAlign = xlsTextAlign.xlText_Align_Center
                .TextAnchor = xlsTextAnchor.xlText_Anchor_BottmeCenter
                .FontName = pri_conFontNm
                ' The font point is the value of pro_conMaxGakunenNo, 13.
                .FontPoint = intMaxGakunen
                .LineStyle = xlsLineStyle.xlLineStyle_NONE

                For intIdx = 0 To prm_strData.Length - 1

                    strData = prm_strData(intIdx)

                    .AddTextBox(xlsShapeType.xlShapeText, strData, dblX, dblY, 0.0, 0.0, dblSizeW, dblSizeH)

                    dblX = dblX + dblSizeW

                Next

                ' Init is called once, after all boxes have been added, as the stamp routine also
                ' does.
                .Init()

            End With

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' 罫線設定（右）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <param name="prm_BorderStyle">罫線スタイル</param>
    ''' <param name="prm_Color">罫線色</param>
    ''' <remarks></remarks>
    Protected Sub subSetLineRight(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_row2_idx As Integer, Optional ByVal prm_BorderStyle As AdvanceSoftware.VBReport7.BorderStyle = 16777216, Optional ByVal prm_Color As xlColor = 1879048200)

        ' Sets a right border on one column across the rows from prm_row_idx to prm_row2_idx. The
        ' defaults 16777216 and 1879048200 are passed through to the report object unchanged.
        fncGetCellObj(prm_col_idx, prm_row_idx, prm_col_idx, prm_row2_idx).Attr.LineRight(prm_BorderStyle, prm_Color)

    End Sub

    ''' <summary>
    ''' 罫線設定（下）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_BorderStyle">罫線スタイル</param>
    ''' <param name="prm_Color">罫線色</param>
    ''' <remarks></remarks>
    Protected Sub subSetLineBottom(ByVal prm_col_idx As Integer, ByVal prm_col2_idx As Integer, ByVal prm_row_idx As Integer, Optional ByVal prm_BorderStyle As AdvanceSoftware.VBReport7.BorderStyle = 16777216, Optional ByVal prm_Color As xlColor = 1879048200, Optional ByVal prm_blnTop As Boolean = False)

        ' Sets the bottom border of one row across the column range. With prm_blnTop set, the same
        ' line is also set as the top border of the next row, so both neighbouring cells carry it.
        fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row_idx).Attr.LineBottom(prm_BorderStyle, prm_Color)

        If prm_blnTop Then

            fncGetCellObj(prm_col_idx, prm_row_idx + 1, prm_col2_idx, prm_row_idx + 1).Attr.LineTop(prm_BorderStyle, prm_Color)

        End If
    End Sub

    ''' <summary>
    ''' 罫線設定（上）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_BorderStyle">罫線スタイル</param>
    ''' <param name="prm_Color">罫線色</param>
    ''' <remarks></remarks>
    Protected Sub subSetLineTop(ByVal prm_col_idx As Integer, ByVal prm_col2_idx As Integer, ByVal prm_row_idx As Integer, Optional ByVal prm_BorderStyle As AdvanceSoftware.VBReport7.BorderStyle = 16777216, Optional ByVal prm_Color As xlColor = 1879048200, Optional ByVal prm_blnBottom As Boolean = False)

        ' Sets the top border of one row across the column range. With prm_blnBottom set, the row
        ' above also gets the same line as its bottom border.
        fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row_idx).Attr.LineTop(prm_BorderStyle, prm_Color)


        If prm_blnBottom Then

            fncGetCellObj(prm_col_idx, prm_row_idx - 1, prm_col2_idx, prm_row_idx - 1).Attr.LineBottom(prm_BorderStyle, prm_Color)

        End If
    End Sub

    ''' <summary>
    ''' Excelデータコピー＆ペースト
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <param name="prm_col_idx_paste">貼り付け列インデックス</param>
    ''' <param name="prm_row_idx_paste">貼り付け行インデックス</param>
    ''' <param name="prm_blnClear">コピー元クリア</param>
    ''' <remarks></remarks>
    Protected Sub subDataCopyPaste(ByVal prm_col_idx As Integer, _
                                   ByVal prm_row_idx As Integer, _
                                   ByVal prm_col2_idx As Integer, _
                                   ByVal prm_row2_idx As Integer, _
                                   ByVal prm_col_idx_paste As Integer, _
                                   ByVal prm_row_idx_paste As Integer, _
                                   Optional ByVal prm_blnClear As Boolean = True)

        ' Copies a block and pastes it at a new top-left cell. With prm_blnClear, which is the
        ' default, the text of the pasted block is then cleared, so only the pasted formatting
        ' remains there.
        Dim intCol2_idx_paste As Integer
        Dim intRow2_idx_paste As Integer

        Try

            subDataCopy(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx)
            subDataPaste(prm_col_idx_paste, prm_row_idx_paste)

            If prm_blnClear Then

                ' The cleared range is the pasted block itself. Copying columns 2 to 5 and rows 3
                ' to 4 and pasting at column 2, row 10 clears columns 2 to 5 and rows 10 to 11.
                intCol2_idx_paste = prm_col2_idx - prm_col_idx + prm_col_idx_paste
                intRow2_idx_paste = prm_row2_idx - prm_row_idx + prm_row_idx_paste

                subDataClear(prm_col_idx_paste, prm_row_idx_paste, intCol2_idx_paste, intRow2_idx_paste)

            End If

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excelデータコピー
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <remarks></remarks>
    Protected Sub subDataCopy(ByVal prm_col_idx As Integer, _
                              ByVal prm_row_idx As Integer, _
                              ByVal prm_col2_idx As Integer, _
                              ByVal prm_row2_idx As Integer)

        Try

            ' Copies the given range. subDataPaste pastes the range of the most recent copy on
            ' pri_rpXls, so the two calls must be made as a pair.
            fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx).Copy()

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excelデータペースト
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subDataPaste(ByVal prm_col_idx As Integer, _
                             ByVal prm_row_idx As Integer)

        Try

            ' Pastes at a single top-left cell; the size of the pasted block comes from the
            ' preceding subDataCopy.
            fncGetCellObj(prm_col_idx, prm_row_idx).Paste()

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excelデータクリア
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <remarks></remarks>
    Protected Sub subDataClear(ByVal prm_col_idx As Integer, _
                               ByVal prm_row_idx As Integer, _
                               ByVal prm_col2_idx As Integer, _
                               ByVal prm_row2_idx As Integer)

        Try

            ' Only the text is cleared; formats and borders stay in place.
            fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx).Clear(CellClearMode.Text)

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excel行削除
    ''' </summary>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_row2_idx">行インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subRowDelete(ByVal prm_row_idx As Integer, Optional ByVal prm_row2_idx As Integer = -1)

        Dim intRow2_idx As Integer

        Try

            intRow2_idx = prm_row2_idx

            ' The default of -1 means a single row. Deleting rows 3 to 5 calls RowDelete(2, 4),
            ' because the report object counts from 0.
            If intRow2_idx = -1 Then
                intRow2_idx = prm_row_idx
            End If

            pri_rpXls.RowDelete(prm_row_idx - 1, intRow2_idx - 1)

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excel列削除
    ''' </summary>
    ''' <param name="prm_Col_idx">列インデックス</param>
    ''' <param name="prm_Col2_idx">列インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subColDelete(ByVal prm_Col_idx As Integer, Optional ByVal prm_Col2_idx As Integer = -1)

        Dim intCol2_idx As Integer

        Try

            intCol2_idx = prm_Col2_idx

            ' The default of -1 means a single column, and the 1-based numbers are turned into
            ' 0-based ones as for rows.
            If intCol2_idx = -1 Then
                intCol2_idx = prm_Col_idx
            End If

            pri_rpXls.ColumnDelete(prm_Col_idx - 1, intCol2_idx - 1)

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub


    ''' <summary>
    ''' Excel行挿入＆ペースト
    ''' </summary>
    ''' <param name="prm_row_idx_org">コピー元行インデックス</param>
    ''' <param name="prm_row_idx_ins">挿入先行インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subRowInsertCopied(ByVal prm_row_idx_org As Integer, ByVal prm_row_idx_ins As Integer)

        Try

            ' Copies one whole row and inserts it at the target, moving the rows below down by
            ' one. Row 5 copied to row 12 becomes RowCopy(4) and RowInsertCopied(11).
            pri_rpXls.RowCopy(prm_row_idx_org - 1)
            pri_rpXls.RowInsertCopied(prm_row_idx_ins - 1)

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' 任意数のExcel行挿入＆ペースト
    ''' </summary>
    ''' <param name="prm_row_idx_org">コピー元行インデックス</param>
    ''' <param name="prm_row_cnt_org">コピー元行数</param>
    ''' <param name="prm_col_idx_org">コピー元列インデックス</param>
    ''' <param name="prm_col_cnt_org">コピー元列数</param>
    ''' <param name="prm_row_idx_ins">挿入先行インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subMultiRowInsertCopied(ByVal prm_row_idx_org As Integer, _
                                          ByVal prm_row_cnt_org As Integer, _
                                          ByVal prm_col_idx_org As Integer, _
                                          ByVal prm_col_cnt_org As Integer, _
                                          ByVal prm_row_idx_ins As Integer)
        ' Inserts copies of a block of rows at a target row, then pastes the source block's cells
        ' over them for the given columns. The source row numbers are not adjusted while rows are
        ' being inserted, so the source block must lie above prm_row_idx_ins.
        Dim intRow_idx_org As Integer
        Dim intRow2_idx_org As Integer
        Dim intCol_idx_org As Integer
        Dim intCol2_idx_org As Integer
        Dim intCnt As Integer

        Try

            '必要行数分行挿入
            For intCnt = prm_row_cnt_org To 1 Step -1
                ' Inserting the source rows from last to first at the same target keeps them in
                ' their original order: rows 5, 6 and 7 are inserted as 7, then 6, then 5, leaving
                ' 5, 6, 7 from the target down.
                subRowInsertCopied(prm_row_idx_org + intCnt - 1, prm_row_idx_ins)
            Next

            '元行位置取得
            intRow_idx_org = prm_row_idx_org
            intRow2_idx_org = prm_row_idx_org + prm_row_cnt_org - 1

            '元列位置取得
            intCol_idx_org = prm_col_idx_org
            intCol2_idx_org = prm_col_idx_org + prm_col_cnt_org - 1

            ' Copy and paste then cover only the given columns, starting at the source column, at
            ' the inserted rows.
            subDataCopy(intCol_idx_org, intRow_idx_org, intCol2_idx_org, intRow2_idx_org)           'コピー
            subDataPaste(intCol_idx_org, prm_row_idx_ins)                                           'ペースト

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excel列挿入＆ペースト
    ''' </summary>
    ''' <param name="prm_col_idx_org">コピー元列インデックス</param>
    ''' <param name="prm_col_idx_ins">挿入先列インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subColumnInsertCopied(ByVal prm_col_idx_org As Integer, ByVal prm_col_idx_ins As Integer)

        Try

            ' Copies one whole column and inserts it at the target, after turning both 1-based
            ' numbers into 0-based ones.
            pri_rpXls.ColumnCopy(prm_col_idx_org - 1)
            pri_rpXls.ColumnInsertCopied(prm_col_idx_ins - 1)

            ' A column inserted left of the stamp column pushes the stamp one column to the right.
            ' The stored position follows, so later redraws, such as the header copies in
            ' subNewPageLine, land on the moved cells. An insert at the stamp column itself also
            ' pushes the stamp one column to the right.
            If pri_srtHeader.srtOuinPos.blnPrint = True And prm_col_idx_ins <= pri_srtHeader.srtOuinPos.intCol Then

                pri_srtHeader.srtOuinPos.intCol = pri_srtHeader.srtOuinPos.intCol + 1

            End If

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' Excelセル結合
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス</param>
    ''' <param name="prm_row2_idx">行インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subMergeCells(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_col2_idx As Integer, ByVal prm_row2_idx As Integer)

        Try

            ' A range of a single cell needs no merge, so the call returns without changing
            ' anything.
            If prm_col_idx = prm_col2_idx And prm_row_idx = prm_row2_idx Then
                Exit Sub
            End If

            fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx).Attr.MergeCells = True

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' 列幅設定
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_width">列幅</param>
    ''' <remarks></remarks>
    Protected Sub subSetColumnWidth(ByVal prm_col_idx As Integer, ByVal prm_width As Double)

        Try

            ' The width is set through the cell in row 1 of the column, and the setting covers the
            ' whole column.
            fncGetCellObj(prm_col_idx, 1).ColWidth = prm_width

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' 行高設定
    ''' </summary>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_height">行高</param>
    ''' <remarks></remarks>
    Protected Sub subSetRowHeight(ByVal prm_row_idx As Integer, ByVal prm_height As Double)

        Try
            ' The height is set through the cell in column 1 of the row, and the setting covers
            ' the whole row.
            fncGetCellObj(1, prm_row_idx).RowHeight = prm_height

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' セルオブジェクト取得（２つのセル）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <returns>指定セルオブジェクト</returns>
    ''' <remarks></remarks>
    Protected Function fncGetCellObj(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_col2_idx As Integer, ByVal prm_row2_idx As Integer) As Xls.Cell

        Try

            ' Turns the 1-based column and row numbers into the report object's 0-based positions:
            ' columns 1 to 3 and rows 2 to 4 become Pos(0, 1, 2, 3).
            Return pri_rpXls.Pos(prm_col_idx - 1, prm_row_idx - 1, prm_col2_idx - 1, prm_row2_idx - 1)

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' セルオブジェクト取得（１つのセル）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <returns>指定セルオブジェクト</returns>
    ''' <remarks></remarks>
    Protected Function fncGetCellObj(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer) As Xls.Cell

        Try

            ' The single-cell form of the same conversion: column 1, row 1 becomes Pos(0, 0).
            ' Every helper in this class reaches cells through one of these two methods.
            Return pri_rpXls.Pos(prm_col_idx - 1, prm_row_idx - 1)

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Excel書式設定
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <param name="prm_intDecKeta">小数点桁数</param>
    ''' <remarks></remarks>
    Protected Sub subCellFormat(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_col2_idx As Integer, ByVal prm_row2_idx As Integer, ByVal prm_intDecKeta As Integer)

        Dim strVal As String

        Try
            strVal = ""

            ' Picks a fixed decimal format from the digit count: 2 gives ###0.00. Counts other
            ' than 0 to 3 set an empty format string.
            Select Case prm_intDecKeta

                Case 0
                    strVal = "###0"
                Case 1
                    strVal = "###0.0"
                Case 2
                    strVal = "###0.00"
                Case 3
                    strVal = "###0.000"

            End Select

            fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx).Attr.Format = strVal

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Excel書式設定（汎用版）
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_intAttr">変換指定列挙指定に使用</param>
    ''' <param name="prm_intKeta">パーセント時の桁指定</param>
    ''' <param name="prm_attr_format">地道に変換指定が必要な時</param>
    ''' <remarks></remarks>
    Protected Sub subCellAttrFormat(ByVal prm_col_idx As Integer, _
                                    ByVal prm_row_idx As Integer, _
                                    ByVal prm_intAttr As Integer, _
                                    Optional ByVal prm_intKeta As Integer = 0, _
                                    Optional ByVal prm_attr_format As String = "G/標準")

        Dim strVal As String

        Try
            strVal = ""

            Select Case prm_intAttr

                ' Picks a format by code: 0 is the standard format, 1 a thousands separator, 2 a
                ' yen format, 3 a percentage, and any other code the caller's format string.
                Case 0
                    strVal = "G/標準"

                Case 1
                    strVal = "#,##0_ "

                Case 2
                    ' Builds a format with a quoted backslash before the number for both positive
                    ' and negative values, with the minus sign after the symbol.
                    strVal = Chr(34) & "\" & Chr(34) & "#,##0;" & Chr(34) & "\" & Chr(34) & "-#,##0"

                Case 3
                    ' Percentage decimals come from prm_intKeta: 1 gives 0.0%. Values other than 0
                    ' to 2 leave the format string empty.
                    Select Case prm_intKeta
                        Case 0
                            strVal = "0%"
                        Case 1
                            strVal = "0.0%"
                        Case 2
                            strVal = "0.00%"
                    End Select

                Case Else
                    strVal = prm_attr_format
            End Select

            fncGetCellObj(prm_col_idx, prm_row_idx).Attr.Format = strVal

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Excel関数設定
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_strFunc">式</param>
    ''' <param name="prm_objAns">回答</param>
    ''' <remarks></remarks>
    Protected Sub subCellFunc(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_strFunc As String, Optional prm_objAns As Object = Nothing)

        Try

            ' Puts the formula into the cell; prm_objAns is passed through to the report object
            ' unchanged.
            fncGetCellObj(prm_col_idx, prm_row_idx).Func(prm_strFunc, prm_objAns)

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 文字列の配置設定
    ''' </summary>
    ''' <param name="prm_col_idx"></param>
    ''' <param name="prm_row_idx"></param>
    ''' <param name="prm_col2_idx"></param>
    ''' <param name="prm_row2_idx"></param>
    ''' <param name="prm_align_hzn"></param>
    ''' <remarks></remarks>
    Protected Sub subCellAlignHzn(ByVal prm_col_idx As Integer, _
                                  ByVal prm_row_idx As Integer, _
                                  ByVal prm_col2_idx As Integer, _
                                  ByVal prm_row2_idx As Integer, _
                                  ByVal prm_align_hzn As e_alm_hzn)

        Dim checkType As AdvanceSoftware.VBReport7.HorizontalAlignment

        Try

            ' Only right, center and left are mapped; the chosen alignment then applies to the
            ' whole range.
            Select Case prm_align_hzn

                Case e_alm_hzn.right
                    checkType = AdvanceSoftware.VBReport7.HorizontalAlignment.Right
                Case e_alm_hzn.center
                    checkType = AdvanceSoftware.VBReport7.HorizontalAlignment.Center
                Case e_alm_hzn.left
                    checkType = AdvanceSoftware.VBReport7.HorizontalAlignment.Left

            End Select

            fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx).Attr.HorizontalAlignment = checkType

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 画面帳票情報格納処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subGetGmnInfo()

        ' Reads the screen/report master row for pro_printNo into pro_GmnInfo. A missing row shows
        ' a warning and ends the caller with a UserException, so a constructor that calls this
        ' cannot finish without master data.
        Dim strCdtn As String               '抽出条件
        Dim dt As DataTable                 '画面帳票情報用データテーブル

        Try

            '画面帳票番号による絞込
            strCdtn = " 画面帳票番号=" & CInt(pro_printNo) & Environment.NewLine

            dt = fncGetDb.fncGetTblData(e_data_kind.m_gamen_print, "", strCdtn, "", "", "")

            Using dt
                If dt.Rows.Count = 0 Then
                    clsShard.fncShowMessage(clsEnum.e_msg_no.w_no_save, pri_strCaption, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "画面帳票マスタ", False)
                    Throw New UserException("", MessageBoxIcon.Exclamation, -1)
                End If

                ' Only the first row is used if the filter returns more than one.
                pro_GmnInfo.sgGmnNo = CInt(dt.Rows(0)("画面帳票番号"))
                pro_GmnInfo.sgGmnName = dt.Rows(0)("画面帳票名").ToString
                pro_GmnInfo.sgShowNo = CInt(dt.Rows(0)("表示順序"))
                pro_GmnInfo.sgFileName = dt.Rows(0)("ファイル名").ToString

                ' The facility package takes its title from 変更帳票タイトル and every other package from
                ' 帳票タイトル.
                If pub_PkgInfo.pkg_shohin_kind = e_shohin_kind.sisetsu Then         '施設版

                    pro_GmnInfo.sgGmnTitle = dt.Rows(0)("変更帳票タイトル").ToString
                Else                                                                'その他

                    pro_GmnInfo.sgGmnTitle = dt.Rows(0)("帳票タイトル").ToString
                End If

                pro_GmnInfo.sgShowCount = CInt(dt.Rows(0)("出力栄養価数"))


            End Using

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try


    End Sub

    ''' <summary>
    ''' 押印情報格納処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subGetOuinInfo()

        ' Reads up to four stamp labels whose output flag is 1 and stores them in the stamp slots,
        ' packed against the right-hand end.
        Dim strCdtn As String               '抽出条件
        Dim dt As DataTable                 '押印情報テーブル
        Dim intRowCnt As Integer            '行数
        Dim intCnt As Integer               'カウント数
        Dim dr As DataRow                   '行情報

        Try

            strCdtn = " 画面帳票番号 = " & CInt(pro_printNo) & Environment.NewLine
            strCdtn = strCdtn & " AND 出力項目番号 BETWEEN 1 AND " & pri_conMaxOuinCnt & Environment.NewLine
            strCdtn = strCdtn & " AND 出力フラグ = 1" & Environment.NewLine

            '押印情報テーブル
            dt = fncGetDb.fncGetTblData(e_data_kind.m_ouin, "", strCdtn, "", "", "")

            Using dt

                intRowCnt = dt.Rows.Count

                ' With no rows, every slot keeps blnPrint False, and subDataItemSetOuin then draws
                ' no boxes but still advances its x position.
                If intRowCnt = 0 Then
                    Exit Sub
                End If

                '出力開始位置(セット項目数)
                intCnt = pri_conMaxOuinCnt - intRowCnt + 1

                '押印情報格納
                For i = 0 To dt.Rows.Count - 1

                    dr = dt.Rows(i)

                    ' Rows fill the slots from the right: two rows go to slots 3 and 4, four rows
                    ' to slots 1 to 4. The slots are filled in the row order of the query result.
                    With pri_srtOuinInfo(intCnt)
                        .blnPrint = True                                    '出力有
                        .strValue = dr("表示名").ToString
                    End With

                    '出力位置設定
                    intCnt = intCnt + 1

                Next

            End Using


        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try


    End Sub

    ''' <summary>
    ''' 栄養価名情報格納処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subGetEiyoMInfo()
        ' Loads the nutrient definitions marked as default for this report and counts them in
        ' pro_intEiyoMax. Every nutrient loop in this class and in subclasses runs over these
        ' entries.
        Dim strCdtn As String               '抽出条件
        Dim dt As DataTable                 '栄養価構成情報テーブル
        Dim intCnt As Integer               'カウント数



        Try


            strCdtn = ""
            ' The count is reset first, so an empty result leaves it at 0; the old array is not
            ' cleared.
            pro_intEiyoMax = 0

            strCdtn = " M_出力栄養価設定.画面帳票番号 = " & CInt(pro_printNo) & Environment.NewLine
            strCdtn = strCdtn & " AND M_出力栄養価設定.デフォルト区分 = 1" & Environment.NewLine

            '栄養価基本マスタ取得
            dt = fncGetDb.fncGetTblData(e_data_kind.m_out_eiyoka, "", strCdtn, "", "", "")

            Using dt
                If dt.Rows.Count = 0 Then
                    Exit Sub
                End If

                ' The array is sized to the row count, so its index runs from 0 to count minus 1
                ' in the order of the query result.
                ReDim pro_srtEiyoInfo(dt.Rows.Count - 1)

                '栄養価情報格納(和変換までの、フルネーム利用ベースで行う　%+小数点桁数利用変換文字『基本的に（出来ることは全て共通関数の充実を・・・20121114）』)
                For intCnt = 0 To dt.Rows.Count - 1
                    With pro_srtEiyoInfo(intCnt)
                        .no = CInt(dt.Rows(intCnt)("栄養価番号"))
                        ' Half-width spaces are removed from the name, and the same is done to
                        ' syu_name below.
                        .name = dt.Rows(intCnt)("略称").ToString.Replace(" ", "")
                        '20121120変更（必要なものは名称であって、略称の繰り返しではないので）'
                        .syu_name = dt.Rows(intCnt)("主要栄養価用名称").ToString.Replace(" ", "")

                        .tani = dt.Rows(intCnt)("表示単位").ToString
                        .deci_keta = CInt(dt.Rows(intCnt)("小数桁"))
                        .netu_no = CInt(dt.Rows(intCnt)("熱損耗番号"))
                        .netu_ritu = CDec(dt.Rows(intCnt)("熱損耗率"))
                    End With
                Next
            End Using

            ' The count is set only after all rows are stored, so an exception while reading
            ' leaves it at 0.
            pro_intEiyoMax = pro_srtEiyoInfo.Length

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 栄養価名情報格納処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subGetEiyoInfoRyaku()
        ' Same load as subGetEiyoMInfo except that the name comes from 略称3文字. It is Overridable
        ' and is not called by this class, so a subclass chooses when to use it instead.
        Dim strCdtn As String               '抽出条件
        Dim dt As DataTable                 '栄養価構成情報テーブル
        Dim intCnt As Integer               'カウント数

        Try

            strCdtn = ""
            pro_intEiyoMax = 0

            strCdtn = " M_出力栄養価設定.画面帳票番号 = " & CInt(pro_printNo) & Environment.NewLine
            strCdtn = strCdtn & " AND M_出力栄養価設定.デフォルト区分 = 1" & Environment.NewLine

            '栄養価基本マスタ取得
            dt = fncGetDb.fncGetTblData(e_data_kind.m_out_eiyoka, "", strCdtn, "", "", "")

            Using dt
                If dt.Rows.Count = 0 Then
                    Exit Sub
                End If

                ReDim pro_srtEiyoInfo(dt.Rows.Count - 1)

                '栄養価情報格納(和変換までの、フルネーム利用ベースで行う　%+小数点桁数利用変換文字『基本的に出来ることは全て共通関数の充実を・・・』20121114)
                For intCnt = 0 To dt.Rows.Count - 1
                    With pro_srtEiyoInfo(intCnt)
                        .no = CInt(dt.Rows(intCnt)("栄養価番号"))
                        .name = dt.Rows(intCnt)("略称3文字").ToString.Replace(" ", "")
                        '20121120変更（必要なものは名称であって、略称の繰り返しではないので）'
                        .syu_name = dt.Rows(intCnt)("主要栄養価用名称").ToString.Replace(" ", "")

                        .tani = dt.Rows(intCnt)("表示単位").ToString
                        .deci_keta = CInt(dt.Rows(intCnt)("小数桁"))
                        .netu_no = CInt(dt.Rows(intCnt)("熱損耗番号"))
                        .netu_ritu = CDec(dt.Rows(intCnt)("熱損耗率"))
                    End With
                Next
            End Using

            pro_intEiyoMax = pro_srtEiyoInfo.Length

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' データベースオブジェクト取得
    ''' </summary>
    ''' <returns>データベースオブジェクト</returns>
    ''' <remarks></remarks>
    Protected Overridable Function fncGetDb() As clsDbMain
        ' Every master query in this class goes through this method, so a subclass can point all
        ' of them at another database class by overriding it.
        Return pro_clsDb
    End Function


    ''' <summary>
    ''' プレビューファイル名を取得する
    ''' </summary>
    ''' <returns>ファイル名</returns>
    ''' <remarks></remarks>
    Protected Function fncGetInputFile() As String

        ' The template path is the Excel directory followed directly by the master file name.
        Return pri_excel_dir & pro_GmnInfo.sgFileName
    End Function

    ''' <summary>
    ''' データ出力処理(csv用)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub subWriteCsv(ByRef prm_data As ArrayList)

        ' Turns the caller's list of values into one CSV line. The list is emptied afterwards, so
        ' the caller can reuse the same ArrayList for the next row.
        Try


            If IsNothing(prm_data) Then
                Exit Sub
            End If

            ' Values are joined with commas as they are, without quoting: the values a, 1 and b
            ' give the line "a,1,b".
            pri_strCsvData.Add(String.Join(",", prm_data.ToArray))        'csvファイルの行データを作成

            prm_data.Clear()

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' レポート作成開始
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subReportStart()

        ' Opens the template as the report source and moves the status to report_open. Temporary
        ' files go to the picture directory.
        Try

            With pri_rpXls

                .FileName = fncGetInputFile()           '読み込みファイル名を指定
                .TemporaryPath = pro_picDir             '一時ファイルの保存先
                ' Preview without Excel calculation opens the template without ExcelMode, except
                ' for the SYNOREL_KyushokuKiroku.xls template. Every other case, print and Excel
                ' output included, uses ExcelMode.
                If pri_printKind = e_print_kind.preview And Not pri_blnExcelCalc Then
                    If (pro_GmnInfo.sgFileName = "SYNOREL_KyushokuKiroku.xls") Then
                        .ExcelMode = True
                    Else
                        .ExcelMode = False
                    End If
                Else
                    .ExcelMode = True
                End If
                .ScaleMode = xlScaleMode.xlScale_PaperSize

                ' The status changes right after Report.Start, so if Report.File fails, the
                ' Finally block of subPrintThread still ends the report.
                .Report.Start()
                pri_blnPrintStatus = c_print_status.report_open

                .Report.File()

            End With

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' ページ開始
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageStart(ByVal prm_strSheetName As String)

        ' Opens a new sheet page and writes everything every page needs, in a fixed order: the
        ' header values, then the subclass page format, then the stamp, and finally the row
        ' counter goes back to the start row.
        Dim objPage As Xls.Page
        Dim strSheetName As String

        Try

            objPage = pri_rpXls.Page

            strSheetName = prm_strSheetName

            If strSheetName = "" Then
                strSheetName = "Sheet1"
            End If

            ' The counter is raised before the page starts, so the first page of a run is named
            ' Page1.
            pri_intPageCnt = pri_intPageCnt + 1
            objPage.Start(strSheetName, "1-999")
            pri_blnPrintStatus = c_print_status.page_open

            objPage.Name = "Page" & pri_intPageCnt.ToString

            '向きは制限無し(新油紙に対応するため2011.7.28)
            objPage.Attr.Size(PageOrientation.orientation_Auto, pri_scale, pri_paperKind)

            ' The header goes in first, so subOvrPageFormat already sees the header cells, and the
            ' stamp is added after the subclass formatting.
            Call subHeaderSet()

            Call subOvrPageFormat()

            Call subHeaderOuinSet()

            pro_intRowCnt = pri_intRowStart

            objPage = Nothing

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try


    End Sub

    ''' <summary>
    ''' Excelフォーマットへのヘッダー印字処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subHeaderSet()

        ' Writes the stored header values into the page just opened. Items, names and units marked
        ' as not printed are skipped, and numeric items are written as numbers.
        Dim intLoop As Integer     'ループカウンタ
        Dim srtSub As srtPrintHeaderSub

        Try

            With pri_srtHeader

                '0.タイトル
                If .srtTitle.blnPrint = True Then
                    subDataItemSet(.srtTitle.intCol, .srtTitle.intRow, .srtTitle.strValue)
                End If

                '1.印刷日
                If .srtPrintDate.blnPrint = True Then
                    subDataItemSet(.srtPrintDate.intCol, .srtPrintDate.intRow, .srtPrintDate.strValue)
                End If

                '3.一般項目
                If .intItemCnt > 0 Then
                    For intLoop = 0 To .intItemCnt - 1
                        srtSub = .srtItemNm(intLoop)
                        If srtSub.blnPrint = True Then

                            If srtSub.blnNumFlg = False Then
                                subDataItemSet(srtSub.intCol, srtSub.intRow, srtSub.strValue)
                            Else
                                ' The value was stored by the numeric overload through ToString
                                ' and is parsed back here in the same culture.
                                subDataItemSet(srtSub.intCol, srtSub.intRow, Double.Parse(srtSub.strValue))
                            End If

                        End If
                    Next
                End If

                '5.栄養価名称
                If .srtEiyoNmPos IsNot Nothing Then
                    For intLoop = 0 To .srtEiyoNmPos.Length - 1

                        With .srtEiyoNmPos(intLoop)
                            If .blnPrint = True Then
                                subDataItemSet(.intCol, .intRow, .strValue)
                            End If
                        End With

                    Next

                End If

                '6.栄養価単位
                If .srtEiyoTaniPos IsNot Nothing Then
                    For intLoop = 0 To .srtEiyoTaniPos.Length - 1

                        With .srtEiyoTaniPos(intLoop)
                            If .blnPrint = True Then
                                subDataItemSet(.intCol, .intRow, .strValue)
                            End If
                        End With

                    Next

                End If

            End With


        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' ページ書式変更処理(オーバライド用)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrPageFormat()


    End Sub

    ''' <summary>
    ''' Excelフォーマットへの押印印字処理
    ''' </summary>
    ''' <param name="prm_intRowStart">開始行</param>
    ''' <remarks></remarks>
    Protected Sub subHeaderOuinSet(Optional ByVal prm_intRowStart As Integer = 0)

        ' Draws the stamp at its stored position, moved down by prm_intRowStart rows.
        ' subNewPageLine passes the row offset of a copied header, and page start passes 0.
        Try

            With pri_srtHeader

                '4.押印
                If .srtOuinPos.blnPrint = True Then

                    subDataItemSetOuin(.srtOuinPos.intCol, .srtOuinPos.intRow + prm_intRowStart, CInt(.srtOuinPos.dblX), CInt(.srtOuinPos.dblY), .srtOuinPos.intSize)

                End If

            End With


        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Excel出力処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subOutput()

        ' Delivers the built report in the form chosen by pri_printKind. The preview form is
        ' created up front, so the Finally block can always dispose it, and subOvrOutputFinal runs
        ' on every path, the no-data exit included.
        Dim frmPre As frmBasePreview
        frmPre = New frmBasePreview
        Dim objXls As ExcelApplication
        objXls = Nothing

        Try

            Dim checkout As Boolean = False

            'データが取得できていない場合
            If pro_blnDataExistsFlg = False Then
                ' With no data, a message is shown and the method returns; the Finally block still
                ' runs.
                clsShard.fncShowMessage(clsEnum.e_msg_no.i_no_data, pro_GmnInfo.sgGmnName, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, "", False)
                Exit Sub
            End If

            '親フォームタイトル取得(単体から呼ばれるものの中で用いられているSetFormを利用している場合)
            frmPre.pub_strGmnNm = pro_GmnInfo.sgGmnName
            '一覧からのみ
            If pri_parent = c_print_parent.print Then
                frmPre.Text = pro_form.Text
            End If

            '印刷
            Dim res As ErrorNo

            Select Case pri_printKind

                Case e_print_kind.print

                    With frmPre.viewerControl

                        '確認画面の出力先指定はデフォルトプリンタ
                        .SetPrinter(False, pro_sys_inf.printer_name)
                        .Document = pri_rpXls.Document
                        res = .PrintOut()

                        If res = 0 Then
                            ' checkout is False, so the loop spins while IsPrinted is False and
                            ' ends once the viewer reports the print done; it runs only when
                            ' PrintOut returned 0.
                            While checkout = .IsPrinted
                            End While
                        End If

                    End With

                Case e_print_kind.preview
                    Dim check As Boolean = False           'エクセルの書式保持のためダイアログで受ける

                    ' A preview set to Excel saves the workbook to a temporary file and opens it
                    ' in Excel; if the Excel check fails, the viewer dialog is used below.
                    If pub_PreviewType = e_preview_type.excel Then           'エクセル出力
                        Dim strTmpFilePath As String          '保存先一時ファイル
                        objXls = New ExcelApplication
                        If objXls.IsValid Then

                            strTmpFilePath = pro_picDir
                            ' The temporary file is named Temp_ plus the current time as
                            ' yyyyMMddHHmmss plus .xls, in the picture directory, which keeps
                            ' separate previews apart.
                            Dim strTmpFileNameNoExtension As String = "Temp_" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".xls"
                            pri_strOutputFile = strTmpFilePath & strTmpFileNameNoExtension

                            With frmPre.viewerControl

                                .Document = pri_rpXls.Document
                                res = .SaveAs(pri_strOutputFile, xlsVersion.xls2003)

                                If res = 0 Then
                                    While checkout = .IsSaved
                                    End While
                                End If

                            End With

                            Dim p As ProcessStartInfo = New ProcessStartInfo
                            p.FileName = "EXCEL.EXE"

                            ' The path is wrapped in double quotes, so a path that contains spaces
                            ' reaches Excel as one argument.
                            p.Arguments = """" & pri_strOutputFile & """"
                            p.WindowStyle = ProcessWindowStyle.Maximized

                            Dim oProc As Process = Process.Start(p)

                            check = True

                        End If
                    End If

                    ' The viewer dialog is modal to the parent form and is also the fallback
                    ' whenever the Excel route did not run.
                    If Not check Then
                        '印刷ビューアー
                        Call frmPre.ShowDialog(pro_form, pri_rpXls, pro_sys_inf.printer_name)

                    End If

                Case e_print_kind.excel_out

                    With frmPre.viewerControl
                        .Document = pri_rpXls.Document
                        ' Excel output saves to the path taken from the print form, in the xls2003
                        ' format, and waits in the same way until the save is reported done.
                        res = .SaveAs(pri_strOutputFile, xlsVersion.xls2003)

                        If res = 0 Then
                            While checkout = .IsSaved
                            End While
                        End If

                    End With

                Case e_print_kind.csv_out

                    Dim oWriter As IO.StreamWriter = Nothing

                    Try

                        ' The file is written in Shift_JIS and replaces any existing file, one
                        ' entry of pri_strCsvData per line.
                        oWriter = New IO.StreamWriter(pri_strOutputFile, False, System.Text.Encoding.GetEncoding("Shift_JIS"))

                        For Each wkCsv As String In pri_strCsvData
                            oWriter.WriteLine(wkCsv)
                        Next

                        oWriter.Close()

                    Catch ex As Exception

                        ' A write failure is shown to the user and not passed on, so the run ends
                        ' normally after the message.
                        Dim wkstr As String = ex.Message

                        clsShard.fncShowMessage(clsEnum.e_msg_no.e_print_csv, pri_strCaption, "", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, wkstr, False)

                    Finally
                        If Not IsNothing(oWriter) Then
                            oWriter.Close()
                        End If
                    End Try

            End Select

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        Finally

            ' These run after every branch and after errors too, so subclass cleanup in
            ' subOvrOutputFinal always gets its call.
            subOvrOutputFinal()
            frmPre.Dispose()
            If Not IsNothing(objXls) Then
                objXls.Dispose()
            End If

        End Try


    End Sub

    ''' <summary>
    ''' 帳票出力処理完了
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub subOvrOutputFinal()

    End Sub

    ''' <summary>
    ''' レポート終了
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subReportEnd()

        Try

            ' Ends the report and sets the status to none, so the Finally block of subPrintThread
            ' finds nothing left to close.
            pri_rpXls.Report.End()
            pri_blnPrintStatus = c_print_status.none

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub
    ''' <summary>
    ''' ページ終了
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subPageEnd()

        Try

            ' Ends the current page and sets the status back to report_open, ready for the next
            ' page or for ending the report.
            pri_rpXls.Page.End()
            pri_blnPrintStatus = c_print_status.report_open

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Excelフォーマットへの押印印字処理
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_offset_x">位置調整値X</param>
    ''' <param name="prm_offset_y">位置調整値Y</param>
    ''' <param name="prm_size">マス目サイズ（押印）</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSetOuin(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_offset_x As Integer, ByVal prm_offset_y As Integer, ByVal prm_size As e_com_size)

        ' Draws the stamp boxes: for each printed slot, a label box with a taller empty box under
        ' it. Slots move right by one box width whether or not they are printed, so each slot
        ' keeps a fixed place.
        Dim intSizeW As Integer      '幅のサイズ
        Dim intSizeH As Integer      '高さのサイズ
        Dim intOfstX As Integer      'X座標
        Dim intOfstY As Integer      'Y座標
        Dim intLp As Integer         'ループカウンタ

        Try

            intOfstX = prm_offset_x - 1
            intOfstY = prm_offset_y
            intSizeW = 0
            intSizeH = 0

            ' The small size draws boxes 26 wide with 14-point text, and midium draws them 21 wide
            ' with 12-point text.
            Select Case prm_size
                Case e_com_size.small

                    intSizeW = 26
                    intSizeH = 14

                Case e_com_size.midium

                    intSizeW = 21
                    intSizeH = 12

            End Select

            'メニュー上部に押印を印刷
            With fncGetCellObj(prm_col_idx, prm_row_idx).Drawing
                .TextAlign = xlsTextAlign.xlText_Align_Center       '中央
                .TextAnchor = xlsTextAnchor.xlText_Anchor_Top       '上寄せ
                .FontName = pri_conFontNm                           'MSゴシック（学年文字数対応）
                .FontPoint = intSizeH                               'フォントサイズ

                ' With the small size and an offset of 10, the x positions of slots 1 to 4 are 9,
                ' 35, 60 and 85: each step adds the width, and every step after the first
                ' subtracts 1.
                For intLp = 1 To pri_conMaxOuinCnt

                    If pri_srtOuinInfo(intLp).blnPrint = True Then

                        ' The label box is 7 high. The empty box below it starts at y plus 6.5 and
                        ' is 16 high, so the two overlap by half a unit and look joined.
                        .AddTextBox(xlsShapeType.xlShapeText, pri_srtOuinInfo(intLp).strValue, intOfstX, intOfstY, 0.0, 0.0, intSizeW, 7)                   '書く文字列　変更　'
                        .AddTextBox(xlsShapeType.xlShapeText, "", intOfstX, intOfstY + 7 - 0.5, 0.0, 0.0, intSizeW, 16)

                    End If

                    intOfstX = intOfstX + intSizeW

                    ' From the second slot on, each box moves back by 1, so neighbouring boxes
                    ' share their border line.
                    If intLp > 1 Then
                        intOfstX = intOfstX - 1
                    End If

                    intOfstY = prm_offset_y

                Next

                .Init()
            End With

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try
    End Sub

    ''' <summary>
    ''' 開始から終了までの年月日
    ''' </summary>
    ''' <param name="prm_srtDate">日付項目</param>
    ''' <returns>年月文字列</returns>
    ''' <remarks></remarks>
    Protected Function fncGetYmdJp(ByRef prm_srtDate As CdtnSub_RangeDt, _
                                           Optional ByVal prm_blnWeek As Boolean = False, _
                                           Optional ByVal prm_blnWareki As Boolean = False) As String

        ' Formats a date range as start ～ end. By default both ends go through fncGetYmdJp, with
        ' the weekday when asked; with prm_blnWareki they go through fncGetWareki in gmd form.
        If Not prm_blnWareki Then
            Return pro_clsDate.fncGetYmdJp(prm_srtDate.strS, prm_blnWeek, True) & " ～ " & _
                         pro_clsDate.fncGetYmdJp(prm_srtDate.strE, prm_blnWeek, True)
        Else
            Return pro_clsDate.fncGetWareki(prm_srtDate.strS, e_ymd_kind.gmd, True) & " ～ " & _
                         pro_clsDate.fncGetWareki(prm_srtDate.strE, e_ymd_kind.gmd, True)
        End If

    End Function

    ''' <summary>
    ''' データ取得件数を取得
    ''' </summary>
    ''' <returns>件数</returns>
    ''' <remarks></remarks>
    Protected Function fncGetDataCnt() As Integer

        ' Returns the row count of the last run, which is set only when rows were found and is not
        ' reset by subSetInitData.
        fncGetDataCnt = pri_intDataCnt

    End Function

    ''' <summary>
    ''' データベースクラスを取得
    ''' </summary>
    ''' <returns>データベースクラス</returns>
    ''' <remarks></remarks>
    Public Function fncGetClsDb() As clsDbMain

        Return pro_clsDb

    End Function

    ''' <summary>
    ''' 親フォームを取得
    ''' </summary>
    ''' <returns>親フォーム</returns>
    ''' <remarks></remarks>
    Public Function fncGetForm() As frmBaseOrg

        Return pro_form

    End Function

    ''' <summary>
    ''' 献立世代番号を取得
    ''' </summary>
    ''' <returns>献立世代番号</returns>
    ''' <remarks></remarks>
    Public Function fncGetKonGenNo() As Integer
        Return pro_konGenNo
    End Function

    ''' <summary>
    ''' 時間区分を取得
    ''' </summary>
    ''' <returns>時間区分</returns>
    ''' <remarks></remarks>
    Public Function fncGetTimeKbn() As Integer
        Return pro_timeKbn
    End Function
    ''' <summary>
    ''' 食種区分を取得
    ''' </summary>
    ''' <returns>食種区分</returns>
    ''' <remarks></remarks>
    Public Function fncGetShokushuKbn() As Integer
        Return pro_shokushuKbn
    End Function

    ''' <summary>
    ''' システム情報を取得
    ''' </summary>
    ''' <returns>システム情報</returns>
    ''' <remarks></remarks>
    Public Function fncGetSysInf() As clsShard.srtSystem
        Return pro_sys_inf
    End Function

    ''' <summary>
    ''' 印刷レジュメキャプションの設定
    ''' </summary>
    ''' <param name="prm_strCaption">印刷レジュメキャプション</param>
    ''' <remarks></remarks>
    Public Sub subSetCaption(ByVal prm_strCaption As String)

        ' Takes effect only while pri_strCaption is empty. subInit fills it from the form title,
        ' so this applies only when that title was empty after the prefix was removed.
        If pri_strCaption = "" Then
            pri_strCaption = prm_strCaption
            pro_clsPrintFunc.subSetCaption(prm_strCaption)
        End If

    End Sub

    ''' <summary>
    ''' 印刷レジュメキャプションの取得
    ''' </summary>
    ''' <returns>印刷レジュメキャプション</returns>
    ''' <remarks></remarks>
    Public Function fncGetCaption() As String

        Return pri_strCaption

    End Function

    ''' <summary>
    ''' 帳票番号の取得
    ''' </summary>
    ''' <returns>帳票番号</returns>
    ''' <remarks></remarks>
    Public Function fncGetPrintNo() As clsEnum.e_gmn_prt_no

        Return pro_printNo

    End Function

    Public Function fncGetPrmkey_Form() As clsShard.srtPrmKey
        Return pro_srtPrmkey_Form
    End Function



    ''' <summary>
    ''' 食品キー作成
    ''' </summary>
    ''' <param name="prm_dtRow">DataRowインスタンス</param>
    ''' <returns>食品キー</returns>
    ''' <remarks></remarks>
    Protected Function fncCreateShnKey(ByVal prm_dtRow As DataRow) As srtShnKey

        Dim sirResult As New srtShnKey

        Try

            With sirResult

                ' Both key columns are read as text and parsed; a null or non-numeric value raises
                ' an error that reaches the caller as a ThrowException.
                .intGun = Integer.Parse(CStr(prm_dtRow("食品群")))
                .intCode = Integer.Parse(CStr(prm_dtRow("食品コード")))
                .strEda = prm_dtRow("食品枝番").ToString

            End With

            Return sirResult

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Function

    ''' <summary>
    ''' 献立集計(食品)一覧印刷データセット処理
    ''' </summary>
    ''' <param name="prm_col_idx">開始列インデックス</param>
    ''' <param name="prm_row_idx">開始行インデックス</param>
    ''' <param name="prm_dblEiyo">栄養価配列</param>
    ''' <param name="prm_intColCnt">列数</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSetEiyo(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_dblEiyo() As Double, Optional ByVal prm_intColCnt As Integer = 1)

        ' Writes each nutrient as three cells, name, value and unit, placing prm_intColCnt groups
        ' side by side before moving to the next row. prm_dblEiyo needs at least pro_intEiyoMax
        ' entries, in the same order as pro_srtEiyoInfo.
        Dim intCol As Integer
        Dim intAdd As Integer
        Dim intRow As Integer
        Dim intEiyoLoop As Integer

        Try


            intRow = prm_row_idx

            intAdd = 0

            For intEiyoLoop = 0 To pro_intEiyoMax - 1

                ' Each group takes three columns. From column 2, row 10, with 2 groups per row,
                ' nutrient 0 uses columns 2 to 4, nutrient 1 columns 5 to 7, and nutrient 2 wraps
                ' to columns 2 to 4 of row 11.
                intCol = prm_col_idx + intAdd * 3

                With pro_srtEiyoInfo(intEiyoLoop)

                    subDataItemSet(intCol, intRow, .name)
                    ' The decimal format is set before the value is written, so the value shows
                    ' the number of decimals of that nutrient.
                    subCellFormat(intCol + 1, intRow, intCol + 1, intRow, .deci_keta)
                    subDataItemSet(intCol + 1, intRow, prm_dblEiyo(intEiyoLoop))

                    subDataItemSet(intCol + 2, intRow, .tani)

                End With

                intAdd = intAdd + 1

                If intAdd >= prm_intColCnt Then

                    intAdd = 0
                    intRow = intRow + 1

                End If


            Next

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try


    End Sub

    ''' <summary>
    ''' 料理名(並び順)一覧印刷データセット処理
    ''' </summary>
    ''' <param name="prm_col_idx">開始列インデックス</param>
    ''' <param name="prm_row_idx">開始行インデックス</param>
    ''' <param name="prm_strRyoNm">料理名配列</param>
    ''' <param name="prm_intRowCnt">開始行インデックス</param>
    ''' <remarks></remarks>
    Protected Sub subDataItemSetRyoNm(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, ByVal prm_strRyoNm() As String, ByVal prm_intRowCnt As Integer)

        ' Lists dish names down one column within prm_intRowCnt rows. The first prm_intRowCnt
        ' minus 1 names get a row each, and every remaining name is joined with commas into the
        ' last row.
        Dim intCol As Integer
        Dim intRow As Integer
        Dim strRyoNmWk As String
        Dim intRyoLoop As Integer

        Try


            intCol = prm_col_idx
            intRow = prm_row_idx
            strRyoNmWk = ""

            If IsNothing(prm_strRyoNm) Then
                Exit Sub
            End If

            If prm_strRyoNm.Length = 0 Then
                Exit Sub
            End If

            For intRyoLoop = 0 To prm_strRyoNm.Length - 1

                ' With 3 rows and the names A to E: A goes to the first row, B to the second, and
                ' "C,D,E" to the third. With 1 row, all names are joined into the first row.
                If intRyoLoop <= prm_intRowCnt - 2 Then

                    subDataItemSet(intCol, intRow, prm_strRyoNm(intRyoLoop))
                    intRow = intRow + 1
                Else
                    If strRyoNmWk <> "" Then
                        strRyoNmWk = strRyoNmWk & ","
                    End If
                    strRyoNmWk = strRyoNmWk & prm_strRyoNm(intRyoLoop)
                End If

            Next

            If strRyoNmWk <> "" Then
                subDataItemSet(intCol, intRow, strRyoNmWk)

            End If


        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub


    ''' <summary>
    ''' 押印情報の取得
    ''' </summary>
    ''' <returns>押印情報配列</returns>
    ''' <remarks></remarks>
    Protected Function fncGetOuinInfo() As srtPrintOuinInfo()

        ' Returns the instance's own array, not a copy, so a caller that changes an entry changes
        ' the stamps drawn afterwards.
        Return pri_srtOuinInfo

    End Function

    ''' <summary>
    ''' 押印情報の有無
    ''' </summary>
    ''' <returns>押印情報有無</returns>
    ''' <remarks></remarks>
    Protected Function fncGetOuinPrint() As Boolean

        Dim blnRet As Boolean
        Dim intLoop As Integer

        Try

            ' True as soon as any of slots 1 to 4 is set to print, and False when subGetOuinInfo
            ' found no rows.
            blnRet = False

            For intLoop = 1 To pri_conMaxOuinCnt

                '押印数のカウント
                If pri_srtOuinInfo(intLoop).blnPrint Then
                    blnRet = True
                    Exit For
                End If

            Next

            Return blnRet

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)

            Throw

        Catch ex As Exception

            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Function

    ''' <summary>
    ''' 印刷作成区分を返す
    ''' </summary>
    ''' <returns>印刷作成区分</returns>
    ''' <remarks></remarks>
    Protected Function fncGetPrintKind() As clsEnum.e_print_kind

        Return pri_printKind

    End Function

    ''' <summary>
    ''' 列幅の自動調整
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_fit_flg">設定有無</param>
    ''' <remarks></remarks>
    Protected Sub subSetColumnFit(ByVal prm_col_idx As Integer, ByVal prm_row_idx As Integer, Optional ByVal prm_fit_flg As Boolean = True)

        ' Turns shrink-to-fit on or off for one cell, so long text is scaled down to the column
        ' width instead of spilling over.
        fncGetCellObj(prm_col_idx, prm_row_idx).Attr.ShrinkToFit = prm_fit_flg

    End Sub

    ''' <summary>
    ''' ワークシート名の設定
    ''' </summary>
    ''' <param name="prm_strSheetName">ワークシート名</param>
    ''' <remarks></remarks>
    Public Sub subSetSheetNm(ByVal prm_strSheetName As String)

        Try

            ' A blank or whitespace-only name keeps the page's current name, which subPageStart
            ' set to Page plus the page number.
            If prm_strSheetName.Trim <> "" Then
                pri_rpXls.Page.Name = prm_strSheetName
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' フォントを設定する
    ''' </summary>
    ''' <param name="prm_col_idx">列インデックス</param>
    ''' <param name="prm_row_idx">行インデックス</param>
    ''' <param name="prm_col2_idx">列インデックス末尾</param>
    ''' <param name="prm_row2_idx">行インデックス末尾</param>
    ''' <param name="prm_strFontName">フォント名</param>
    ''' <param name="prm_dblFontPoint">フォントサイズ</param>
    ''' <remarks></remarks>
    Public Sub subSetFont(ByVal prm_col_idx As Integer, _
                          ByVal prm_row_idx As Integer, _
                          ByVal prm_col2_idx As Integer, _
                          ByVal prm_row2_idx As Integer, _
                          Optional ByVal prm_strFontName As String = "", _
                          Optional ByVal prm_dblFontPoint As Double = -1)

        Dim objCell As Xls.Cell

        Try

            objCell = fncGetCellObj(prm_col_idx, prm_row_idx, prm_col2_idx, prm_row2_idx)

            ' An empty name and the default point value of -1 mean "leave as is", so either
            ' setting can be changed alone.
            If prm_strFontName <> "" Then
                objCell.Attr.FontName = prm_strFontName
            End If

            If prm_dblFontPoint > -1 Then
                objCell.Attr.FontPoint = prm_dblFontPoint
            End If

            objCell = Nothing

        Catch ex As ThrowException

            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

    End Sub

    ''' <summary>
    ''' 「前調理」がある名称に対してExcelの仕様上不味い幅出力の修正をかける。
    ''' </summary>
    ''' <param name="prm_ryo_name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function fncConvMaeRyoName(ByVal prm_ryo_name As String) As String

        ' When the name contains the marker followed by 】, every occurrence of the marker with a
        ' leading space is removed and the marker is added once at the end. Any other name is
        ' returned unchanged.
        Dim retRyoName As String = prm_ryo_name
        Try
            Dim intPos As Integer
            Dim strMaeRyo As String = "*前調理"
            Dim strSearch As String = strMaeRyo & "】"                                 '検索用
            Dim strMaeRyoAdjusted As String = " " & strMaeRyo


            ' Change of spacing for specific strings
            intPos = prm_ryo_name.IndexOf(strSearch)

            ' 【カレー *前調理】 becomes 【カレー】*前調理. If the marker has no leading space, nothing is
            ' removed, so 【カレー*前調理】 becomes 【カレー*前調理】*前調理.
            If intPos >= 0 Then
                retRyoName = prm_ryo_name.Replace(strMaeRyoAdjusted, "") & strMaeRyo
            End If

        Catch ex As ThrowException
            ex.subAddKeiro(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name)
            Throw
        Catch ex As Exception
            Throw New ThrowException(ex.Message, ex, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, Reflection.MethodBase.GetCurrentMethod.Name, "")

        End Try

        Return retRyoName
    End Function


End Class
