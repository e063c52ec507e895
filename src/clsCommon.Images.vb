Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class clsCommon

    ''' <summary>
    ''' 個人情報変更履歴一時テーブル作成/更新
    ''' </summary>
    Public Sub subMakeWkSkjKojinRireki(prm_strWhere As String)

        Dim db As New ComCalLib.clsDbMain
        ' Starts at -1 so that each increment followed by ReDim Preserve yields the next free
        ' index: 0 for the CREATE, 1 for the key and 2 for the INSERT.
        Dim max_cnt As Integer = -1
        Dim tbl_name As String
        Dim subQuery As String
        ' A bound of -1 declares an empty array. It grows by one slot per statement, and the
        ' statements run in array order.
        Dim sqlStr(-1) As String
        Dim arrWhere() As String
        Dim sqlStr_0 As String = ""

        ' The filter arrives as tab-separated parts. Part 1 is a row condition, part 2 is the
        ' lower bound for 変更日 and part 3 is the upper bound; part 0 is not read. Fewer than four
        ' parts makes the indexing near the end throw IndexOutOfRangeException.
        arrWhere = prm_strWhere.Split(vbTab)

        ' The pub_strWkPlace prefix goes into the name here, so the drop, CREATE, key and INSERT
        ' all address the same prefixed table.
        tbl_name = clsShard.pub_strWkPlace + "W_食事計画個人履歴"
        subQuery = "(SELECT 個人処理区分 FROM M_個人処理区分 WHERE 処理種別 IN ({0},{1}))"
        ' The subquery yields the 個人処理区分 codes whose 処理種別 is the kihon or syokuji value. Only the
        ' out-of-range half of the INSERT is limited by it.
        subQuery = String.Format(subQuery, CInt(clsEnum.e_syori_syubetu.kihon), CInt(clsEnum.e_syori_syubetu.syokuji))

        '========================================================================================================================
        '削除
        Call Me.subDropWkTable(tbl_name, "", clsEnum.e_db_kind.local)

        '========================================================================================================================
        '作成
        max_cnt = max_cnt + 1
        ReDim Preserve sqlStr(max_cnt)
        ' The INSERT uses SELECT * with no column list, so every column of T_個人履歴 must line up
        ' with these columns in order, with 範囲外 added last.
        sqlStr(max_cnt) = "CREATE TABLE [{0}]( " + Environment.NewLine
        sqlStr(max_cnt) += "  [施設番号] [smallint] NOT NULL," & Environment.NewLine          '　施設番号
        sqlStr(max_cnt) += "  [個人コード] [smallint] NOT NULL," & Environment.NewLine          '　個人コード
        sqlStr(max_cnt) += "  [変更日] [nvarchar](8) NOT NULL," & Environment.NewLine          '　変更日
        sqlStr(max_cnt) += "  [時間区分] [smallint] NOT NULL," & Environment.NewLine          '　時間区分
        sqlStr(max_cnt) += "  [個人処理区分] [smallint] NOT NULL," & Environment.NewLine          '　処理区分
        sqlStr(max_cnt) += "  [棟番号] [smallint] NOT NULL," & Environment.NewLine          '　棟番号
        sqlStr(max_cnt) += "  [部屋番号] [smallint] NOT NULL," & Environment.NewLine          '　部屋番号
        sqlStr(max_cnt) += "  [入所者区分] [smallint] NOT NULL," & Environment.NewLine          '　入所者区分
        sqlStr(max_cnt) += "  [身体活動レベル] [smallint] NOT NULL," & Environment.NewLine          '　身体活動レベル
        sqlStr(max_cnt) += "  [疾病番号] [smallint] NOT NULL," & Environment.NewLine          '　疾病番号
        sqlStr(max_cnt) += "  [食種区分] [smallint] NOT NULL," & Environment.NewLine          '　食種区分
        sqlStr(max_cnt) += "  [調理形状番号] [smallint] NOT NULL," & Environment.NewLine          '　形状番号
        sqlStr(max_cnt) += "  [献立枝番] [smallint] NOT NULL," & Environment.NewLine          '　献立枝番
        sqlStr(max_cnt) += "  [給食曜日] [nvarchar](7) NOT NULL," & Environment.NewLine          '　提供曜日
        sqlStr(max_cnt) += "  [給食時間] [nvarchar](7) NOT NULL," & Environment.NewLine          '　提供時間
        sqlStr(max_cnt) += "  [調理形態大分類朝] [smallint] NOT NULL," & Environment.NewLine          '　調理形態大分類
        sqlStr(max_cnt) += "  [調理形態小分類朝] [smallint] NOT NULL," & Environment.NewLine          '　調理形態小分類
        sqlStr(max_cnt) += "  [料理番号朝] [smallint] NOT NULL," & Environment.NewLine          '　料理番号
        sqlStr(max_cnt) += "  [特記事項朝] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項
        sqlStr(max_cnt) += "  [調理形態大分類昼] [smallint] NOT NULL," & Environment.NewLine          '　調理形態大分類昼
        sqlStr(max_cnt) += "  [調理形態小分類昼] [smallint] NOT NULL," & Environment.NewLine          '　調理形態小分類昼
        sqlStr(max_cnt) += "  [料理番号昼] [smallint] NOT NULL," & Environment.NewLine          '　料理番号昼
        sqlStr(max_cnt) += "  [特記事項昼] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項昼
        sqlStr(max_cnt) += "  [調理形態大分類夕] [smallint] NOT NULL," & Environment.NewLine          '　調理形態大分類夕
        sqlStr(max_cnt) += "  [調理形態小分類夕] [smallint] NOT NULL," & Environment.NewLine          '　調理形態小分類夕
        sqlStr(max_cnt) += "  [料理番号夕] [smallint] NOT NULL," & Environment.NewLine          '　料理番号夕
        sqlStr(max_cnt) += "  [特記事項夕] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項夕
        sqlStr(max_cnt) += "  [特記事項1] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項1
        sqlStr(max_cnt) += "  [特記事項2] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項2
        sqlStr(max_cnt) += "  [特記事項3] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項3
        sqlStr(max_cnt) += "  [特記事項4] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項4
        sqlStr(max_cnt) += "  [特記事項5] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項5
        sqlStr(max_cnt) += "  [特記事項6] [nvarchar](36) NOT NULL," & Environment.NewLine          '　特記事項6
        sqlStr(max_cnt) += "  [アレルギー項目コード1] [smallint] NOT NULL," & Environment.NewLine          '　アレルギー項目コード1
        sqlStr(max_cnt) += "  [アレルギー項目コード2] [smallint] NOT NULL," & Environment.NewLine          '　アレルギー項目コード2
        sqlStr(max_cnt) += "  [アレルギー項目コード3] [smallint] NOT NULL," & Environment.NewLine          '　アレルギー項目コード3
        sqlStr(max_cnt) += "  [アレルギー項目コード4] [smallint] NOT NULL," & Environment.NewLine          '　アレルギー項目コード4
        sqlStr(max_cnt) += "  [アレルギー項目コード5] [smallint] NOT NULL," & Environment.NewLine          '　アレルギー項目コード5
        sqlStr(max_cnt) += "  [アレルギー項目コード6] [smallint] NOT NULL," & Environment.NewLine          '　アレルギー項目コード6
        sqlStr(max_cnt) += "  [更新ユーザー名] [nvarchar](30) NOT NULL," & Environment.NewLine          '　更新ユーザー名
        sqlStr(max_cnt) += "  [更新日付] [nvarchar](14) NOT NULL," & Environment.NewLine        '　更新日付
        ' 範囲外 is 0 for rows dated inside the requested range and 1 for the rows that were in force
        ' just before it.
        sqlStr(max_cnt) += "  [範囲外] [smallint] NOT NULL" & Environment.NewLine        '　範囲外
        sqlStr(max_cnt) += ") "
        sqlStr(max_cnt) = String.Format(sqlStr(max_cnt), tbl_name)

        max_cnt += 1
        ReDim Preserve sqlStr(max_cnt)
        ' The two halves of the INSERT cannot collide on this key. One takes 変更日 from the lower
        ' bound onward and the other takes only days before it.
        sqlStr(max_cnt) = "ALTER TABLE [{0}] ADD CONSTRAINT [PK_{0}] PRIMARY KEY(施設番号, 個人コード, 変更日, 時間区分, 個人処理区分)"
        sqlStr(max_cnt) = String.Format(sqlStr(max_cnt), tbl_name)

        '========================================================================================================================
        '登録
        sqlStr_0 = "INSERT INTO [{0}] " + Environment.NewLine
        sqlStr_0 &= " SELECT * FROM " + Environment.NewLine
        sqlStr_0 &= "(" + Environment.NewLine
        '範囲内のデータを取得
        sqlStr_0 &= "SELECT A.*, 0 [範囲外] FROM T_個人履歴 A " + Environment.NewLine
        ' The bounds are quoted, so this is a text comparison. It orders correctly only while the
        ' bounds and 変更日 share one fixed-width digit form. BETWEEN includes both ends.
        sqlStr_0 &= "WHERE {1} AND 変更日 BETWEEN '{2}' AND '{3}'" + Environment.NewLine
        sqlStr_0 &= "UNION ALL " + Environment.NewLine
        '範囲外のデータを取得
        sqlStr_0 &= "SELECT B.*, 1 [範囲外] FROM T_個人履歴 B " + Environment.NewLine
        ' For each facility and person, this finds the latest history point before the lower
        ' bound, so the state in force when the range opens is also copied.
        sqlStr_0 &= "INNER JOIN ( " + Environment.NewLine
        sqlStr_0 &= vbTab & "    SELECT 施設番号, 個人コード, SUBSTRING(変更日時,1,8) [変更日], SUBSTRING(変更日時,9,1) [時間区分] " + Environment.NewLine
        sqlStr_0 &= vbTab & "    FROM ( " + Environment.NewLine
        ' Day and time are joined into one string so that MAX picks the latest day and, within
        ' that day, the latest time. SUBSTRING then splits the string back: characters 1–8 are the
        ' day and character 9 is the time. This holds while 変更日 has eight characters and 時間区分 is a
        ' single digit.
        sqlStr_0 &= vbTab & "        SELECT 施設番号, 個人コード, MAX(変更日+CAST(時間区分 AS NVARCHAR(1))) [変更日時] " + Environment.NewLine
        sqlStr_0 &= vbTab & "        FROM T_個人履歴 " + Environment.NewLine
        ' The same row condition as the in-range half applies here, plus the processing codes from
        ' subQuery.
        sqlStr_0 &= vbTab & "        WHERE {1} AND 変更日<'{2}' AND 個人処理区分 IN " & subQuery + Environment.NewLine
        sqlStr_0 &= vbTab & "        GROUP BY 施設番号, 個人コード " + Environment.NewLine
        sqlStr_0 &= "     ) D " + Environment.NewLine
        ' Joining back on facility, person, day and time brings in the full history rows at that
        ' latest point.
        sqlStr_0 &= " ) C  ON B.施設番号=C.施設番号 AND B.個人コード=C.個人コード AND B.変更日=C.変更日 AND B.時間区分=C.時間区分 " + Environment.NewLine
        sqlStr_0 &= ") JR" + Environment.NewLine

        max_cnt += 1
        ReDim Preserve sqlStr(max_cnt)
        ' The M_個人情報. prefix is removed from the condition and the lower bound so that they name
        ' columns of T_個人履歴, which the queries read unqualified. The upper bound is inserted as
        ' given.
        sqlStr(max_cnt) = String.Format(sqlStr_0, tbl_name, arrWhere(1).Replace("M_個人情報.", ""), arrWhere(2).Replace("M_個人情報.", ""), arrWhere(3))

        Try
            ' One call runs the three statements in order: the table is created, keyed, then
            ' filled.
            db.fncDbExec(sqlStr, "", Nothing, 1, 10, clsEnum.e_db_kind.local)

        Catch ex As clsShard.ThrowException
            ' A ThrowException raised further down gets this class and method recorded in its path
            ' and is then rethrown unchanged.
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            ' Any other error raised while the statements run is wrapped, with the original kept
            ' as the inner exception.
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' 食数の保存
    ''' </summary>
    Public Function fncChkKanriShokusuu(ByVal prm_gmn_name As String, Optional ByVal prm_msg_disp As Boolean = True _
                                              , Optional ByVal prm_ryori_chk As Boolean = True) As Boolean
        Dim ret As Boolean = True
        Dim db As New ComCalLib.clsDbMain
        Dim where_str As String
        Dim msg_str As String

        ' The filter picks facility rows whose 基準食数 is the mode being refused. That is the ryori
        ' value when prm_ryori_chk is True, and the shokusyu value otherwise.
        where_str = String.Format("基準食数={0}", If(prm_ryori_chk, CInt(clsEnum.e_kijun_shokusuu.ryori), CInt(clsEnum.e_kijun_shokusuu.shokusyu)))
        msg_str = String.Format("食数管理方法が{0}の場合は使用できません。", IIf(prm_ryori_chk, "料理毎", "食種毎"))

        Try
            Using tbl_data As DataTable = db.fncGetTblData(clsEnum.e_data_kind.m_sisetsu, "", where_str, "", "", "", clsEnum.e_db_kind.local)
                ' No facility uses the refused mode, so the screen may be used and no message is
                ' shown.
                If tbl_data.Rows.Count = 0 Then
                    Return True
                End If
            End Using

            ' At least one facility row matched, so the result is False whether or not the message
            ' is displayed.
            ret = False
            If prm_msg_disp = True Then
                clsShard.fncShowMessage(clsEnum.e_msg_no.any, prm_gmn_name, msg_str, MessageBoxButtons.OK _
                                        , MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, "", False)
            End If

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
        End Try

        ' This line is reached only after a matching row was found, so ret is False here.
        Return ret

    End Function

    ''' <summary>
    ''' 施設の発注グループに紐付く食数計画区分を取得
    ''' </summary>
    ''' <param name="prm_no">判断する施設番号または発注グループ番号</param>
    ''' <param name="prm_serch_mode">施設番号で検索:0,発注グループ番号で検索:1</param>
    Public Function fncGetSisetuKijunSsu(ByVal prm_no As Integer, Optional ByVal prm_serch_mode As Integer = 0 _
                                         , Optional ByVal prm_con_str As String = "") As clsEnum.e_kijun_shokusuu
        ' This value is returned when no group row matches, so an unknown facility or group counts
        ' as the shokusyu mode.
        Dim ret As clsEnum.e_kijun_shokusuu = clsEnum.e_kijun_shokusuu.shokusyu
        Dim db As New clsDbMain
        Dim sql_str As String = ""

        sql_str = "SELECT HM.基準食数 FROM M_発注グループ設定 HM " + Environment.NewLine
        ' Mode 0 finds the group through the facility. Mode 1 uses the group number directly. Mode
        ' 2 treats prm_no as a 献立原案番号 and checks every facility linked to it. Any other mode adds
        ' no filter at all.
        Select Case prm_serch_mode
            Case 0
                sql_str &= "INNER JOIN M_施設 S ON HM.発注グループ番号=S.発注グループ番号 AND S.施設番号={0}"
            Case 1
                sql_str &= "WHERE HM.発注グループ番号={0}"
            Case 2
                sql_str &= "INNER JOIN M_施設 S ON HM.発注グループ番号=S.発注グループ番号 " & Environment.NewLine
                sql_str &= "WHERE S.施設番号 in (SELECT 施設番号 FROM T_献立基本基準食数リンク WHERE 献立原案番号={0})"
        End Select
        ' prm_no is an Integer, so the text placed into the SQL is always a plain number.
        sql_str = String.Format(sql_str, prm_no.ToString)

        ' prm_con_str is passed through to fncGetQueryData unchanged.
        Using tbl_data As DataTable = db.fncGetQueryData(sql_str, prm_con_str, clsEnum.e_db_kind.local)
            If tbl_data.Rows.Count() > 0 Then
                ' Only the first row is read. When mode 2 matches several facilities, whichever
                ' row the database returns first decides the result.
                ret = CType(tbl_data.Rows(0)("基準食数"), clsEnum.e_kijun_shokusuu)
            Else
                ret = clsEnum.e_kijun_shokusuu.shokusyu
            End If
        End Using

        Return ret

    End Function

    ''' <summary>
    ''' 料理食数区分コピー設定コンボ項目を取得
    ''' </summary>
    ''' <param name="prm_sisetu_no">施設番号</param>
    Public Function fncGetRyoShokusuuCopy(ByVal prm_sisetu_no As Integer) As String()
        Dim ret() As String = Nothing
        Dim keys() As String = Nothing

        ' subGetItemData fills both arrays for the ryo_shokusuu_copy item kind. Only ret is used
        ' afterwards.
        subGetItemData(clsEnum.e_item_data_kbn.ryo_shokusuu_copy, keys, ret)

        ' The loop bound is taken once, and inside the loop ret is resized but never indexed, so
        ' shrinking it does not break the loop.
        For i As Integer = 0 To ret.Length() - 1
            If i = 2 Then
                If fncGetSisetuKijunSsu(prm_sisetu_no, 0, "") = clsEnum.e_kijun_shokusuu.shokusyu Then
                    ' Only the last item is dropped, and only once, when there are at least three
                    ' items and the facility counts per 食種. For example, three items become the
                    ' first two. With two or fewer items, i never reaches 2 and the list is
                    ' returned whole.
                    Array.Resize(Of String)(ret, ret.Length - 1)
                End If
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' データをワークテーブルに保存
    ''' </summary>
    ''' <param name="prm_to_no">再利用先_施設番号</param>
    ''' <param name="prm_reuse_kbn">料理食数再利用区分</param>
    ''' <param name="prm_from_no">再利用元_番号</param>
    Public Sub subSetRyoSsuWkTbl(ByVal prm_to_no As String(), ByVal prm_reuse_kbn As String(), ByVal prm_from_no As String())
        Dim db As clsDbMain
        Dim cmd_cnt As Integer
        Dim sqlStr_base As String
        Dim sqlStr() As String
        Dim wk_tbl_name As String

        ' This method only empties and refills the work table and never creates it, so the table
        ' must already exist under the pub_strWkPlace prefix.
        wk_tbl_name = clsShard.pub_strWkPlace + "W_料理食数再利用設定"

        sqlStr_base = String.Format("INSERT INTO [{0}] ", wk_tbl_name) & Environment.NewLine

        db = New clsDbMain
        sqlStr = Nothing
        cmd_cnt = -1
        Try
            cmd_cnt = cmd_cnt + 1
            ReDim Preserve sqlStr(cmd_cnt)
            ' Statement 0 clears the whole table, so each call replaces the earlier settings
            ' rather than adding to them.
            sqlStr(cmd_cnt) = String.Format("DELETE FROM [{0}] ", wk_tbl_name) & Environment.NewLine

            ' Placeholder {0} appears twice: once as the inserted 再利用先_施設番号 and once in the WHERE
            ' filter. All three values go in unquoted, so they must be text that SQL accepts as
            ' values.
            sqlStr_base &= "SELECT {0} 再利用先_施設番号 " & Environment.NewLine
            sqlStr_base &= ",{1} 料理食数再利用区分 " & Environment.NewLine
            sqlStr_base &= ",{2} 再利用元_番号 " & Environment.NewLine
            ' 基準食数 is copied from the destination facility's order group. A facility with no
            ' matching group row inserts nothing.
            sqlStr_base &= ",H.基準食数 " & Environment.NewLine
            sqlStr_base &= "FROM M_施設 S " & Environment.NewLine
            sqlStr_base &= "INNER JOIN M_発注グループ設定 H ON H.発注グループ番号=S.発注グループ番号 " & Environment.NewLine
            sqlStr_base &= "WHERE S.施設番号={0} " & Environment.NewLine

            ' The three arrays are read in parallel by index, so prm_reuse_kbn and prm_from_no
            ' need at least as many entries as prm_to_no. An empty prm_to_no leaves only the
            ' DELETE.
            For index As Integer = 0 To prm_to_no.Length() - 1
                cmd_cnt = cmd_cnt + 1
                ReDim Preserve sqlStr(cmd_cnt)
                sqlStr(cmd_cnt) = String.Format(sqlStr_base, prm_to_no(index), prm_reuse_kbn(index), prm_from_no(index))
            Next
            ' One call runs the DELETE and then every INSERT, in array order.
            db.fncDbExec(sqlStr, "", Nothing, 1, 10, clsEnum.e_db_kind.local)

        Catch ex As clsShard.ThrowException
            ex.subAddKeiro(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name)
            Throw
        Catch ex As Exception
            Throw New clsShard.ThrowException(ex.Message, ex, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' 指定した画像圧縮
    ''' </summary>
    ''' <param name="fileName">元になるファイル（絶対パス）</param>
    ''' <param name="prm_saveName">保存ファイル名</param>
    ''' <param name="quality">処理後の品質（1～100　通常は75）</param>
    Public Sub SaveImage(ByVal fileName As String, ByVal prm_saveName As String, ByVal quality As Integer)
        ' The Bitmap keeps the source file open until it is disposed in the Finally block, so
        ' writing over fileName itself fails.
        Dim img As New Bitmap(fileName)
        ' The single parameter slot holds the quality setting that is handed to the encoder.
        Dim encoders As New System.Drawing.Imaging.EncoderParameters(1)
        Try
            ' quality reaches the JPEG encoder exactly as given. The 1–100 range is not enforced
            ' in this method.
            Dim encoder As New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(quality))
            encoders.Param(0) = encoder
            '拡張子
            Dim ext As String
            ' The output is always JPEG, whatever format the source had. If no JPEG encoder is
            ' found, the Nothing result makes the next line throw.
            Dim jpgEncoder As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
            ' FilenameExtension is a semicolon list of patterns such as "*.JPG;*.JPEG". The first
            ' pattern gives ".JPG", which is then lowered to ".jpg", so "out.png" is saved as
            ' "out.jpg".
            ext = jpgEncoder.FilenameExtension.Split(";"c)(0)

            '拡張子を小文字にする
            ext = System.IO.Path.GetExtension(ext).ToLower()

            '保存名
            Dim saveName As String = System.IO.Path.ChangeExtension(prm_saveName, ext)

            '保存する
            img.Save(saveName, jpgEncoder, encoders)

        Finally
            '後処理
            img.Dispose()
            ' Both objects are disposed even when encoding or saving fails, which releases the
            ' source file.
            encoders.Dispose()
        End Try
    End Sub

    'mineTypeで指定されたMimeTypeを返す
    Private Function GetEncoderInfo(ByVal mineType As String) As System.Drawing.Imaging.ImageCodecInfo
        ' This is a linear search over the installed encoders. The MIME type must match exactly,
        ' including case, and Nothing is returned when none does.
        Dim encoders As System.Drawing.Imaging.ImageCodecInfo() = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        For Each enc As System.Drawing.Imaging.ImageCodecInfo In encoders
            If enc.MimeType = mineType Then
                Return enc
            End If
        Next
        Return Nothing
    End Function

    'formatで指定されたImageFormatを返す
    Private Function GetEncoderInfo(ByVal f As System.Drawing.Imaging.ImageFormat) As System.Drawing.Imaging.ImageCodecInfo
        ' This is the same search keyed by format GUID, so ImageFormat.Png finds the PNG encoder.
        ' Nothing is returned when the format has no encoder.
        Dim encoders As System.Drawing.Imaging.ImageCodecInfo() = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        For Each enc As System.Drawing.Imaging.ImageCodecInfo In encoders
            If enc.FormatID = f.Guid Then
                Return enc
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' バイト配列から画像へ変換
    ''' </summary>
    ''' <returns>画像</returns>
    Public Function ByteArrayToImage(b As Byte()) As System.Drawing.Image

        ' ImageConverter reads the bytes as an encoded image file. Bytes that do not form a
        ' readable image make ConvertFrom throw.
        Dim imgc As New System.Drawing.ImageConverter

        Return DirectCast(imgc.ConvertFrom(b), System.Drawing.Image)
    End Function

    ''' <summary>
    ''' 画像をバイト配列に変換
    ''' </summary>
    ''' <param name="img">画像</param>
    ''' <returns>バイト配列</returns>
    Public Function ImageToByteArray(ByVal img As System.Drawing.Image) As Byte()

        ' This is the inverse of ByteArrayToImage: ConvertTo encodes the image into file bytes
        ' that ConvertFrom can read back.
        Dim imgc As New System.Drawing.ImageConverter

        '戻り値を返す
        Return DirectCast(imgc.ConvertTo(img, GetType(Byte())), Byte())

    End Function


End Class
