''' <summary>
''' 共有クラス
''' 処理概要 : 画面間で受け渡すキー情報、共通の設定値、例外クラス、各種構造体を持つ
''' </summary>
''' <remarks>メンバーはすべて Shared。設定値はホストプログラムが起動時に設定する</remarks>
Public Class clsShard

#Region "共有変数"
    ''' <summary>接続文字列（SQL Server）</summary>
    Public Shared pub_CnStr As String = ""
    ''' <summary>接続文字列（画像データベース）</summary>
    Public Shared pub_CnStrPic As String = ""
    ''' <summary>データベース種別</summary>
    Public Shared pub_DbKind As clsEnum.e_db_kind
    ''' <summary>システム名（画面タイトルの先頭）</summary>
    Public Shared pub_SysNm As String = ""
    ''' <summary>作業テーブル名の接頭辞</summary>
    Public Shared pub_strWkPlace As String = ""
    ''' <summary>マスタテーブル名の接尾辞（利用者別・版別のマスタを使う場合にホストが設定）</summary>
    Public Shared pub_strTableNmSuf As String = ""
    ''' <summary>パッケージ情報</summary>
    Public Shared pub_PkgInfo As srtPkgInfo
    ''' <summary>画面クラス名情報</summary>
    Public Shared pub_ClassNameInfo As srtClassNameInfo = New srtClassNameInfo With {.m_shn = "frmEditShn"}
    ''' <summary>プレビュー種別</summary>
    Public Shared pub_PreviewType As clsEnum.e_preview_type
    ''' <summary>中断フラグ（True で一括処理を途中で止める）</summary>
    Public Shared pub_stop_flg As Boolean = False
    ''' <summary>元号マスタ（未設定なら Nothing）</summary>
    Public Shared pub_gengo_db_dt As DataTable = Nothing
    ''' <summary>ローカル接続のユーザー名</summary>
    Public Shared pub_LocalUserName As String = "LOCAL"
    ''' <summary>全テーブルロック時のテーブル名</summary>
    Public Shared pub_ALL_LOCKS_TABLE As String = "ALL_LOCKS"
    ''' <summary>他ユーザー使用中の表示文言</summary>
    Public Shared pub_msg_used_db As String = "（他のユーザーが使用中のため参照のみ）"
    ''' <summary>栄養価の項目数</summary>
    Public Shared pub_MaxEiyokaCnt As Integer = 50
    ''' <summary>栄養価の列数（テーブル上）</summary>
    Public Shared pub_MaxEiyokaColCnt As Integer = 50
    ''' <summary>牛乳料理の調理形態（大分類-小分類）</summary>
    Public Shared pub_strMilkCode As String = "9-9"
    ''' <summary>牛乳食品（食品群-食品コード）</summary>
    Public Shared pub_strMilkShnCode As String = "13-1"
    ''' <summary>エネルギー換算係数（kcal→kJ）</summary>
    Public Shared pub_strKj As String = "4.184"
    ''' <summary>ナトリウム→食塩相当量の係数</summary>
    Public Shared pub_strNa As Double = 2.54
    ''' <summary>アレルギー表示マーク</summary>
    Public Shared pub_strAryMark As String = "※"
    ''' <summary>アレルギー重複色のアレルギー項目コード</summary>
    Public Shared pub_AlrFukusuCd As Integer = 0
    ''' <summary>白の色コード</summary>
    Public Shared pub_white_color_code As String = "#FFFFFF"
    ''' <summary>発注グループ名（添字 = 発注グループ番号、0 はなし）</summary>
    Public Shared ReadOnly Property pub_grp_items(ByVal prm_intGrpNo As Integer) As String
        Get
            ' Group 0 maps to "なし" and any other number is appended to "グループ", so 3 gives "グループ3"
            ' and -1 gives "グループ-1"; no range check is made.
            Return If(prm_intGrpNo = 0, "なし", "グループ" & prm_intGrpNo)
        End Get
    End Property
    ''' <summary>時間選択の項目（添字 = clsEnum.e_time_sel の値）</summary>
    Public Shared pub_time_sel_items As String() = {"全て", "施設設定", "選択"}
#End Region

