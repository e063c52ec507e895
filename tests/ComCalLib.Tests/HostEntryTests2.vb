Imports System.Drawing

''' <summary>
''' ホストだけが呼ぶ clsCommon / clsDbMain の公開処理（更新用SQL、作業テーブル、ユーティリティ）を一つの仕事に一つ
''' </summary>
Public Class HostEntryTests2

    ''' <summary>
    ''' Key from the host's start-up routine, built fresh for each test; only the compact test reads
    ''' it, for data_dir, where the copied database file lands.
    ''' </summary>
    Private ReadOnly key As clsShard.srtPrmKey
    ''' <summary>
    ''' Shared by every test in the class: db runs SQL and queries against the test database, and
    ''' com builds the SQL arrays and work tables under test.
    ''' </summary>
    Private ReadOnly db As New clsDbMain
    Private ReadOnly com As New clsCommon

    ''' <summary>
    ''' xUnit makes a new instance for every test, so this constructor re-initialises the key and
    ''' reloads the report test data before each one.
    ''' </summary>
    Public Sub New()
        key = ComCalHost.modStart.fncInitKey()
        ReportTests.subLoadData()
    End Sub

    ''' <summary>実績食品の一人分量を使用量と実績人数から計算し直す（学校版：試験校 1801・換算率の無い 4600、施設版：施設 2201・換算率 0 の 4601）</summary>
    <Fact>
    Public Sub ActualPerPersonAmountsAreRecomputedFromUsage()
        ' Each tuple is (facility edition, the four key values 施設番号, 時間区分, 食種区分, 献立枝番 in that
        ' order, expected 連番:一人分量1:一人分量g1 per row joined by |); for 1801: 3000 / 150 = 20, 2000 /
        ' 150 × 0.9 = 12, and the 個付 row keeps 7.
        For Each tplCase In {(False, "1801, 2, 1801, 1801", "1:20:20|2:0:12|3:7:7"), (True, "2201, 1, 2201, 0", "1:60:60|2:0:36|3:7:7"),
                              (False, "4600, 2, 1801, 4600", "1:60:60|2:0:0|3:7:7"), (True, "4601, 1, 2201, 0", "1:60:60|2:0:0|3:7:7")}
            ' 学校版は予定 1年 60・2年 40 食に実績の増減 30・20 食を足して 150 人、施設版は入所者区分 1・2 の実績 30・20 食で 50 人
            ' 4600・4601 は予定が無く実績 50 人で換算人数 0：グラム単位の行は 0 になる
            Dim blnSisetu As Boolean = tplCase.Item1
            ' strKey is pasted as it stands into the VALUES lists below, so its order must match
            ' the columns 施設番号, 時間区分, 食種区分, 献立枝番.
            Dim strKey As String = tplCase.Item2
            ' Only the first key value, the facility number, narrows the WHERE; strWhere serves
            ' both the cleanup DELETE and the final SELECT.
            Dim strWhere As String = " FROM T_献立実績食品 WHERE 施設番号 = " & strKey.Split(","c)(0) & " AND 献立日 = '20340601'"
            ' The same four values as integers, in the argument order the two SQL builders take.
            Dim intKey() As Integer = strKey.Split(","c).Select(Function(x) CInt(x)).ToArray
            ' 施設版は献立カレンダーで実施の日の予定献立だけを数える
            Dim strDay As String = strWhere.Substring(strWhere.IndexOf(" WHERE"))
            ' Each table is cleared for the facility and day before the inserts, so a rerun starts
            ' from the same rows; the two T_食数実績 rows have 30 and 20 people, with grade/class 1-1
            ' and 2-1 on the school edition and 0-0 with 設定区分 1 and 2 on the facility edition.
            db.fncDbExec({"DELETE FROM T_食数実績" & strDay, "DELETE" & strWhere, "DELETE FROM T_献立予定" & strDay, "DELETE FROM T_献立カレンダー" & strDay,
                          String.Format("INSERT INTO T_献立予定 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日) VALUES ({0}, '20340601')", strKey),
                          String.Format("INSERT INTO T_献立カレンダー (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 実施フラグ) VALUES ({0}, 0, {1}, {2}, '20340601', 1)", intKey(0), intKey(2), intKey(3)),
                          String.Format("INSERT INTO T_食数実績 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 人数, 学年番号, クラス番号, 設定区分, 食種番号) VALUES ({0}, '20340601', 30, {1}, 1, {2}), ({0}, '20340601', 20, {3}, {4}, {2})",
                                        strKey, If(blnSisetu, "0, 0", "1, 1"), If(blnSisetu, "0", "1801"), If(blnSisetu, "0, 0", "2, 1"), If(blnSisetu, "2", "1")),
                          String.Format("INSERT INTO T_献立実績食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 個付フラグ, 食品群, 食品コード, 食品枝番, 一人分量単位, 使用量単位, 一人分量1, 一人分量g1, 使用量1) VALUES " &
                                        "({0}, '20340601', 1, 0, 1, 0, 11, 1802, '', 1, 1, 1, 1, 3000), ({0}, '20340601', 2, 0, 1, 0, 6, 1801, '', 0, 1, 1, 1, 2000), ({0}, '20340601', 3, 0, 1, 1, 6, 1801, '', 1, 1, 7, 7, 2000)", strKey)})
            ' The builders append to strSql and advance intIdx; Nothing and -1 mean nothing added
            ' yet, so intIdx ends as the index of the last statement.
            Dim strSql() As String = Nothing
            Dim intIdx As Integer = -1
            ' The edition is a process-wide setting that the builders see; it is switched only
            ' around the call.
            clsShard.pub_PkgInfo.pkg_shohin_kind = If(blnSisetu, clsEnum.e_shohin_kind.sisetsu, clsEnum.e_shohin_kind.school)
            Try
                If blnSisetu Then
                    com.subGetJskHbngUpdSqlSisetu(strSql, intIdx, intKey(0), intKey(1), intKey(2), intKey(3), "20340601")
                Else
                    com.subGetJskHbngUpdSql(clsEnum.e_db_kind.sqlcpt, strSql, intIdx, intKey(0), intKey(1), intKey(2), intKey(3), "20340601")
                End If
            Finally
                ' Reset in Finally so a builder that throws cannot leave later tests running as
                ' the facility edition.
                clsShard.pub_PkgInfo.pkg_shohin_kind = clsEnum.e_shohin_kind.school
            End Try
            ' One call yields two statements, at indices 0 and 1.
            Assert.Equal(1, intIdx)
            ' The builders only return SQL; nothing in the table changes until it is executed
            ' here.
            db.fncDbExec(strSql)
            ' 豚肉 3000 g ÷ 人数、グラム単位のにんじんは分量 0・2000 g ÷ 人数 × (100 − 廃棄率 10)%、個付の行はそのまま
            Dim dt = db.fncGetQueryData("SELECT 連番, 一人分量1, 一人分量g1" & strWhere & " ORDER BY 連番")
            ' Each value is formatted with 0.##, so 20.00 prints as 20, which lets the expectation
            ' be written without decimals.
            Assert.Equal(tplCase.Item3.Split("|"c),
                         dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray.Select(Function(o) CDec(o).ToString("0.##")))).ToArray)
        Next
    End Sub

    ''' <summary>実績献立・食数の削除SQL、予定食数の削除SQL、献立の削除SQL：指定の日（と時間区分）の行だけを消す（施設 3400）</summary>
    <Fact>
    Public Sub DeleteSqlRemovesOnlyTheGivenDay()
        ' The five result tables and three plan tables each get the same three rows: day 0602 at
        ' times 1 and 2, and day 0603 at time 1.
        Dim strTbl() As String = {"T_献立実績", "T_献立実績料理", "T_献立実績食品", "T_食数実績", "T_食数予定", "T_献立予定", "T_献立予定料理", "T_献立予定食品"}
        Dim lstSql As New List(Of String)
        For Each strT As String In strTbl
            ' Clearing facility 3400 first keeps the row counts exact on a rerun.
            lstSql.Add("DELETE FROM " & strT & " WHERE 施設番号 = 3400")
            ' Each string fills 時間区分, 食種区分, 献立枝番 and 献立日, so 食種区分 is 3400 and 献立枝番 is 0, matching
            ' the arrays passed to the builders below.
            For Each strRow As String In {"1, 3400, 0, '20340602'", "2, 3400, 0, '20340602'", "1, 3400, 0, '20340603'"}
                lstSql.Add(String.Format("INSERT INTO {0} (施設番号, 時間区分, 食種区分, 献立枝番, 献立日) VALUES (3400, {1})", strT, strRow))
            Next
        Next
        db.fncDbExec(lstSql.ToArray)
        Dim strSql() As String = Nothing
        Dim intIdx As Integer = -1
        ' 実績は時間区分を問わずその日を、予定食数は時間区分 1 だけを、予定献立は渡した WHERE で消す
        com.subGetJskKonDelSql(strSql, intIdx, {3400}, Nothing, {3400}, {0}, {"20340602"})
        ' All three calls append to the same strSql, so one execution below runs the whole batch
        ' in order.
        com.subGetYtiSsuDelSql(strSql, intIdx, {3400}, {1}, {3400}, {0}, {"20340602"})
        ' This builder takes a ready WHERE clause instead of key arrays; it is aimed at day 0603
        ' so its effect stays distinct from the other deletes.
        db.subMakeDelKonSql(clsEnum.e_kon_kind.yotei, strSql, intIdx, "WHERE 施設番号 = 3400 AND 献立日 = '20340603'")
        ' Four result tables, one planned-count table and three planned-menu tables make eight
        ' statements, so the last index is 7.
        Assert.Equal(7, intIdx)
        db.fncDbExec(strSql)
        ' Rows come sorted by day and then by time descending: 1:20340603 alone means both 0602
        ' rows went, 2:20340602|1:20340603 means only time 1 of 0602 went, and
        ' 2:20340602|1:20340602 means only 0603 went.
        Assert.Equal({"1:20340603", "1:20340603", "1:20340603", "1:20340603", "2:20340602|1:20340603", "2:20340602|1:20340602", "2:20340602|1:20340602", "2:20340602|1:20340602"},
                     strTbl.Select(Function(t) String.Join("|", db.fncGetQueryData("SELECT 時間区分, 献立日 FROM " & t & " WHERE 施設番号 = 3400 ORDER BY 献立日, 時間区分 DESC").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & ":" & r(1).ToString))).ToArray)
    End Sub

    ''' <summary>予定食品の作業テーブルの索引：5 つを作り、番号を指定して一つ、名前を指定して一つ、残りをまとめて消す</summary>
    <Fact>
    Public Sub WorkTableIndexesAreMadeAndDropped()
        Const strTbl As String = "WK_T_献立予定食品"
        ' Index names are read from SQLite's catalogue; cutting IDX_, the table name and the
        ' following underscore (length + 5) leaves only each index's suffix number.
        Dim fncIdx = Function() String.Join(",", db.fncGetQueryData("SELECT name FROM sqlite_master WHERE type = 'index' AND name LIKE 'IDX_%' AND tbl_name = '" & strTbl & "' ORDER BY name").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString.Substring(strTbl.Length + 5)))
        ' False with no number drops every remaining index, as the last assertion shows, so this
        ' clears leftovers before True creates all five.
        com.subMakeWkIdxWkShn(False)
        com.subMakeWkIdxWkShn(True)
        Assert.Equal("1,2,3,4,5", fncIdx())
        ' With a number, False drops only that index, here _2.
        com.subMakeWkIdxWkShn(False, 2)
        com.subDropWkIdx(strTbl, "IDX_" & strTbl & "_3")
        Assert.Equal("1,4,5", fncIdx())
        ' Without a number, False drops the rest.
        com.subMakeWkIdxWkShn(False)
        Assert.Equal("", fncIdx())
    End Sub

    ''' <summary>食事計画の個人履歴の作業テーブル：期間内の変更と、期間前の最後の入所・状況変更を一人一行（施設 3400、2034年1月）</summary>
    <Fact>
    Public Sub ResidentHistoryWorkTableHoldsTheRangeAndTheLastEarlierChange()
        ' 3400 gets 処理種別 1 and 3401 gets 処理種別 2; person 1 has changes on 12/1 and 1/10, and person
        ' 2 on 12/1, on 12/15 and on 12/20 with the 3401 kind.
        db.fncDbExec({"DELETE FROM M_個人処理区分 WHERE 個人処理区分 IN (3400, 3401)", "DELETE FROM T_個人履歴 WHERE 施設番号 = 3400",
                      "INSERT INTO M_個人処理区分 (個人処理区分, 処理種別, 処理名) VALUES (3400, 1, '試験入所'), (3401, 2, '試験外出')",
                      "INSERT INTO T_個人履歴 (施設番号, 個人コード, 変更日, 時間区分, 個人処理区分, 棟番号) VALUES (3400, 1, '20331201', 1, 3400, 1), (3400, 1, '20340110', 2, 3400, 2), " &
                      "(3400, 2, '20331201', 1, 3400, 3), (3400, 2, '20331215', 2, 3400, 4), (3400, 2, '20331220', 1, 3401, 5)"})
        ' The condition is four tab-separated fields: an empty first field, the WHERE on M_個人情報,
        ' and the first and last day of the range.
        com.subMakeWkSkjKojinRireki("" & vbTab & "M_個人情報.施設番号 = 3400" & vbTab & "20340101" & vbTab & "20340131")
        ' 1 は期間内の 1/10 と期間前の 12/1、2 は期間前の入所・状況変更で最後の 12/15（外出の 12/20 は数えない）
        Assert.Equal({"1:20340110:2:0", "1:20331201:1:1", "2:20331215:4:1"},
                     db.fncGetQueryData("SELECT 個人コード, 変更日, 棟番号, 範囲外 FROM WK_W_食事計画個人履歴 WHERE 施設番号 = 3400 ORDER BY 個人コード, 範囲外").Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray)).ToArray)
    End Sub

    ''' <summary>料理食数の再利用設定を作業テーブルに：再利用先の施設の発注グループの基準食数を添える（施設 3400 は発注グループ 3400、3401 は無い施設）</summary>
    <Fact>
    Public Sub DishCountReuseSettingsGoToTheWorkTable()
        ' Facility 3400 belongs to order group 3400, whose 基準食数 is 1; 3401 is given no M_施設 row.
        db.fncDbExec({"DELETE FROM M_施設 WHERE 施設番号 = 3400", "DELETE FROM M_発注グループ設定 WHERE 発注グループ番号 = 3400",
                      "INSERT INTO M_施設 (施設番号, 施設名, 発注グループ番号) VALUES (3400, '試験三四', 3400)", "INSERT INTO M_発注グループ設定 (発注グループ番号, 基準食数) VALUES (3400, 1)"})
        ' Three parallel arrays with one entry per facility; the single expected row shows that
        ' 3401, which has no M_施設 row, is left out, and that 3400 gets 2, 5 and its group's 基準食数
        ' 1.
        com.subSetRyoSsuWkTbl({"3400", "3401"}, {"2", "1"}, {"5", "6"})
        Assert.Equal({"3400:2:5:1"}, db.fncGetQueryData("SELECT * FROM WK_W_料理食数再利用設定").Rows.Cast(Of DataRow).Select(Function(r) String.Join(":", r.ItemArray)).ToArray)
    End Sub

    ''' <summary>表と文字列の小道具：コンボ用の表を作り、複製し（削除行は除く）、並べ替え、区切り文字列から取り出し、配列から除き、デバッグ行を整える</summary>
    <Fact>
    Public Sub TableAndTextUtilitiesKeepTheirValues()
        Dim dt As DataTable = Nothing
        ' dt starts as Nothing and the first call supplies a table; rows keep call order: 2乙, 1甲,
        ' 3丙.
        com.subSetCmbDt(dt, 2, "乙")
        com.subSetCmbDt(dt, 1, "甲")
        com.subSetCmbDt(dt, 3, "丙")
        ' After AcceptChanges the rows are Unchanged, so Delete below only marks row 2 as Deleted;
        ' on a row still in the Added state, Delete would remove it outright and the clone's
        ' skipping would go untested.
        dt.AcceptChanges()
        dt.Rows(2).Delete()
        ' The clone copies the live rows in order and leaves out the Deleted 丙 row.
        Assert.Equal({"2:乙", "1:甲"}, com.fncGetDtClone(dt).Rows.Cast(Of DataRow).Select(Function(r) r("ID") & ":" & r("名称")).ToArray)
        ' Sorting by ID gives 1 and then 2; the deleted row is not returned either.
        Assert.Equal({1, 2}, db.fncGetSortData(dt, "ID").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ID"))).ToArray)
        ' Splitting on : and taking index 1 gives the middle field.
        Assert.Equal("32,33", com.fncGetSepText("30,31:32,33:34,35", ":", 1))
        Dim strArr() As String = {"a", "b", "c"}
        ' strArr comes back one item shorter, with the later items moved up.
        com.subArrayRemove(strArr, 1)
        Assert.Equal({"a", "c"}, strArr)
        ' 全角 2 文字は 4 バイトなので、枠の中は - で 148 文字（150 バイト）に埋める
        Using sw As New IO.StringWriter
            ' The listener sends all Trace output into the StringWriter for the check below.
            Dim lsn As New TextWriterTraceListener(sw)
            Trace.Listeners.Add(lsn)
            Try
                com.subDebugOutLine("試験")
                ' False writes the text alone, without the frame.
                com.subDebugOutLine("x", False)
            Finally
                ' Removed in Finally so later Trace output never reaches this writer after it is
                ' disposed.
                Trace.Listeners.Remove(lsn)
            End Try
            ' RemoveEmptyEntries drops the empty piece after the final newline.
            Assert.Equal({"■■試験" & New String("-"c, 146) & "■■", "x"}, sw.ToString.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries))
        End Using
    End Sub

    ''' <summary>画像を JPEG に圧縮して保存する（拡張子は .jpg に変わる）</summary>
    <Fact>
    Public Sub ImageIsSavedAsJpeg()
        ' A fixed folder under the temp path; CreateDirectory does nothing if it already exists.
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath, "g12img")
        IO.Directory.CreateDirectory(strDir)
        Using bmp As New Bitmap(40, 30)
            ' A 40 × 30 PNG serves as the input.
            bmp.Save(IO.Path.Combine(strDir, "in.png"), Imaging.ImageFormat.Png)
        End Using
        ' The target is named out.png, yet the result is read back as out.jpg.
        com.SaveImage(IO.Path.Combine(strDir, "in.png"), IO.Path.Combine(strDir, "out.png"), 50)
        ' The Using releases the file, which Image.FromFile keeps open while the image lives.
        Using img As Image = Image.FromFile(IO.Path.Combine(strDir, "out.jpg"))
            Assert.Equal(Imaging.ImageFormat.Jpeg, img.RawFormat)
            ' The size is unchanged: the compression does not resize.
            Assert.Equal(New Size(40, 30), img.Size)
        End Using
    End Sub

    ''' <summary>データベースを最適化した複写を作る：複写に元の行がある</summary>
    <Fact>
    Public Sub CompactWritesACopyWithTheRows()
        ' The same connection string with only the database file name swapped, so the copy sits
        ' next to the original.
        Dim strCopy As String = clsShard.pub_CnStr.Replace("CAL7SCHOOL.sdf", "g12copy.sdf")
        ' The copy's file path, used to delete it before and after the test.
        Dim strPath As String = IO.Path.Combine(key.data_dir, "g12copy.sdf")
        ' File.Delete does nothing if the file is missing, so a first run works too.
        IO.File.Delete(strPath)
        db.subDbCompact(clsShard.pub_CnStr, strCopy)
        ' Facility 20 comes from the loaded test data; reading it through strCopy proves the copy
        ' holds its rows.
        Assert.Equal("二十小学校", db.fncGetQueryData("SELECT 施設名 FROM M_施設 WHERE 施設番号 = 20", strCopy).Rows(0)(0))
        IO.File.Delete(strPath)
    End Sub

End Class
