' Shared helpers for the forms of a Windows Forms application. They turn window painting off and
' on, load system settings from a SQL Server Compact database into the key structure that forms
' pass to each other, round decimals, and count or cut strings by Shift_JIS bytes. They also find,
' create, open and close form classes by name through reflection. Most methods follow one error
' rule: a clsShard.ThrowException passing through gets the current type and method added to its
' trail and is rethrown, and any other exception is wrapped in a new one, so callers see one
' exception type carrying the call path. The form helpers build paths from prm_key.exec_dir and
' asm_name, so those fields must be set before any of them is called.
Imports System.Data.SqlServerCe
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Partial Public Class clsCommon


    'Sendmessage APIを宣言
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr

    '再描画中止・継続
    Const WM_SETREDRAW As Integer = 11
    ''' <summary>
    ''' wParam values for WM_SETREDRAW: 0 stops the window from repainting and 1 lets it repaint
    ''' again.
    ''' </summary>
    Const Win32False As Integer = 0
    Const Win32True As Integer = 1

    ''' <summary>
    ''' Index 0 holds an empty string, so a lookup by a 1-based kind value lands on the three
    ''' labels.
    ''' </summary>
    Private pri_strKonKind() As String = {"", "基本", "予定", "実績"}
    '再描画
    Public Sub subRedraw(ByRef prm_form As Form, ByVal prm_start As Boolean)
        ' Calls must come in pairs. A True call with no False call after it leaves the form
        ' unpainted, because nothing else re-enables redraw.
        If prm_start = True Then
            'Sendmessage APIを呼び出し、再描画を中止する
            SendMessage(prm_form.Handle, WM_SETREDRAW, Win32False, 0)
        Else
            '再描画を開始する
            SendMessage(prm_form.Handle, WM_SETREDRAW, Win32True, 0)
            ' Turning redraw back on does not repaint by itself. Invalidate marks the whole form
            ' dirty and Refresh paints it at once, so changes made while redraw was off become
            ' visible.
            prm_form.Invalidate()
            prm_form.Refresh()
        End If
    End Sub


    '	機能：システム系マスタの情報を取得する
    '	返り値：エラーの場合は""を返す。
    '	更新履歴：　2004/11/9　作成

    '''<summary>
    '''システム情報の取得
    '''</summary>
    '''<param name="prm_key">キー情報</param>
    Public Sub subSetSystemInf(ByRef prm_key As clsShard.srtPrmKey)
        Try

            ' The same clsDbMain instance is used for all three reads below.
            Dim dbMain As New ComCalLib.clsDbMain
            Dim strConStr As String
            Dim tbl As DataTable
            Dim key As New clsShard.srtPrmKey
            ' data_dir is joined with no separator, so it must end in a backslash. For example,
            ' data_dir "D:\data\" and db_name "menu.sdf" give "D:\data\menu.sdf". Stripping ".sdf"
            ' and then adding it back means db_name works with or without the extension. For the
            ' sisetsu product the file name is always CAL8HOME.sdf, whatever db_name holds.
            Dim strDBPath = prm_key.data_dir & If(clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu, "CAL8HOME", prm_key.db_name.Replace(".sdf", "")) & ".sdf"

            ' The connection string is built explicitly for the Compact file chosen above. A
            ' fresh, empty key is passed, not prm_key.
            strConStr = dbMain.fncGetConStr(clsEnum.e_db_kind.sqlcpt, strDBPath, clsShard.pub_PkgInfo.pkg_db_password, clsEnum.e_con_kind.local_compact, key, True)

            'システム系を取得する
            tbl = dbMain.fncGetTblData(clsEnum.e_data_kind.m_system, "", "", "", "", strConStr, clsEnum.e_db_kind.sqlcpt)

            Using tbl
                ' Rows(0) assumes the system table has at least one row. An empty table throws
                ' here, and the exception is rethrown wrapped by the catch below.
                prm_key.sys_inf.serial_no = tbl.Rows(0)("シリアルNO")
            End Using

            ' This second read passes no connection string and db kind none. The remaining
            ' settings therefore come from whatever source fncGetTblData uses in that case, which
            ' is not necessarily the file opened above.
            tbl = dbMain.fncGetTblData(clsEnum.e_data_kind.m_system, "", "", "", "", "", clsEnum.e_db_kind.none)
            Using tbl
                'データを保存する
                prm_key.sys_inf.eiyoushi = tbl.Rows(0)("栄養士名")
                prm_key.sys_inf.id = tbl.Rows(0)("IDNO")
                prm_key.sys_inf.shoyusha = tbl.Rows(0)("所有者名")
                prm_key.sys_inf.shozoku = tbl.Rows(0)("所属名")
                prm_key.sys_inf.todofuken = tbl.Rows(0)("都道府県コード")
                prm_key.sys_inf.shozaichi = tbl.Rows(0)("所在地")

                'ver2.2.1.8 消費税に対しての仕組みを変更 2014.07.01
                prm_key.sys_inf.tax = tbl.Rows(0)("消費税率") '消費税率

                ' ReDim makes three slots, 0 to 2. Slot 0 is left as Nothing so that a rate number
                ' of 1 or 2 can index the array directly.
                ReDim prm_key.sys_inf.tax_rate(2)
                prm_key.sys_inf.tax_rate(0) = Nothing
                prm_key.sys_inf.tax_rate(1) = tbl.Rows(0)("消費税率")
                ' 消費税率2, 軽減税率 and 軽減税率2 are optional columns. When one is missing, tax_rate(2)
                ' keeps its default value and each flag is set to False, so older tables still
                ' load.
                If tbl.Rows(0).Table.Columns.Contains("消費税率2") Then
                    prm_key.sys_inf.tax_rate(2) = tbl.Rows(0)("消費税率2")
                End If
                If tbl.Rows(0).Table.Columns.Contains("軽減税率") Then
                    prm_key.sys_inf.keigen_tax = tbl.Rows(0)("軽減税率")
                Else
                    prm_key.sys_inf.keigen_tax = False
                End If
                If tbl.Rows(0).Table.Columns.Contains("軽減税率2") Then
                    prm_key.sys_inf.keigen_tax2 = tbl.Rows(0)("軽減税率2")
                Else
                    prm_key.sys_inf.keigen_tax2 = False
                End If
                'ver2.2.1.8 2014.07.01

                prm_key.sys_inf.netu = tbl.Rows(0)("熱損耗有無")
                prm_key.sys_inf.marume = tbl.Rows(0)("金額まるめ")
                prm_key.sys_inf.marume_keta = tbl.Rows(0)("金額まるめ桁")
                prm_key.sys_inf.milk_flg = tbl.Rows(0)("牛乳有無")
                prm_key.sys_inf.gazou = tbl.Rows(0)("画像表示")
                prm_key.sys_inf.max_ryo_cnt = tbl.Rows(0)("最大料理数")
                prm_key.sys_inf.max_kon_mei_cnt = tbl.Rows(0)("最大献立明細数")
                prm_key.sys_inf.paper_size = tbl.Rows(0)("用紙サイズ")
                prm_key.sys_inf.paper_ritsu = tbl.Rows(0)("用紙縮小率")
                prm_key.sys_inf.printer_name = tbl.Rows(0)("プリンター名")
                prm_key.sys_inf.milk_ryo_no = tbl.Rows(0)("牛乳料理番号") 'Ver2.0.0.3
                prm_key.sys_inf.gen_grp_flg = tbl.Rows(0)("原案グループ有無") 'ver.2.2.8.1 2014.11.04

                '2009/04/17　当面アレルギー表示は給食無効にする
                If clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.sisetsu Then
                    ' Only the sisetsu product reads this flag from the table. Every other product
                    ' gets True no matter what the column holds.
                    prm_key.sys_inf.arl_mark = tbl.Rows(0)("アレルギー表示") 'アレルギー表示
                Else
                    prm_key.sys_inf.arl_mark = True
                End If
            End Using

            tbl = dbMain.fncGetTblData(clsEnum.e_data_kind.m_koduke_base, "", "", "", "", "", clsEnum.e_db_kind.none)
            Using tbl
                ' A missing base-number row is not an error. sys_koduke_base becomes 0 instead.
                If tbl.Rows.Count > 0 Then
                    prm_key.sys_koduke_base = tbl.Rows(0)("個付番号") '個付基本番号 Ver2.0.0.3
                Else
                    prm_key.sys_koduke_base = 0
                End If
            End Using

        Catch ex As clsShard.ThrowException
            ' The current class and method are appended to the exception's trail before it is
            ' rethrown. Rethrowing with Throw keeps the original stack.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other exception is wrapped with its message and the current class and method, so
            ' callers only need to catch clsShard.ThrowException.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    '	機能：メニューとツールの設定
    '	返り値：なし
    '	更新履歴：　2004/11/09　作成
    Public Sub subSetMenuToolSet(ByRef prm_ucpToolStrip As tlsToolStrip, ByRef prm_ucpMenuStrip As mnsMenuStrip, ByVal prm_dicToolKind As Dictionary(Of String, clsEnum.e_tool_menu_kind), ByVal intMenuId As Integer, ByVal prm_ParMenuId As clsEnum.e_menu_kbn, Optional ByVal strMenuNm As String = "", Optional ByVal blnSetToolBtn As Boolean = True, Optional ByVal blnSetMenu As Boolean = True)
        Try

            'ツールバーボタン追加
            If blnSetToolBtn = True Then
                ' The tool kind is looked up by menu id. When no key matches, the lookup returns
                ' Nothing and CInt turns that into 0.
                prm_ucpToolStrip.subAddMenu(intMenuId, CInt(fncGetDicKeyToValue(intMenuId, prm_dicToolKind)))
            End If

            'メニューの設定
            If blnSetMenu = True Then
                ' The menu entry is added under prm_ParMenuId, independently of the toolbar flag.
                prm_ucpMenuStrip.subAddMenu(intMenuId, strMenuNm, prm_ParMenuId)
            End If


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Sub

    '	機能：ディクショナリから指定のキーを探し、値を返す
    '	返り値：値
    '	更新履歴：　2004/11/09　作成
    '''<summary>
    '''指定のキーを探し、値を返す
    '''</summary>
    '''<param name="prm_intSerchkey">検索を行うキー</param>
    '''<param name="prm_dicToolKind">ディクショナリー</param>
    '''<returns>値</returns>
    Public Function fncGetDicKeyToValue(ByVal prm_intSerchkey As Integer, ByVal prm_dicToolKind As Dictionary(Of String, clsEnum.e_tool_menu_kind))
        Try

            Dim objValue As Object = Nothing
            For Each kvp As KeyValuePair(Of String, clsEnum.e_tool_menu_kind) In prm_dicToolKind
                ' Each string key is converted with CDbl for comparison, so "1" and "1.0" both
                ' match 1. A non-numeric key throws, and the exception is wrapped below.
                If prm_intSerchkey = CDbl(kvp.Key) Then
                    objValue = kvp.Value
                    ' The first matching key wins. Later duplicates are never reached.
                    Exit For
                End If
            Next

            ' Returns Nothing when no key matches. Because the function has no declared type,
            ' callers receive Object.
            Return objValue

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function


    '	機能：端数処理を行う
    '	返り値：処理が終了したら、計算結果の数字を返す。
    '	更新履歴：　2007/8/8　作成
    Public Function fncHasuShori(ByVal prm_HasuMode As clsEnum.e_hasu_mode, ByVal prm_decInput As Decimal, Optional ByVal prm_intYuketa As Integer = 0) As Decimal

        Dim dblRate As Decimal
        Dim decJyo As Decimal
        Dim decShoyu As Decimal

        ' 10 ^ n is computed as a Double and converted to Decimal. It scales the value so that
        ' rounding happens at the nth decimal place. For example, n = 2 gives 100, and n = -1
        ' gives 0.1, which rounds to tens.
        dblRate = 10 ^ prm_intYuketa
        ' A mode value not listed below falls through with decShoyu unset, so the function returns
        ' 0.
        Select Case prm_HasuMode
            Case clsEnum.e_hasu_mode.kiri_age ' 切り上げの場合
                ' Rounds away from zero. For example, 1.21 with n = 1 becomes 12.1, ceiling 13,
                ' result 1.3, and -1.21 becomes floor(-12.1) = -13, result -1.3. Zero takes the
                ' Else branch and stays 0.
                If prm_decInput > 0 Then
                    decJyo = Math.Ceiling(prm_decInput * dblRate)
                    decShoyu = decJyo / dblRate
                Else
                    decJyo = Math.Floor(prm_decInput * dblRate)
                    decShoyu = decJyo / dblRate
                End If
            Case clsEnum.e_hasu_mode.suteru ' 捨てる(小数点以下を消す)の場合
                ' Truncates toward zero. Floor is used for positive values and Ceiling for
                ' negative ones, so 1.29 and -1.29 with n = 1 give 1.2 and -1.2.
                If prm_decInput > 0 Then
                    decJyo = Math.Floor(prm_decInput * dblRate)
                    decShoyu = decJyo / dblRate
                Else
                    decJyo = Math.Ceiling(prm_decInput * dblRate)
                    decShoyu = decJyo / dblRate
                End If
            Case clsEnum.e_hasu_mode.shoyu_ten_1 ' 小数点第1桁を四捨五入
                If prm_decInput > 0 Then
                    ' Rounds half away from zero. For example, 12.345 with n = 2 becomes 1234.5 +
                    ' 0.5 = 1235, result 12.35.
                    decShoyu = Math.Floor(prm_decInput * dblRate + 0.5) / dblRate
                Else
                    ' The negative side mirrors the positive one: -12.345 becomes -1234.5 - 0.5 =
                    ' -1235, ceiling -1235, result -12.35.
                    decShoyu = Math.Ceiling(prm_decInput * dblRate - 0.5) / dblRate
                End If
            Case clsEnum.e_hasu_mode.nashi ' 端数処理なし
                Return prm_decInput
        End Select
        Return decShoyu
    End Function

    '	更新履歴：　2004/11/18   作成
    Public Function fncGetLenB(ByVal stTarget As String) As Integer
        Try
            ' Counts bytes as Shift_JIS encodes them: 1 byte for ASCII and half-width kana, 2
            ' bytes for full-width characters. For example, "AあB" counts as 4.
            Dim sjisEnc As Encoding = Encoding.GetEncoding("Shift_JIS")

            Return sjisEnc.GetByteCount(stTarget)


        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function

    '	機能：区切り文字で指定された項目を取得する
    '	返り値：正常終了の場合取得する文字列を返す。
    '	更新履歴：　2004/11/18   作成

    '''<summary>
    ''' 区切り文字で指定された項目を取得する
    '''</summary>
    '''<param name="prm_strText">対象の文字列</param>
    '''<param name="prm_strSep">区切り文字</param>
    '''<param name="prm_intIdx">取得したい項目の配列インデックス</param>
    '''<remarks>
    '''(例)32,32:32,32:32,32の場合に3つ目の32,32を抜き出す。
    '''fncGetSepText("32,32:32,32:32,32", ":", 2)
    '''</remarks>
    Public Function fncGetSepText(ByVal prm_strText As String, ByVal prm_strSep As String, ByVal prm_intIdx As Integer) As String

        ' This function has no Try block, so exceptions reach the caller unwrapped.
        Dim retText() As String
        retText = prm_strText.Split(prm_strSep)

        ' An index past the last field throws IndexOutOfRangeException. With the text
        ' "32,32:32,32:32,32" and separator ":", indexes 0 to 2 are valid.
        Return retText(prm_intIdx)
    End Function

    '2013/10/15 StringBuilder→StringBuilder.Remove処理が遅いため
    '	機能：Shift_JISのバイト数制限をのカットを行う
    '	返り値：正常終了の場合対象の文字列
    Public Function fncStrCut(ByVal prm_str As String, ByVal prm_byte_len As Integer) As String

        ' This function has no Try block, so exceptions reach the caller unwrapped.
        Dim sjisEnc As Encoding = Encoding.GetEncoding("Shift_JIS")
        Dim str_src As String = prm_str
        Dim str_len As Integer
        Dim bytedata() As Byte
        Dim retStr As String = ""

        'バイト数を求める
        str_len = sjisEnc.GetByteCount(str_src)

        ' A limit below 1 or an empty string returns the input unchanged, with no cut.
        If prm_byte_len < 1 Or prm_str.Length < 1 Then
            fncStrCut = prm_str
            Exit Function
        End If

        'バイト数に達していない場合はそのまま返す
        If str_len <= prm_byte_len Then
            retStr = str_src
            fncStrCut = retStr
            Exit Function
        End If

        ' The whole string is encoded once, and the first prm_byte_len bytes are decoded back.
        ' This avoids cutting one character at a time.
        bytedata = sjisEnc.GetBytes(str_src)

        ' The byte limit can fall between the two bytes of a full-width character, and the decoded
        ' tail then does not match the original character.
        retStr = sjisEnc.GetString(bytedata, 0, prm_byte_len)

        '文字列の最後をチェック

        If retStr.EndsWith(Chr(0)) Or retStr.EndsWith("・") Then
            ' When the decoded text ends in Chr(0) or "・", it is treated as a split character and
            ' one byte fewer is decoded. The result may therefore be prm_byte_len - 1 bytes long.
            retStr = sjisEnc.GetString(bytedata, 0, prm_byte_len - 1)
        Else
            retStr = retStr
        End If

        fncStrCut = retStr


    End Function


    '	機能：送信元のコントロールの名前を取得する
    '	返り値：コントロールの名前
    '	更新履歴：　2004/12/02　作成
    '''<summary>
    ''' 送信元のコントロールの名前を取得する
    '''</summary>
    '''<remarks>
    ''' SENDNERがボタン以外の場合は同様な処理を追加してください
    '''</remarks>
    Public Function fncGetSenderName(ByVal sender As Object, ByVal prmType As clsEnum.e_type) As String
        ' Returns "" when sender is Nothing or prmType is a kind not handled below.
        Try

            Dim uty As Object = Nothing
            Dim strName As String = ""

            If Not IsNothing(sender) Then
                Select Case prmType
                    Case clsEnum.e_type.button
                        ' DirectCast throws when sender is not the type named by prmType. The
                        ' exception is wrapped by the catch below and is not turned into an empty
                        ' result.
                        uty = DirectCast(sender, Button)
                    Case clsEnum.e_type.radiobutton
                        uty = DirectCast(sender, RadioButton)
                    Case clsEnum.e_type.pictrurebox
                        uty = DirectCast(sender, PictureBox)
                End Select
                ' Name is read late-bound through the Object variable.
                If Not IsNothing(uty) Then strName = uty.Name
            End If

            Return strName
        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
    End Function

    '	機能：新しいフォームを開く、場合によっては、モーダレス画面だがモーダル起動にする
    '	返り値：なし
    '	更新履歴：　2004/11/9　作成
    ''' <summary>
    ''' 新しいフォームを開く、場合によっては、モーダレス画面だがモーダル起動にする
    ''' </summary>
    ''' <param name="prm_frmMoto">現在のフォーム</param>
    ''' <param name="prm_strSakiClassNm">開くフォームのオブジェクト名</param>
    ''' <param name="prm_key">キー情報</param>
    ''' <param name="prm_blnHide">TRUE=>現在のフォームを隠す（既定値）　FALSE=>現在のフォームを隠さない</param>
    ''' <param name="prm_blnModal">モーダル起動にするかどうか</param>
    ''' <param name="prm_blnHideReShow">モーダレス画面だがモーダル起動時、自動再表示するかどうか</param>
    ''' <param name="prm_blnChangeClsNm">クラス名称を変更するか否か</param>
    ''' <history>
    ''' Ver1.4.2.2使用メモリー削減 2014.09.11 特殊インスタンス作成処理追加
    ''' </history>
    Public Sub subShowNextForm(ByVal prm_frmMoto As Form, ByVal prm_strSakiClassNm As String, ByRef prm_key As clsShard.srtPrmKey, Optional ByVal prm_blnHide As Boolean = True, Optional ByVal prm_blnModal As Boolean = True, Optional ByVal prm_blnHideReShow As Boolean = True, Optional ByVal prm_blnChangeClsNm As Boolean = True)

        Try

            ' The class is first looked up in the executable named by exec_dir and asm_name, under
            ' the namespace asm_name.
            Dim typSakiAss As System.Reflection.Assembly _
                 = System.Reflection.Assembly.LoadFile(prm_key.exec_dir & prm_key.asm_name & ".exe")
            Dim sakiInstance As System.Type
            Dim objInstance As Object
            'Ver1.4.2.2使用メモリー削減 2014.09.11 特殊は共通アセンブリに移動
            sakiInstance = typSakiAss.GetType(prm_key.asm_name & "." & prm_strSakiClassNm)

            ' When the executable has no such class, the shared library in the same folder is
            ' searched under the ComCalLib namespace.
            If IsNothing(sakiInstance) Then
                typSakiAss = System.Reflection.Assembly.LoadFile(prm_key.exec_dir & "CalmakeDLL.dll")
                Dim strClsName As String = "ComCalLib."
                If prm_blnChangeClsNm = True Then
                    ' Every "frm" in the name becomes "frmBase", so "frmKondate" is looked up as
                    ' "ComCalLib.frmBaseKondate".
                    strClsName = strClsName & prm_strSakiClassNm.Replace("frm", "frmBase")
                Else
                    strClsName = strClsName & prm_strSakiClassNm
                End If
                sakiInstance = typSakiAss.GetType(strClsName)
            End If

            ' A class found in neither place leaves sakiInstance as Nothing, so this call throws
            ' and the error is wrapped below. The class must have a public parameterless
            ' constructor.
            objInstance = sakiInstance.InvokeMember(Nothing, _
                System.Reflection.BindingFlags.CreateInstance, _
                Nothing, Nothing, Nothing)

            If prm_blnModal = True Then
                Dim sizCurrentSize As Size

                sizCurrentSize = New System.Drawing.Size(prm_frmMoto.Width, prm_frmMoto.Height)
                ' Only the eleventh argument carries a value: the calling form's current width and
                ' height, passed through prm_key to the new form.
                prm_key.subSetKey(Nothing,
                                  Nothing,
                                  Nothing,
                                  Nothing,
                                  Nothing,
                                  Nothing,
                                  Nothing,
                                  Nothing,
                                  Nothing,
                                  Nothing,
                                  sizCurrentSize,
                                  False)
                ' subShowForm is called late-bound, so a type without a matching method fails only
                ' at run time. In the modal path, True is passed along with prm_blnHide.
                objInstance.subShowForm(prm_frmMoto, prm_key, True, prm_blnHide)

                ' The instance is disposed as soon as subShowForm returns, so nothing in the modal
                ' path may use it afterwards.
                objInstance.Dispose()
                ' The caller is shown again only when it was hidden and automatic re-show was
                ' requested. Otherwise showing it is left to the caller.
                If prm_blnHide = True And prm_blnHideReShow = True Then
                    prm_frmMoto.Show()
                End If
            Else
                ' In the modeless path the new form is neither disposed nor tracked here, and the
                ' caller is never hidden.
                objInstance.subShowForm(prm_frmMoto, prm_key, False, False)
            End If

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    '	機能：フォームクローズ
    '	返り値：なし
    '	更新履歴：　2004/11/09　作成
    Public Sub subCloseForm(ByVal strSakiClassNm As String, ByRef prm_key As clsShard.srtPrmKey)
        Try
            Dim typSakiAss As System.Reflection.Assembly _
                 = System.Reflection.Assembly.LoadFile(prm_key.exec_dir & prm_key.asm_name & ".exe")
            ' Only the main executable is searched. The shared library that subShowNextForm falls
            ' back to is not checked, so forms created from it cannot be found by this method.
            Dim sakiInstance As System.Type = typSakiAss.GetType(prm_key.asm_name & "." & strSakiClassNm)
            Dim objInstance As Object = Nothing
            For Each frmOpen As Form In Application.OpenForms
                ' Types are compared by FullName strings, not Type objects, so the match still
                ' holds when LoadFile returns a different Assembly instance than the one the open
                ' forms came from.
                If frmOpen.GetType().FullName = sakiInstance.FullName Then
                    objInstance = frmOpen
                    ' Only the first open form of that class is closed. Other instances stay open.
                    Exit For
                End If
            Next


            If Not IsNothing(objInstance) Then
                objInstance.Close()
                objInstance.Dispose()
            End If

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub


    '	機能：指定された名前のタイプを返す
    '	返り値：タイプ名
    '	更新履歴：　2004/11/10　作成

    Public Function fncGetType(ByVal srtPrmKey As clsShard.srtPrmKey, ByVal strClsName As String) As System.Type
        Try

            Dim typSakiAss As System.Reflection.Assembly _
                 = System.Reflection.Assembly.LoadFile(srtPrmKey.exec_dir & srtPrmKey.asm_name & ".exe")
            ' Returns Nothing when the executable has no class with this name. The shared library
            ' is not searched.
            Dim sakiInstance As System.Type = typSakiAss.GetType(srtPrmKey.asm_name & "." & strClsName)

            Return sakiInstance


        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Function

    '	機能：指定された名前のフォームを返す
    '	返り値：フォーム名
    '	更新履歴：　2004/11/10　作成
    Public Function fncGetForm(ByVal srtPrmKey As clsShard.srtPrmKey, ByVal strClsName As String) As Form
        Try

            Dim typSakiAss As System.Reflection.Assembly _
                 = System.Reflection.Assembly.LoadFile(srtPrmKey.exec_dir & srtPrmKey.asm_name & ".exe")
            Dim sakiInstance As System.Type = typSakiAss.GetType(srtPrmKey.asm_name & "." & strClsName)
            ' Each call creates a new, unshown instance. It never returns a form that is already
            ' open.
            Dim objInstance As Object = sakiInstance.InvokeMember(Nothing, _
                System.Reflection.BindingFlags.CreateInstance, _
                Nothing, Nothing, Nothing)

            ' The Object is converted to Form on return. A class that is not a Form makes this
            ' conversion throw, and the error is wrapped below.
            Return objInstance

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Function


    '	機能：フォルダブラウザ表示
    '	返り値：あり
    '	機能説明：指定した初期パスの指定したフォルダを表示する
    '	更新履歴：　2004/11/17  作成
    Public Function fncSetFolderPath(ByVal Owner As IWin32Window, Optional ByVal strDefPath As String = "C:\", Optional ByVal strTitleMsg As String = "フォルダを指定してください。", Optional ByVal blnNewFolder As Boolean = True) As String
        Try

            Dim folderDialog As FolderBrowserDialog = New FolderBrowserDialog()
            Dim dlgRes As DialogResult
            Dim strReturnPath As String = ""

            'ダイアログの説明を設定
            folderDialog.Description = strTitleMsg

            'ルートフォルダの設定
            folderDialog.RootFolder = System.Environment.SpecialFolder.Desktop

            '初期フォルダの設定
            folderDialog.SelectedPath = strDefPath

            '新しいフォルダボタンを表示するか
            folderDialog.ShowNewFolderButton = blnNewFolder

            'フォルダを選択するダイアログの表示

            dlgRes = folderDialog.ShowDialog(Owner)
            ' Cancel or closing the dialog leaves the result as "", so callers treat an empty
            ' string as no selection.
            If dlgRes = Windows.Forms.DialogResult.OK Then
                'OkButtonがクリックされたとき、選択されたフォルダを表示する
                strReturnPath = folderDialog.SelectedPath
            End If

            Return strReturnPath

        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Function


    '	機能：ボタンにアイコンを設定する
    '	更新履歴：　2004/11/17  作成
    ''' <summary>
    ''' ボタンにアイコンを設定する
    ''' </summary>
    ''' <param name="prm_btn">対象のボタン</param>
    ''' <param name="prm_resorce">ロードするリソース</param>
    ''' <param name="prm_margin">アイコンとテキストの間の空白</param>
    Public Sub subSetIconBtn(ByRef prm_btn As Button, ByVal prm_resorce As Icon, Optional ByVal prm_margin As Integer = 3)
        Try
            Dim intSize As Integer

            ' The icon is scaled to a square 10 pixels shorter than the button. For example, a
            ' height of 30 gives 20 by 20. A button 10 pixels tall or less makes the Bitmap
            ' constructor throw.
            intSize = prm_btn.Height - 10
            prm_btn.Image = New Bitmap(prm_resorce.ToBitmap(), intSize, intSize)
            ' Spaces are added in front of the text on every call, so calling this twice on one
            ' button widens the gap twice.
            prm_btn.Text = Space(prm_margin) & prm_btn.Text
        Catch ex As clsShard.ThrowException

            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw

        Catch ex As Exception

            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

        End Try
    End Sub

    'ADD START 2020.05.14
    '	機能：基準学年の取得
    '	返り値：基準学年
    '	更新履歴：　2020.05.14 新規作成
    '''<summary>
    '''基準学年の取得
    '''</summary>
    '''<param name="prm_intSchool">施設番号</param>
    '''<returns>基準学年(0:未登録)</returns>
    Public Function fncGetKijunGakunen(ByVal prm_intSchool As Integer) As Integer

        Dim intRtn As Integer = 0

        Try

            Dim dbMain As New clsDbMain
            Dim strConStr As String = ""
            Dim wkWhere As String
            Dim tbl As DataTable

            ' prm_intSchool is an Integer, so formatting it straight into the condition yields a
            ' bare number with no quoting.
            wkWhere = "S.施設番号 = {0} "
            wkWhere = String.Format(wkWhere, prm_intSchool)
            tbl = dbMain.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, "", wkWhere)

            Using tbl
                '---------------------------
                'データを保存する
                '---------------------------
                If tbl.Rows.Count > 0 Then

                    ' Only the first matching row is read. When no row matches, intRtn keeps 0,
                    ' which means the value is not registered.
                    intRtn = tbl.Rows(0).Item("基準学年")

                End If
            End Using

            Return intRtn

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)

            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try

    End Function
    'ADD E N D 2020.05.14

End Class