#Region "共有メソッド"
    ''' <summary>
    ''' 色取得
    ''' 処理概要 : 用途別の色を返す
    ''' </summary>
    Public Shared Function fncGetColor(ByVal prm_color As clsEnum.e_color) As Color
        ' Each purpose in clsEnum.e_color maps to one fixed color, most of them built from red,
        ' green and blue components; a new purpose added to the enum shows as white until it gets
        ' its own case here.
        Select Case prm_color
            Case clsEnum.e_color.btn_sel : Return Color.Orange
            Case clsEnum.e_color.list_lock : Return Color.FromArgb(224, 224, 224)
            Case clsEnum.e_color.list_head : Return Color.FromArgb(204, 232, 255)
            Case clsEnum.e_color.btn_kon : Return Color.FromArgb(255, 224, 192)
            Case clsEnum.e_color.btn_shs : Return Color.FromArgb(192, 255, 192)
            Case clsEnum.e_color.btn_prt : Return Color.FromArgb(192, 224, 255)
            Case clsEnum.e_color.tani_back : Return Color.FromArgb(255, 255, 224)
            Case clsEnum.e_color.tani_back_yti : Return Color.FromArgb(224, 255, 224)
            Case clsEnum.e_color.tani_back_htu : Return Color.FromArgb(255, 240, 224)
            Case clsEnum.e_color.tani_back_jsk : Return Color.FromArgb(224, 240, 255)
            Case clsEnum.e_color.list_sel : Return Color.FromArgb(255, 255, 160)
            Case clsEnum.e_color.must_input : Return Color.FromArgb(255, 224, 224)
            Case clsEnum.e_color.gmn_back_gen : Return Color.FromArgb(255, 248, 232)
            Case clsEnum.e_color.gmn_back_yti : Return Color.FromArgb(240, 255, 240)
            Case clsEnum.e_color.gmn_back_jsk : Return Color.FromArgb(240, 248, 255)
            ' Any e_color value not listed above, including values cast from unchecked integers,
            ' falls back to white rather than failing.
            Case Else : Return Color.White
        End Select
    End Function

    ''' <summary>
    ''' 曜日名取得
    ''' 処理概要 : 日曜始まりの曜日名を返す
    ''' </summary>
    Public Shared Function fncGetWeekName() As String()
        ' A new array is built on each call, so a caller may change its copy freely; index 0 is
        ' Sunday, which lines up with the numbering of DayOfWeek, so
        ' names(CInt(someDate.DayOfWeek)) gives the right name.
        Return New String() {"日", "月", "火", "水", "木", "金", "土"}
    End Function

    ''' <summary>
    ''' メッセージ表示
    ''' 処理概要 : メッセージ番号の文言を表示し、押されたボタンを返す
    ''' </summary>
    ''' <param name="prm_msg_no">メッセージ番号（any / i_temp は prm_msg をそのまま表示）</param>
    ''' <param name="prm_title">タイトル（画面名）</param>
    ''' <param name="prm_msg">追加の文言</param>
    ''' <param name="prm_buttons">ボタン（any / i_temp のみ）</param>
    ''' <param name="prm_icon">アイコン（any / i_temp のみ）</param>
    ''' <param name="prm_def_button">既定のボタン（any / i_temp のみ）</param>
    ''' <param name="prm_insert">文言に差し込む語句</param>
    ''' <param name="prm_top_most">True で最前面に表示</param>
    Public Shared Function fncShowMessage(ByVal prm_msg_no As clsEnum.e_msg_no, ByVal prm_title As String, _
                                          Optional ByVal prm_msg As String = "", _
                                          Optional ByVal prm_buttons As MessageBoxButtons = MessageBoxButtons.OK, _
                                          Optional ByVal prm_icon As MessageBoxIcon = MessageBoxIcon.Information, _
                                          Optional ByVal prm_def_button As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, _
                                          Optional ByVal prm_insert As String = "", _
                                          Optional ByVal prm_top_most As Boolean = False) As DialogResult
        ' Defaults for every message number: OK button, information icon, first button as default;
        ' the cases below override only what differs.
        Dim strMsg As String = ""
        Dim btn As MessageBoxButtons = MessageBoxButtons.OK
        Dim icon As MessageBoxIcon = MessageBoxIcon.Information
        Dim defBtn As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
        Select Case prm_msg_no
            ' Only these two numbers honor the caller's buttons, icon and default button; strMsg
            ' stays empty, so the box shows nothing but prm_msg.
            Case clsEnum.e_msg_no.any, clsEnum.e_msg_no.i_temp
                btn = prm_buttons : icon = prm_icon : defBtn = prm_def_button
            Case clsEnum.e_msg_no.i_no_data : strMsg = "該当するデータがありません。"
            Case clsEnum.e_msg_no.i_finish : strMsg = "処理が終了しました。"
            ' Templates with {0} take prm_insert at the Format step below, so w_no_save with "食品"
            ' shows "食品が登録されていません。"; templates without {0} ignore prm_insert.
            Case clsEnum.e_msg_no.w_no_save : strMsg = "{0}が登録されていません。" : icon = MessageBoxIcon.Warning
            Case clsEnum.e_msg_no.w_no_set : strMsg = "{0}が設定されていません。" : icon = MessageBoxIcon.Warning
            Case clsEnum.e_msg_no.w_no_selected : strMsg = "{0}が選択されていません。" : icon = MessageBoxIcon.Warning
            Case clsEnum.e_msg_no.w_no_ryori : strMsg = "料理が登録されていません。" : icon = MessageBoxIcon.Warning
            Case clsEnum.e_msg_no.w_ng_range : strMsg = "範囲が正しくありません。" : icon = MessageBoxIcon.Warning
            Case clsEnum.e_msg_no.w_use_other_user : strMsg = "他のユーザーが使用中です。参照のみ可能です。" : icon = MessageBoxIcon.Warning
            Case clsEnum.e_msg_no.w_access_kyohi : strMsg = "{0}へのアクセスが拒否されました。" : icon = MessageBoxIcon.Warning
            Case clsEnum.e_msg_no.e_print : strMsg = "印刷中にエラーが発生しました。{0}" : icon = MessageBoxIcon.Error
            Case clsEnum.e_msg_no.e_print_csv : strMsg = "CSV出力中にエラーが発生しました。{0}" : icon = MessageBoxIcon.Error
            ' Every number not handled above is treated as a question: Yes/No buttons and a
            ' question icon, with the caller's button and default-button arguments ignored, so
            ' Button1 (Yes) stays the default.
            Case Else
                btn = MessageBoxButtons.YesNo : icon = MessageBoxIcon.Question
                Select Case prm_msg_no
                    Case clsEnum.e_msg_no.q_edit_change : strMsg = "編集中のデータがあります。変更を破棄してよろしいですか？"
                    Case clsEnum.e_msg_no.q_edit_clear : strMsg = "{0}を初期化します。よろしいですか？"
                    Case clsEnum.e_msg_no.q_save : strMsg = "保存します。よろしいですか？"
                    Case clsEnum.e_msg_no.q_del : strMsg = "削除します。よろしいですか？"
                    Case clsEnum.e_msg_no.q_conv : strMsg = "変換します。よろしいですか？"
                    Case clsEnum.e_msg_no.q_db_rcy : strMsg = "再利用します。よろしいですか？"
                    Case clsEnum.e_msg_no.q_file_save : strMsg = "ファイルに保存します。よろしいですか？"
                    Case clsEnum.e_msg_no.q_file_overwrite : strMsg = "同じ名前のファイルがあります。上書きしますか？"
                    Case clsEnum.e_msg_no.q_hac_difference : strMsg = "発注量が変わっています。再計算しますか？"
                    Case clsEnum.e_msg_no.q_hac_difference2 : strMsg = "発注済みの発注量が変わっています。再計算しますか？"
                    ' A question number with no text of its own still gets this generic
                    ' confirmation, so the box is never empty.
                    Case Else : strMsg = "よろしいですか？"
                End Select
        End Select
        ' Formatting happens before prm_msg is appended, so braces inside prm_msg never reach
        ' String.Format; for any and i_temp the template is empty and this yields an empty string.
        strMsg = String.Format(strMsg, prm_insert)
        ' A line break separates the two parts only when both exist; with any/i_temp and prm_msg
        ' "abc" the text is just "abc", and with i_finish it becomes the fixed sentence, a new
        ' line, then "abc".
        If prm_msg <> "" Then strMsg &= If(strMsg = "", "", Environment.NewLine) & prm_msg
        ' When prm_top_most is False the options value is cast from 0, meaning no extra options;
        ' DefaultDesktopOnly is chosen only when the caller asks for the box to stay in front.
        Return MessageBox.Show(strMsg, prm_title, btn, icon, defBtn, If(prm_top_most, MessageBoxOptions.DefaultDesktopOnly, CType(0, MessageBoxOptions)))
    End Function
#End Region

#Region "例外クラス"
    ''' <summary>
    ''' 共通例外クラス
    ''' 処理概要 : 発生したクラス・メソッドと、呼び出し元をたどった経路を持つ
    ''' </summary>
    Public Class ThrowException
        Inherits Exception

        ''' <summary>発生クラス名</summary>
        Public strClassName As String
        ''' <summary>発生メソッド名</summary>
        Public strMethodName As String
        ''' <summary>備考（SQL 文など）</summary>
        Public strBiko As String
        ''' <summary>経路（発生元から呼び出し元へ「クラス.メソッド」を改行区切りで並べる）</summary>
        Public strKeiro As String

        ''' <summary>コンストラクタ</summary>
        ''' <param name="prm_msg">メッセージ</param>
        ''' <param name="prm_inner">元の例外</param>
        ''' <param name="prm_class">発生クラス名</param>
        ''' <param name="prm_method">発生メソッド名</param>
        ''' <param name="prm_biko">備考</param>
        Public Sub New(ByVal prm_msg As String, ByVal prm_inner As Exception, ByVal prm_class As String, ByVal prm_method As String, Optional ByVal prm_biko As String = "")
            ' The original exception is kept as InnerException, so the underlying error and its
            ' stack trace stay reachable.
            MyBase.New(prm_msg, prm_inner)
            strClassName = prm_class
            strMethodName = prm_method
            ' Nothing becomes an empty string so that subAddKeiro's test for an empty note and its
            ' concatenation work on a defined value.
            strBiko = If(prm_biko, "")
            ' The route starts with the origin as "class.method"; subAddKeiro appends callers
            ' after it.
            strKeiro = prm_class & "." & prm_method
        End Sub

        ''' <summary>
        ''' 経路追加
        ''' 処理概要 : 例外が通過したクラス・メソッドを経路の末尾に加える
        ''' </summary>
        Public Sub subAddKeiro(ByVal prm_class As String, ByVal prm_method As String, Optional ByVal prm_biko As String = "")
            ' Each handler that catches and rethrows adds its own frame, so raising in clsA.fncX
            ' and passing through frmB.btnSave_Click leaves "clsA.fncX", a line break,
            ' "frmB.btnSave_Click", read from origin to outermost caller.
            strKeiro &= Environment.NewLine & prm_class & "." & prm_method
            ' Notes accumulate like the route, one per line, and a blank or Nothing note adds
            ' nothing because VB compares Nothing equal to an empty string.
            If prm_biko <> "" Then strBiko &= If(strBiko = "", "", Environment.NewLine) & prm_biko
        End Sub

        ''' <summary>
        ''' エラーメッセージ表示
        ''' 処理概要 : 画面名・クラス・メソッド・メッセージ・備考・経路を表示する
        ''' </summary>
        Public Sub subErrMsgDisp(ByVal prm_class As String, ByVal prm_method As String, ByVal prm_gmn_nm As String, ByVal prm_msg As String, _
                                 Optional ByVal prm_icon As MessageBoxIcon = MessageBoxIcon.Error, Optional ByVal prm_biko As String = "")
            ' Class, method, message and note come from the arguments, not from the fields set
            ' when the exception was created; only strKeiro is taken from the instance. An empty
            ' or Nothing note prints as "なし".
            Dim strMsg As String = "画面：" & prm_gmn_nm & Environment.NewLine & _
                                   "クラス：" & prm_class & Environment.NewLine & _
                                   "メソッド：" & prm_method & Environment.NewLine & _
                                   "内容：" & prm_msg & Environment.NewLine & _
                                   "備考：" & If(String.IsNullOrEmpty(prm_biko), "なし", prm_biko) & Environment.NewLine & _
                                   "経路：" & Environment.NewLine & strKeiro
            ' The screen name doubles as the box title; only an OK button is offered, and the icon
            ' defaults to Error.
            MessageBox.Show(strMsg, prm_gmn_nm, MessageBoxButtons.OK, prm_icon)
        End Sub
    End Class
#End Region

#Region "構造体"
    ''' <summary>パッケージ情報</summary>
    Public Structure srtPkgInfo
        ''' <summary>データベースのパスワード</summary>
        Public pkg_db_password As String
        ''' <summary>商品種別</summary>
        Public pkg_shohin_kind As clsEnum.e_shohin_kind
    End Structure

    ''' <summary>画面クラス名情報</summary>
    Public Structure srtClassNameInfo
        ''' <summary>食品マスタ画面</summary>
        Public m_shn As String
    End Structure

    ''' <summary>システム情報（M_システム）</summary>
    Public Structure srtSystem
        ''' <summary>
        ''' Holds one row of system settings; tax and paper_ritsu stay text while tax_rate carries
        ''' numeric rates, so code reading them must convert tax itself.
        ''' </summary>
        Public id As String             'IDNO
        Public serial_no As String      'シリアルNO
        Public eiyoushi As String       '栄養士名
        Public shoyusha As String       '所有者名
        Public shozoku As String        '所属名
        Public todofuken As Integer     '都道府県コード
        Public shozaichi As String      '所在地
        Public tax As String            '消費税率
        ''' <summary>
        ''' The array has no size here, so a new srtSystem carries Nothing until the code that loads
        ''' the settings allocates it; the trailing comment numbers the standard and reduced rates 1
        ''' and 2.
        ''' </summary>
        Public tax_rate As Decimal()    '消費税率（1:標準 2:軽減）
        Public keigen_tax As Boolean    '軽減税率
        Public keigen_tax2 As Boolean   '軽減税率2
        Public netu As Boolean          '熱損耗有無
        Public marume As Integer        '金額まるめ
        Public marume_keta As Integer   '金額まるめ桁
        Public milk_flg As Boolean      '牛乳有無
        Public gazou As Boolean         '画像表示
        Public max_ryo_cnt As Integer   '最大料理数
        Public max_kon_mei_cnt As Integer '最大献立明細数
        Public paper_size As Integer    '用紙サイズ
        Public paper_ritsu As String    '用紙縮小率
        Public printer_name As String   'プリンター名
        Public milk_ryo_no As String    '牛乳料理番号
        Public gen_grp_flg As Boolean   '原案グループ有無
        Public arl_mark As Boolean      'アレルギー表示
    End Structure

    ''' <summary>栄養価情報</summary>
    Public Structure srtEiyoka
        ''' <summary>
        ''' The item number and the table column number are separate fields, so they need not match.
        ''' </summary>
        Public no As Integer            '栄養価番号
        Public col_no As Integer        '列番号
        Public name As String           '名称
        Public syu_name As String       '略称
        Public tani As String           '単位
        Public deci_keta As Integer     '小数桁
        Public netu_no As Integer       '熱損耗番号
        ''' <summary>
        ''' Decimal keeps the loss rate exact; netu_no ties the item to a loss entry.
        ''' </summary>
        Public netu_ritu As Decimal     '熱損耗率
        Public disp_flg As Boolean      '表示フラグ
    End Structure

    ''' <summary>給食（食種）情報</summary>
    Public Structure srtShs
        ''' <summary>
        ''' Real headcounts are whole numbers, while the converted headcount and its rate are
        ''' Decimal, so that figure may be fractional.
        ''' </summary>
        Public gakunen_no As Integer    '学年番号
        Public gakunen_name As String   '学年名
        Public shokuin_flg As Boolean   '職員フラグ
        Public kan_ritu As Decimal      '換算率
        Public base_nin As Integer      '基準人数
        Public jitu_nin As Integer      '実人数
        Public kan_nin As Decimal       '換算人数
        Public koduke_no As Integer     '個付番号
        Public milk_only As Integer     '牛乳のみ
        Public milk_not As Integer      '牛乳なし
    End Structure

    ''' <summary>給食個付情報</summary>
    Public Structure srtShsKoduke
        ''' <summary>
        ''' Links a serving number to a staff serving number and a headcount.
        ''' </summary>
        Public koduke_no As Integer         '個付番号
        Public shokuin_koduke_no As Integer '職員個付番号
        Public jitu_nin As Integer          '実人数
    End Structure

    ''' <summary>個付情報</summary>
    Public Structure srtKoduke
        ''' <summary>
        ''' Quantities and price are stored as text here, unlike the Decimal fields of srtRyoriShn,
        ''' so callers convert them before any arithmetic.
        ''' </summary>
        Public koduke_no As Integer     '個付番号
        Public h_bun As String          '一人分
        Public naiyo As String          '内容量
        Public tanka As String          '単価
        Public use_vol As String        '使用量
        Public nhn_vol As String        '納品量
        Public upd_flg As Integer       '更新フラグ
    End Structure

    ''' <summary>料理の食品の一人分情報</summary>
    Public Structure srtRyoriHitori
        ''' <summary>
        ''' Portion and amount are Decimal, while the actual used amount is text and needs
        ''' conversion.
        ''' </summary>
        Public h_bun As Decimal         '一人分
        Public h_g As Decimal           '一人分(g)
        Public u_vol As Decimal         '使用量
        Public jsk_use_vol As String    '実績使用量
    End Structure

    ''' <summary>料理の食品情報</summary>
    Public Structure srtRyoriShn
        ''' <summary>
        ''' One food line inside a dish; mei_no, yti_mei_no and disp_no are separate numbers, so the
        ''' display order does not have to follow the sequence number.
        ''' </summary>
        Public mei_no As Integer        '連番
        Public yti_mei_no As Integer    '予定連番
        Public disp_no As Integer       '料理内表示番号
        ''' <summary>
        ''' save_mode and edit_mode use separate enums, one for how the line is saved and one for
        ''' its editing state.
        ''' </summary>
        Public save_mode As clsEnum.e_save_mode
        Public edit_mode As clsEnum.e_konshn_sts
        Public shnGun As String         '食品群
        Public shnCode As String        '食品コード
        Public shnEda As String         '食品枝番
        ''' <summary>
        ''' Planned, actual and delivery amounts each carry their own unit code, so a quantity is
        ''' read together with the unit field of the same kind.
        ''' </summary>
        Public h_tani As Integer        '一人分量単位
        Public u_tani As Integer        '使用量単位
        Public jsk_h_tani As Integer    '実績一人分量単位
        Public jsk_u_tani As Integer    '実績使用量単位
        Public nhn_tani As Integer      '納品量単位
        Public nhn_vol As String        '納品量
        Public koduke_no As Integer     '個付番号
        Public koduke_flg As Integer    '個付フラグ
        Public koduke_naiyo As Decimal  '個付内容量
        Public netu As Integer          '熱損耗フラグ
        Public cut_cd As Integer        '切り方コード
        Public sanchi_cd As Integer     '産地コード
        Public gyo_cd As Integer        '業者コード
        Public tanka As Decimal         '単価
        ''' <summary>
        ''' Undimensioned, so it is Nothing in a new value until the loader allocates the
        ''' per-portion entries.
        ''' </summary>
        Public hitori As srtRyoriHitori()
    End Structure

    ''' <summary>料理情報</summary>
    Public Structure srtRyori
        ''' <summary>
        ''' One dish with its food lines in shn; mei_cnt is a separate field and is not tied to the
        ''' length of shn by anything in this structure.
        ''' </summary>
        Public ryo_no As Integer        '料理番号
        Public work_row_no As Integer   '作業行番号
        Public save_mode As clsEnum.e_save_mode
        Public name As String           '料理名
        Public kana As String           '料理名かな
        Public mei_cnt As Integer       '明細数
        Public t_dai As Integer         '調理形態大分類
        Public t_sho As Integer         '調理形態小分類
        Public tyori_siji As String     '調理指示
        ''' <summary>
        ''' Leftover amount, finished weight and leftover rate are separate Decimal fields; nothing
        ''' here derives one from another.
        ''' </summary>
        Public zan_vol As Decimal       '残食量
        Public zan_dekiagari As Decimal '出来上がり重量
        Public zan_ritu As Decimal      '残食率
        Public shokusyu_kbn As Integer  '食種区分
        Public daigae_no As Integer     '代替番号
        Public ryo_kbn As Integer       '料理区分
        Public zai_kbn As Integer       '材料区分
        Public memo As String           'メモ
        ''' <summary>
        ''' img holds the loaded picture, and img_id_init keeps the ID read at load time so it can
        ''' be compared with img_id after editing.
        ''' </summary>
        Public img As Image             '画像
        Public img_id As String         '画像ID
        Public img_id_init As String    '画像ID（読込時）
        ''' <summary>
        ''' Nothing until allocated, like the other array fields in these structures.
        ''' </summary>
        Public shn As srtRyoriShn()
    End Structure

    ''' <summary>一覧の選択範囲</summary>
    Public Structure srtListSelection
        ''' <summary>
        ''' Start cell, size of the selected block, and the number of rows shown.
        ''' </summary>
        Public row_no As Integer
        Public col_no As Integer
        Public row_cnt As Integer
        Public col_cnt As Integer
        Public disp_row_cnt As Integer
    End Structure

    ''' <summary>ステータス管理（排他）情報。未指定の項目は空文字</summary>
    Public Structure strStatusKanri
        ''' <summary>
        ''' Every key part is a string, numeric codes included, and an empty string marks a part
        ''' that is not specified.
        ''' </summary>
        Public table_nm As String
        Public user_nm As String
        Public sisetu_no As String
        Public kon_gen_no As String
        Public shokusyu_kbn As String
        Public kon_eda As String
        Public kon_day As String
        Public shnGun As String
        Public shnCode As String
        Public shnEda As String
        Public chori_daibunrui As String
        Public chori_syobunrui As String
        Public ryo_no As String
        Public kojin_code As String
    End Structure

    ''' <summary>施設別の給食情報</summary>
    Public Structure srtShsSisetu
        ''' <summary>
        ''' Pairs a facility number with its own list of meal-type entries.
        ''' </summary>
        Public sisetu As Integer
        Public shs_inf As srtShs()
    End Structure

    ''' <summary>
    ''' 画面間キー情報
    ''' 処理概要 : 画面を開くときに subShowForm へ ByRef で渡し、結果を受け取る
    ''' </summary>
    Public Structure srtPrmKey
        '起動情報
        Public asm_name As String
        ''' <summary>
        ''' srtPrmKey is a value type: a new one has zero numbers, Nothing strings and arrays, and
        ''' False flags, and its methods change only the copy they are called on, so a key passed
        ''' ByVal or read from a ReadOnly field loses the changes.
        ''' </summary>
        Public exec_dir As String
        Public data_dir As String
        Public pic_dir As String
        Public excel_dir As String
        Public db_name As String
        Public db_name_pic As String
        Public db_version As String
        Public sqlserver_ip As String
        Public sqlserver_sql_port As String
        Public sqlserver_uid As String
        Public sqlserver_pwd As String
        Public user_nm As String
        Public user_sisetu As Integer
        Public user_kanri_level As Integer
        Public user_kahi_shn As Boolean
        Public user_kahi_ryo As Boolean
        Public user_kahi_uty As Boolean
        ''' <summary>
        ''' A full copy of the system settings travels with every key, since srtSystem is a
        ''' structure.
        ''' </summary>
        Public sys_inf As srtSystem
        Public sys_koduke_base As Integer
        '画面情報
        Public gmn_prt_no As clsEnum.e_gmn_prt_no
        Public data_kind As clsEnum.e_data_kind
        ''' <summary>
        ''' back_color and org_gmn_size can be set through subSetKey, where Color.Empty and
        ''' Size.Empty count as not given.
        ''' </summary>
        Public back_color As Color
        Public org_gmn_size As Size
        Public LoadErrFlg As Boolean
        '献立キー
        Public kon_gen_no As Integer
        ''' <summary>
        ''' sisetu is text here, though user_sisetu and srtShsSisetu.sisetu are Integer.
        ''' </summary>
        Public sisetu As String
        Public kon_day As String
        Public time_div As Integer
        Public shokusyu_kbn As Integer
        Public eda As String
        ''' <summary>
        ''' kon_no is Decimal, unlike the other menu numbers.
        ''' </summary>
        Public kon_no As Decimal
        Public kon_kind As clsEnum.e_kon_kind
        Public kijun_syokusuu As clsEnum.e_kijun_shokusuu
        Public koduke_base As Integer
        Public shs_inf As srtShs()
        Public shs_koduke_inf As srtShsKoduke()
        ''' <summary>
        ''' kon carries a whole menu as an array of dishes, while ryori carries a single dish.
        ''' </summary>
        Public kon As srtRyori()
        Public ryori As srtRyori
        '食品キー
        Public shnGun As Integer
        Public shnCode As Integer
        Public shnEda As String
        Public shnksi_grp As String
        '結果
        Public select_inf As String()
        ''' <summary>
        ''' Filled only by subSetPrmKey, in the order the callee expects.
        ''' </summary>
        Public prm_ary_key As Object()
        ''' <summary>
        ''' Result flags start False in a new key and are read by the caller once the opened screen
        ''' returns.
        ''' </summary>
        Public selected As Boolean
        Public saved As Boolean
        Public changed As Boolean
        Public reload As Boolean

        ''' <summary>
        ''' キー設定
        ''' 処理概要 : Nothing（既定値）を渡した項目は変えずに、渡した項目だけを設定する
        ''' </summary>
        ''' <param name="prm_kon_gen_no">献立原案番号（ユーザー管理では旧パスワード）</param>
        ''' <param name="prm_sisetu">施設番号</param>
        ''' <param name="prm_kon_day">献立日（yyyyMMdd）</param>
        ''' <param name="prm_time_div">時間区分</param>
        ''' <param name="prm_shokusyu_kbn">食種区分</param>
        ''' <param name="prm_eda">献立枝番</param>
        ''' <param name="prm_kon_no">献立番号</param>
        ''' <param name="prm_kon_kind">献立種別</param>
        ''' <param name="prm_gmn_prt_no">画面帳票番号</param>
        ''' <param name="prm_back_color">背景色</param>
        ''' <param name="prm_org_gmn_size">呼出元画面サイズ</param>
        ''' <param name="prm_saved">保存済みフラグ</param>
        ''' <param name="prm_shnksi_grp">食品構成グループ</param>
        ''' <param name="prm_select_inf">選択情報</param>
        Public Sub subSetKey(Optional ByVal prm_kon_gen_no As Object = Nothing, Optional ByVal prm_sisetu As Object = Nothing, _
                             Optional ByVal prm_kon_day As Object = Nothing, Optional ByVal prm_time_div As Object = Nothing, _
                             Optional ByVal prm_shokusyu_kbn As Object = Nothing, Optional ByVal prm_eda As Object = Nothing, _
                             Optional ByVal prm_kon_no As Object = Nothing, Optional ByVal prm_kon_kind As Object = Nothing, _
                             Optional ByVal prm_gmn_prt_no As Object = Nothing, Optional ByVal prm_back_color As Object = Nothing, _
                             Optional ByVal prm_org_gmn_size As Object = Nothing, Optional ByVal prm_saved As Object = Nothing, _
                             Optional ByVal prm_shnksi_grp As Object = Nothing, Optional ByVal prm_select_inf As Object = Nothing)
            ' A key is applied only if set and numeric, so a non-numeric string is dropped
            ' silently; 0 also counts as not set, so after prm_kon_gen_no:=5, a later call with 0
            ' leaves 5 in place.
            If fncIsSet(prm_kon_gen_no) AndAlso IsNumeric(prm_kon_gen_no) Then kon_gen_no = CInt(prm_kon_gen_no)
            ' Strings always count as set, so passing "" clears sisetu, unlike passing 0 to a
            ' numeric key.
            If fncIsSet(prm_sisetu) Then sisetu = CStr(prm_sisetu)
            If fncIsSet(prm_kon_day) Then kon_day = CStr(prm_kon_day)
            ' A numeric string such as "2" converts to 2, but a non-numeric string throws
            ' InvalidCastException, since only kon_gen_no is checked with IsNumeric.
            If fncIsSet(prm_time_div) Then time_div = CInt(prm_time_div)
            If fncIsSet(prm_shokusyu_kbn) Then shokusyu_kbn = CInt(prm_shokusyu_kbn)
            If fncIsSet(prm_eda) Then eda = CStr(prm_eda)
            If fncIsSet(prm_kon_no) Then kon_no = CDec(prm_kon_no)
            If fncIsSet(prm_kon_kind) Then kon_kind = CType(prm_kon_kind, clsEnum.e_kon_kind)
            If fncIsSet(prm_gmn_prt_no) Then gmn_prt_no = CType(prm_gmn_prt_no, clsEnum.e_gmn_prt_no)
            ' Color.Empty is the type's default and is ignored, so it cannot be used to reset the
            ' color; any other color, such as Color.White, is applied.
            If fncIsSet(prm_back_color) Then back_color = CType(prm_back_color, Color)
            If fncIsSet(prm_org_gmn_size) Then org_gmn_size = CType(prm_org_gmn_size, Size)
            ' Unlike the others, saved is tested only against Nothing, because fncIsSet would
            ' treat False as unset; this way False clears the flag.
            If prm_saved IsNot Nothing Then saved = CBool(prm_saved)
            If fncIsSet(prm_shnksi_grp) Then shnksi_grp = CStr(prm_shnksi_grp)
            ' The argument must really be a String array, or CType throws; an empty array is a
            ' reference and still counts as set.
            If fncIsSet(prm_select_inf) Then select_inf = CType(prm_select_inf, String())
        End Sub

        ''' <summary>Nothing または型の既定値（0、空の色やサイズ）でなければ True</summary>
        Private Shared Function fncIsSet(ByVal prm_val As Object) As Boolean
            ' Nothing means the parameter was left at its optional default.
            If prm_val Is Nothing Then Return False
            If TypeOf prm_val Is String Then Return True
            ' A boxed value is compared with a freshly created default of the same type: Integer
            ' 0, False, Decimal 0 or Color.Empty give False, while 1.5D gives True.
            If prm_val.GetType.IsValueType Then Return Not prm_val.Equals(Activator.CreateInstance(prm_val.GetType))
            ' Reference types other than strings, arrays included, count as set whenever they are
            ' not Nothing.
            Return True
        End Function

        ''' <summary>
        ''' パラメータ設定
        ''' 処理概要 : 呼出先へ渡す値を順に prm_ary_key に入れる（Nothing ひとつで全消し）
        ''' </summary>
        Public Sub subSetPrmKey(ByVal ParamArray prm_key() As Object)
            ' VB passes a lone Nothing argument as the array itself, so subSetPrmKey(Nothing)
            ' leaves prm_ary_key as Nothing, while a call with no arguments stores an empty array.
            prm_ary_key = prm_key
        End Sub

        ''' <summary>
        ''' 一覧選択結果クリア
        ''' 処理概要 : 一覧画面の選択結果を消す
        ''' </summary>
        Public Sub subListPrmClr()
            ' Both the data and the flag are cleared so that a later check of selected cannot pick
            ' up an earlier list choice.
            select_inf = Nothing
            selected = False
        End Sub
    End Structure
#End Region

End Class
