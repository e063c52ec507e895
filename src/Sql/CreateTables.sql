-- Database schema in the SQL Server Compact dialect: one CREATE TABLE per statement, statements separated by GO lines.
-- Column order matters where the code inserts with INSERT INTO t SELECT ... (no column list).
-- Work tables that the code creates itself (CREATE TABLE + ALTER TABLE ... PRIMARY KEY) are not here.
CREATE TABLE [M_アレルギー項目] (
    [アレルギー項目名] nvarchar(100) DEFAULT '', [アレルギー項目コード] smallint DEFAULT 0 NOT NULL, [表示フラグ] bit DEFAULT 0,
    [表示色] nvarchar(100) DEFAULT '', [表示記号] nvarchar(2) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_アレルギー項目] PRIMARY KEY ([アレルギー項目コード])
)
GO
CREATE TABLE [M_アレルギー食品] (
    [食品群] smallint DEFAULT 0 NOT NULL, [食品コード] smallint DEFAULT 0 NOT NULL, [食品枝番] nvarchar(1) DEFAULT '' NOT NULL,
    [アレルギー項目コード] smallint DEFAULT 0 NOT NULL, [アレルギー区分] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', [食品成分群] smallint DEFAULT 0, [食品成分コード] smallint DEFAULT 0,
    [成分表フラグ] smallint DEFAULT 0, CONSTRAINT [PK_M_アレルギー食品] PRIMARY KEY ([食品群], [食品コード], [食品枝番], [アレルギー項目コード])
)
GO
CREATE TABLE [M_システム] (
    [シリアルNO] nvarchar(20) DEFAULT '', [栄養士名] nvarchar(50) DEFAULT '', [IDNO] nvarchar(20) DEFAULT '',
    [所有者名] nvarchar(100) DEFAULT '', [所属名] nvarchar(100) DEFAULT '', [都道府県コード] smallint DEFAULT 0,
    [所在地] nvarchar(200) DEFAULT '', [消費税率] money DEFAULT 0, [消費税率2] money DEFAULT 0, [軽減税率] bit DEFAULT 0,
    [軽減税率2] bit DEFAULT 0, [熱損耗有無] bit DEFAULT 0, [金額まるめ] smallint DEFAULT 0, [金額まるめ桁] smallint DEFAULT 0,
    [牛乳有無] bit DEFAULT 0, [画像表示] bit DEFAULT 0, [最大料理数] smallint DEFAULT 0, [最大献立明細数] smallint DEFAULT 0,
    [用紙サイズ] smallint DEFAULT 0, [用紙縮小率] money DEFAULT 0, [プリンター名] nvarchar(200) DEFAULT '',
    [牛乳料理番号] smallint DEFAULT 0, [原案グループ有無] bit DEFAULT 0, [アレルギー表示] bit DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [M_バージョン] (
    [テーブル番号] smallint DEFAULT 0 NOT NULL, [Version] smallint DEFAULT 0 NOT NULL, [Minor] smallint DEFAULT 0 NOT NULL,
    [Revision] smallint DEFAULT 0 NOT NULL, [テーブル名] nvarchar(100) DEFAULT '', [保存種別] smallint DEFAULT 0,
    [保存条件] nvarchar(1000) DEFAULT '', [コメント] nvarchar(1000) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_バージョン] PRIMARY KEY ([テーブル番号], [Version], [Minor], [Revision])
)
GO
CREATE TABLE [M_ユーザー] (
    [ユーザー名] nvarchar(30) DEFAULT '' NOT NULL, [施設番号] smallint DEFAULT 0, [管理者レベル] smallint DEFAULT 0,
    [パスワード] nvarchar(30) DEFAULT '', [食品登録] nvarchar(1) DEFAULT '', [料理登録] nvarchar(1) DEFAULT '',
    [ユーティリティ登録] nvarchar(1) DEFAULT '', [見積合算編集] nvarchar(1) DEFAULT '', [統一発注編集] nvarchar(1) DEFAULT '',
    [献立原案作成] nvarchar(1) DEFAULT '', [表示順] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', [施設略称] nvarchar(20) DEFAULT '', [使用中状態] nvarchar(20) DEFAULT '',
    CONSTRAINT [PK_M_ユーザー] PRIMARY KEY ([ユーザー名])
)
GO
CREATE TABLE [M_休日] (
    [休日年度] nvarchar(100) DEFAULT '' NOT NULL, [休日コード] smallint DEFAULT 0 NOT NULL, [休日開始年月日] nvarchar(8) DEFAULT '',
    [休日終了年月日] nvarchar(8) DEFAULT '', [休日名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_休日] PRIMARY KEY ([休日年度], [休日コード])
)
GO
CREATE TABLE [M_個人処理区分] (
    [処理種別] smallint DEFAULT 0, [給食フラグ] bit DEFAULT 0, [個人処理区分] smallint DEFAULT 0 NOT NULL,
    [処理名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_個人処理区分] PRIMARY KEY ([個人処理区分])
)
GO
CREATE TABLE [M_個人履歴] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [個人コード] smallint DEFAULT 0 NOT NULL, [変更日] nvarchar(8) DEFAULT '' NOT NULL,
    [時間区分] smallint DEFAULT 0 NOT NULL, [個人処理区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0,
    [献立枝番] smallint DEFAULT 0, [棟番号] smallint DEFAULT 0, [部屋番号] smallint DEFAULT 0, [入所者区分] smallint DEFAULT 0,
    [給食曜日] nvarchar(7) DEFAULT '', [給食時間] nvarchar(7) DEFAULT '', [アレルギー項目コード1] smallint DEFAULT 0,
    [アレルギー項目コード2] smallint DEFAULT 0, [アレルギー項目コード3] smallint DEFAULT 0, [アレルギー項目コード4] smallint DEFAULT 0,
    [アレルギー項目コード5] smallint DEFAULT 0, [アレルギー項目コード6] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_個人履歴] PRIMARY KEY ([施設番号], [個人コード], [変更日], [時間区分], [個人処理区分])
)
GO
CREATE TABLE [M_個人情報] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [個人コード] smallint DEFAULT 0 NOT NULL, [個人ID] nvarchar(100) DEFAULT '',
    [氏名] nvarchar(100) DEFAULT '', [フリガナ] nvarchar(100) DEFAULT '', [生年月日] nvarchar(8) DEFAULT '',
    [性別] smallint DEFAULT 0, [入所者区分] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_個人情報] PRIMARY KEY ([施設番号], [個人コード])
)
GO
CREATE TABLE [M_個人測定結果] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [個人コード] smallint DEFAULT 0 NOT NULL, [年月日] nvarchar(8) DEFAULT '' NOT NULL,
    [身長] money DEFAULT 0, [体重] money DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_個人測定結果] PRIMARY KEY ([施設番号], [個人コード], [年月日])
)
GO
CREATE TABLE [M_個付単位] (
    [個付単位名] nvarchar(100) DEFAULT '', [個付単位コード] smallint DEFAULT 0 NOT NULL, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_個付単位] PRIMARY KEY ([個付単位コード])
)
GO
CREATE TABLE [M_個付設定] (
    [個付番号] smallint DEFAULT 0 NOT NULL, [施設区分] smallint DEFAULT 0, [個付表示名] nvarchar(100) DEFAULT '',
    [職員個付番号] smallint DEFAULT 0, [学年名] nvarchar(100) DEFAULT '', [換算率] money DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', [施設番号] smallint DEFAULT 0, CONSTRAINT [PK_M_個付設定] PRIMARY KEY ([個付番号])
)
GO
CREATE TABLE [M_入所者区分] (
    [入所者区分] smallint DEFAULT 0 NOT NULL, [入所者区分名] nvarchar(100) DEFAULT '', [入所者区分略称] nvarchar(100) DEFAULT '', [職員フラグ] bit DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_入所者区分] PRIMARY KEY ([入所者区分])
)
GO
CREATE TABLE [M_出力アレルギー設定] (
    [画面帳票番号] smallint DEFAULT 0 NOT NULL, [アレルギー項目コード] smallint DEFAULT 0 NOT NULL,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_出力アレルギー設定] PRIMARY KEY ([画面帳票番号], [アレルギー項目コード])
)
GO
CREATE TABLE [M_出力栄養価設定] (
    [画面帳票番号] smallint DEFAULT 0, [デフォルト区分] smallint DEFAULT 0, [出力栄養価番号] smallint DEFAULT 0,
    [表示順序] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [M_出力調理形態設定] (
    [施設番号] smallint DEFAULT 0, [調理形態番号] smallint DEFAULT 0,
    [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0, [献立日] nvarchar(8) DEFAULT '',
    [設定番号] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0, [調理形態小分類] smallint DEFAULT 0,
    [料理名] nvarchar(50) DEFAULT '', [表示順] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [M_切り方] (
    [切り方名] nvarchar(100) DEFAULT '', [切り方コード] smallint DEFAULT 0 NOT NULL, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_切り方] PRIMARY KEY ([切り方コード])
)
GO
CREATE TABLE [M_基準値] (
    [施設番号] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [施設区分] smallint DEFAULT 0, [一人分量] money DEFAULT 0,
    [P基準値] money DEFAULT 0, [F基準値] money DEFAULT 0, [C基準値] money DEFAULT 0, [棟番号] smallint DEFAULT 0,
    [名称] nvarchar(100) DEFAULT '',
    [栄養価1] money DEFAULT 0, [栄養価2] money DEFAULT 0, [栄養価3] money DEFAULT 0, [栄養価4] money DEFAULT 0,
    [栄養価5] money DEFAULT 0, [栄養価6] money DEFAULT 0, [栄養価7] money DEFAULT 0, [栄養価8] money DEFAULT 0,
    [栄養価9] money DEFAULT 0, [栄養価10] money DEFAULT 0, [栄養価11] money DEFAULT 0, [栄養価12] money DEFAULT 0,
    [栄養価13] money DEFAULT 0, [栄養価14] money DEFAULT 0, [栄養価15] money DEFAULT 0, [栄養価16] money DEFAULT 0,
    [栄養価17] money DEFAULT 0, [栄養価18] money DEFAULT 0, [栄養価19] money DEFAULT 0, [栄養価20] money DEFAULT 0,
    [栄養価21] money DEFAULT 0, [栄養価22] money DEFAULT 0, [栄養価23] money DEFAULT 0, [栄養価24] money DEFAULT 0,
    [栄養価25] money DEFAULT 0, [栄養価26] money DEFAULT 0, [栄養価27] money DEFAULT 0, [栄養価28] money DEFAULT 0,
    [栄養価29] money DEFAULT 0, [栄養価30] money DEFAULT 0, [栄養価31] money DEFAULT 0, [栄養価32] money DEFAULT 0,
    [栄養価33] money DEFAULT 0, [栄養価34] money DEFAULT 0, [栄養価35] money DEFAULT 0, [栄養価36] money DEFAULT 0,
    [栄養価37] money DEFAULT 0, [栄養価38] money DEFAULT 0, [栄養価39] money DEFAULT 0, [栄養価40] money DEFAULT 0,
    [栄養価41] money DEFAULT 0, [栄養価42] money DEFAULT 0, [栄養価43] money DEFAULT 0, [栄養価44] money DEFAULT 0,
    [栄養価45] money DEFAULT 0, [栄養価46] money DEFAULT 0, [栄養価47] money DEFAULT 0, [栄養価48] money DEFAULT 0,
    [栄養価49] money DEFAULT 0, [栄養価50] money DEFAULT 0,
    [栄養価51] money DEFAULT 0, [栄養価52] money DEFAULT 0, [栄養価53] money DEFAULT 0, [栄養価54] money DEFAULT 0, [栄養価55] money DEFAULT 0, [栄養価56] money DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_基準値] PRIMARY KEY ([施設番号], [食種区分], [施設区分], [棟番号])
)
GO
CREATE TABLE [M_学年クラス] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [個付番号] smallint DEFAULT 0, [学年番号] smallint DEFAULT 0 NOT NULL,
    [クラス番号] smallint DEFAULT 0 NOT NULL, [学年名] nvarchar(100) DEFAULT '', [クラス名] nvarchar(100) DEFAULT '',
    [換算率] money DEFAULT 0, [施設区分] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_学年クラス] PRIMARY KEY ([施設番号], [学年番号], [クラス番号])
)
GO
CREATE TABLE [M_押印] (
    [画面帳票番号] smallint DEFAULT 0 NOT NULL, [出力項目番号] smallint DEFAULT 0 NOT NULL, [表示名] nvarchar(100) DEFAULT '',
    [出力フラグ] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_押印] PRIMARY KEY ([画面帳票番号], [出力項目番号])
)
GO
CREATE TABLE [M_換算率] (
    [施設番号] smallint DEFAULT 0, [換算率] money DEFAULT 0, [食種番号] smallint DEFAULT 0, [学年番号] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [M_支払分類] (
    [支払分類名] nvarchar(100) DEFAULT '', [支払分類コード] smallint DEFAULT 0 NOT NULL, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_支払分類] PRIMARY KEY ([支払分類コード])
)
GO
CREATE TABLE [M_料理] (
    [調理形態大分類] smallint DEFAULT 0 NOT NULL, [調理形態小分類] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [代替番号] smallint DEFAULT 0 NOT NULL, [料理番号] smallint DEFAULT 0 NOT NULL, [材料区分] smallint DEFAULT 0,
    [料理区分] smallint DEFAULT 0, [料理名] nvarchar(50) DEFAULT '', [明細数] smallint DEFAULT 0,
    [料理名かな] nvarchar(100) DEFAULT '', [調理指示] nvarchar(1000) DEFAULT '', [イメージファイル名] nvarchar(100) DEFAULT '',
    [メモ] nvarchar(1000) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_料理] PRIMARY KEY ([食種区分], [調理形態大分類], [調理形態小分類], [料理番号], [代替番号])
)
GO
CREATE TABLE [M_料理代替] (
    [食種区分] smallint DEFAULT 0, [料理番号] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0, [調理形態小分類] smallint DEFAULT 0,
    [代替番号] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
-- e_tblId 6, 68, 69: the data reuse (frmBaseDkReclData, 個々に指定) copies them whole with SELECT * only; no other columns are known.
CREATE TABLE [M_栄養価説明] ([更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '')
GO
CREATE TABLE [M_画面設定] ([更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '')
GO
CREATE TABLE [M_成分バージョン] ([更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '')
GO
CREATE TABLE [M_料理区分] (
    [料理区分] smallint DEFAULT 0 NOT NULL, [料理区分名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_料理区分] PRIMARY KEY ([料理区分])
)
GO
CREATE TABLE [M_料理明細] (
    [調理形態大分類] smallint DEFAULT 0 NOT NULL, [調理形態小分類] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [代替番号] smallint DEFAULT 0 NOT NULL, [料理番号] smallint DEFAULT 0 NOT NULL, [明細番号] smallint DEFAULT 0 NOT NULL,
    [個付番号] smallint DEFAULT 0, [個付フラグ] bit DEFAULT 0, [個付内容量] money DEFAULT 0, [食品群] smallint DEFAULT 0,
    [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT '', [一人分量単位] smallint DEFAULT 0,
    [使用量単位] smallint DEFAULT 0, [一人分量1] money DEFAULT 0, [一人分量g1] money DEFAULT 0, [一人分量2] money DEFAULT 0,
    [一人分量g2] money DEFAULT 0, [単価] money DEFAULT 0, [熱損耗フラグ] bit DEFAULT 0, [切り方コード] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_料理明細] PRIMARY KEY ([食種区分], [調理形態大分類], [調理形態小分類], [料理番号], [代替番号], [明細番号])
)
GO
CREATE TABLE [M_施設] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [献立原案番号] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [発注グループ番号] smallint DEFAULT 0, [予算基本フラグ] smallint DEFAULT 0, [基準学年] smallint DEFAULT 0,
    [施設名] nvarchar(100) DEFAULT '', [施設略称] nvarchar(100) DEFAULT '', [施設区分] smallint DEFAULT 0,
    [担任食数換算区分] smallint DEFAULT 0, [作業開始時間] nvarchar(100) DEFAULT '', [登録ﾌﾗｸﾞ] smallint DEFAULT 0,
    [施設長名] nvarchar(100) DEFAULT '', [表示順] smallint DEFAULT 0, [納品日範囲設定] smallint DEFAULT 0,
    [納品日指定] smallint DEFAULT 0, [個人主食加味] smallint DEFAULT 0, [基準食数] smallint DEFAULT 0, [在庫締日] smallint DEFAULT 0,
    [規定食品構成グループ番号] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_施設] PRIMARY KEY ([施設番号])
)
GO
CREATE TABLE [M_施設入所者] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [入所者区分] smallint DEFAULT 0 NOT NULL,
    [入所者1] smallint DEFAULT 0, [入所者2] smallint DEFAULT 0, [入所者3] smallint DEFAULT 0, [入所者4] smallint DEFAULT 0,
    [入所者5] smallint DEFAULT 0, [換算率] money DEFAULT 0, [入所者区分名] nvarchar(100) DEFAULT '', [対象] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_施設入所者] PRIMARY KEY ([施設番号], [入所者区分])
)
GO
CREATE TABLE [M_施設区分] (
    [施設区分名] nvarchar(100) DEFAULT '', [施設区分] smallint DEFAULT 0 NOT NULL, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_施設区分] PRIMARY KEY ([施設区分])
)
GO
CREATE TABLE [M_施設時間] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [表示] bit DEFAULT 0,
    [時間区分名] nvarchar(100) DEFAULT '', [予算] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_施設時間] PRIMARY KEY ([施設番号], [時間区分])
)
GO
CREATE TABLE [M_施設調理日設定] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [調理日設定] smallint DEFAULT 0,
    [曜日区分] smallint DEFAULT 0 NOT NULL, [適用開始日] nvarchar(8) DEFAULT '' NOT NULL, [適用終了日] nvarchar(8) DEFAULT '',
    [施設名] nvarchar(100) DEFAULT '', [施設略称] nvarchar(100) DEFAULT '', [施設長名] nvarchar(100) DEFAULT '',
    [表示順] smallint DEFAULT 0, [予算基本フラグ] smallint DEFAULT 0, [発注グループ番号] smallint DEFAULT 0,
    [納品日範囲設定] nvarchar(100) DEFAULT '', [納品日指定] smallint DEFAULT 0, [個人主食加味] smallint DEFAULT 0,
    [基準食数] smallint DEFAULT 0, [在庫締日] nvarchar(8) DEFAULT '', [規定食品構成グループ番号] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_施設調理日設定] PRIMARY KEY ([施設番号], [時間区分], [曜日区分], [適用開始日])
)
GO
CREATE TABLE [M_施設調理食数] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [調理形態大分類] smallint DEFAULT 0 NOT NULL, [調理形態小分類] smallint DEFAULT 0 NOT NULL,
    [食数1] smallint DEFAULT 0, [食数2] smallint DEFAULT 0, [食数3] smallint DEFAULT 0, [食数4] smallint DEFAULT 0, [食数5] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_施設調理食数] PRIMARY KEY ([施設番号], [調理形態大分類], [調理形態小分類])
)
GO
CREATE TABLE [M_施設食種] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [表示順] smallint DEFAULT 0, [食種名] nvarchar(100) DEFAULT '', [換算率] money DEFAULT 0, [治療食] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_施設食種] PRIMARY KEY ([施設番号], [食種区分])
)
GO
CREATE TABLE [M_時間区分] (
    [時間区分] smallint DEFAULT 0 NOT NULL, [時間区分略称] nvarchar(100) DEFAULT '', [時間区分名] nvarchar(100) DEFAULT '',
    [時間区分名正式] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_時間区分] PRIMARY KEY ([時間区分])
)
GO
CREATE TABLE [M_材料] (
    [材料区分] smallint DEFAULT 0 NOT NULL, [材料名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_材料] PRIMARY KEY ([材料区分])
)
GO
CREATE TABLE [M_栄養価] (
    [栄養価番号] smallint DEFAULT 0 NOT NULL, [小数桁] smallint DEFAULT 0, [名称] nvarchar(100) DEFAULT '',
    [表示単位] nvarchar(100) DEFAULT '', [略称] nvarchar(100) DEFAULT '', [熱損耗率] money DEFAULT 0,
    [熱損耗番号] smallint DEFAULT 0, [成分表番号] smallint DEFAULT 0, [編集不可] bit DEFAULT 0,
    [主要栄養価用名称] nvarchar(100) DEFAULT '', [略称3文字] nvarchar(100) DEFAULT '',
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_栄養価] PRIMARY KEY ([栄養価番号])
)
GO
CREATE TABLE [M_栄養所要量] (
    [施設番号] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [身体活動レベル] smallint DEFAULT 0, [登録日] nvarchar(8) DEFAULT '',
    [年齢区分] smallint DEFAULT 0, [性別] smallint DEFAULT 0, [栄養価1] money DEFAULT 0, [栄養価2] money DEFAULT 0,
    [栄養価3] money DEFAULT 0, [栄養価4] money DEFAULT 0, [栄養価5] money DEFAULT 0, [栄養価6] money DEFAULT 0,
    [栄養価7] money DEFAULT 0, [栄養価8] money DEFAULT 0, [栄養価9] money DEFAULT 0, [栄養価10] money DEFAULT 0,
    [栄養価11] money DEFAULT 0, [栄養価12] money DEFAULT 0, [栄養価13] money DEFAULT 0, [栄養価14] money DEFAULT 0,
    [栄養価15] money DEFAULT 0, [栄養価16] money DEFAULT 0, [栄養価17] money DEFAULT 0, [栄養価18] money DEFAULT 0,
    [栄養価19] money DEFAULT 0, [栄養価20] money DEFAULT 0, [栄養価21] money DEFAULT 0, [栄養価22] money DEFAULT 0,
    [栄養価23] money DEFAULT 0, [栄養価24] money DEFAULT 0, [栄養価25] money DEFAULT 0, [栄養価26] money DEFAULT 0,
    [栄養価27] money DEFAULT 0, [栄養価28] money DEFAULT 0, [栄養価29] money DEFAULT 0, [栄養価30] money DEFAULT 0,
    [栄養価31] money DEFAULT 0, [栄養価32] money DEFAULT 0, [栄養価33] money DEFAULT 0, [栄養価34] money DEFAULT 0,
    [栄養価35] money DEFAULT 0, [栄養価36] money DEFAULT 0, [栄養価37] money DEFAULT 0, [栄養価38] money DEFAULT 0,
    [栄養価39] money DEFAULT 0, [栄養価40] money DEFAULT 0, [栄養価41] money DEFAULT 0, [栄養価42] money DEFAULT 0,
    [栄養価43] money DEFAULT 0, [栄養価44] money DEFAULT 0, [栄養価45] money DEFAULT 0, [栄養価46] money DEFAULT 0,
    [栄養価47] money DEFAULT 0, [栄養価48] money DEFAULT 0, [栄養価49] money DEFAULT 0, [栄養価50] money DEFAULT 0,
    [栄養価51] money DEFAULT 0, [栄養価52] money DEFAULT 0, [栄養価53] money DEFAULT 0, [栄養価54] money DEFAULT 0, [栄養価55] money DEFAULT 0, [栄養価56] money DEFAULT 0,
    [年齢名] nvarchar(100) DEFAULT '', [人数] smallint DEFAULT 0, [基準値区分] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [M_棟] (
    [名称] nvarchar(100) DEFAULT '', [棟番号] smallint DEFAULT 0 NOT NULL, [施設番号] smallint DEFAULT 0 NOT NULL,
    [部屋番号] smallint DEFAULT 0 NOT NULL, [表示順] smallint DEFAULT 0, [食品構成グループコード] smallint DEFAULT 0,
    [食品構成グループ名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_棟] PRIMARY KEY ([施設番号], [棟番号], [部屋番号])
)
GO
CREATE TABLE [M_検収項目] (
    [検収項目コード] smallint DEFAULT 0 NOT NULL, [検収項目名] nvarchar(100) DEFAULT '', [明細固定文字] nvarchar(100) DEFAULT '',
    [固定文字配置位置区分] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_検収項目] PRIMARY KEY ([検収項目コード])
)
GO
CREATE TABLE [M_検食項目] (
    [行番号] smallint DEFAULT 0 NOT NULL, [料理区分] smallint DEFAULT 0, [検食項目] nvarchar(100) DEFAULT '',
    [検食内容1] nvarchar(100) DEFAULT '', [検食内容2] nvarchar(100) DEFAULT '', [検食内容3] nvarchar(100) DEFAULT '',
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_検食項目] PRIMARY KEY ([行番号])
)
GO
CREATE TABLE [M_業者] (
    [業者略称] nvarchar(100) DEFAULT '', [業者名] nvarchar(100) DEFAULT '', [業者コード] smallint DEFAULT 0 NOT NULL,
    [月] smallint DEFAULT 0, [火] smallint DEFAULT 0, [水] smallint DEFAULT 0, [木] smallint DEFAULT 0,
    [金] smallint DEFAULT 0, [土] smallint DEFAULT 0, [日] smallint DEFAULT 0, [休] smallint DEFAULT 0,
    [電話番号] nvarchar(15) DEFAULT '', [FAX番号] nvarchar(15) DEFAULT '', [郵便番号] nvarchar(8) DEFAULT '',
    [住所] nvarchar(100) DEFAULT '', [担当者名] nvarchar(40) DEFAULT '', [メールアドレス] nvarchar(100) DEFAULT '',
    [備考] nvarchar(40) DEFAULT '',
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_業者] PRIMARY KEY ([業者コード])
)
GO
CREATE TABLE [M_献立原案番号] (
    [献立原案番号] smallint DEFAULT 0 NOT NULL, [献立原案名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_献立原案番号] PRIMARY KEY ([献立原案番号])
)
GO
CREATE TABLE [M_献立枝番] (
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立枝番名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_献立枝番] PRIMARY KEY ([献立枝番])
)
GO
CREATE TABLE [M_産地] (
    [産地略称] nvarchar(100) DEFAULT '', [産地名] nvarchar(100) DEFAULT '', [産地コード] smallint DEFAULT 0 NOT NULL,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_産地] PRIMARY KEY ([産地コード])
)
GO
CREATE TABLE [M_画像管理] (
    [ID] nvarchar(100) DEFAULT '' NOT NULL, [イメージ] image, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_画像管理] PRIMARY KEY ([ID])
)
GO
CREATE TABLE [M_画面帳票] (
    [画面帳票番号] smallint DEFAULT 0 NOT NULL, [画面帳票名] nvarchar(100) DEFAULT '', [表示順序] smallint DEFAULT 0,
    [ファイル名] nvarchar(100) DEFAULT '', [帳票タイトル] nvarchar(100) DEFAULT '', [変更帳票タイトル] nvarchar(100) DEFAULT '',
    [出力栄養価数] smallint DEFAULT 0, [栄養価数] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_画面帳票] PRIMARY KEY ([画面帳票番号])
)
GO
CREATE TABLE [M_疾病] (
    [疾病番号] smallint DEFAULT 0 NOT NULL, [疾病名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_疾病] PRIMARY KEY ([疾病番号])
)
GO
CREATE TABLE [M_熱損耗] (
    [熱損耗番号] smallint DEFAULT 0 NOT NULL, [熱損耗名] nvarchar(100) DEFAULT '', [熱損耗率] money DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_熱損耗] PRIMARY KEY ([熱損耗番号])
)
GO
CREATE TABLE [M_特記事項] (
    [特記事項番号] smallint DEFAULT 0 NOT NULL, [特記事項名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_特記事項] PRIMARY KEY ([特記事項番号])
)
GO
CREATE TABLE [M_発注グループ設定] (
    [発注グループ番号] smallint DEFAULT 0 NOT NULL, [基準食数] smallint DEFAULT 0, [納品日範囲設定] smallint DEFAULT 0,
    [納品日指定] smallint DEFAULT 0, [在庫締日] nvarchar(8) DEFAULT '', [個人主食加味] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_発注グループ設定] PRIMARY KEY ([発注グループ番号])
)
GO
CREATE TABLE [M_複合食品] (
    [食品群] smallint DEFAULT 0 NOT NULL, [食品コード] smallint DEFAULT 0 NOT NULL, [食品枝番] nvarchar(1) DEFAULT '' NOT NULL,
    [構成明細番号] smallint DEFAULT 0 NOT NULL, [構成食品群] smallint DEFAULT 0 NOT NULL, [構成食品コード] smallint DEFAULT 0 NOT NULL,
    [構成食品枝番] nvarchar(1) DEFAULT '' NOT NULL, [製品重量] money DEFAULT 0, [構成分量] money DEFAULT 0,
    [構成比率] money DEFAULT 0, [複合食品区分] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_複合食品] PRIMARY KEY ([食品群], [食品コード], [食品枝番], [構成食品群], [構成食品コード], [構成食品枝番], [構成明細番号])
)
GO
CREATE TABLE [M_調理形態] (
    [調理形態大分類] smallint DEFAULT 0 NOT NULL, [調理形態小分類] smallint DEFAULT 0 NOT NULL, [表示順] smallint DEFAULT 0,
    [調理形態表示名] nvarchar(100) DEFAULT '', [調理形態名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_調理形態] PRIMARY KEY ([調理形態大分類], [調理形態小分類])
)
GO
CREATE TABLE [M_調理形状] (
    [調理形状番号] smallint DEFAULT 0 NOT NULL, [調理形状名] nvarchar(100) DEFAULT '', [調理形状略称] nvarchar(20) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_調理形状] PRIMARY KEY ([調理形状番号])
)
GO
CREATE TABLE [M_週報分類] (
    [週報分類名] nvarchar(100) DEFAULT '', [食品構成コード] smallint DEFAULT 0, [週報分類コード] smallint DEFAULT 0 NOT NULL,
    [パン麺フラグ] smallint DEFAULT 0, [小麦粉製品フラグ] smallint DEFAULT 0, [基準値1] money DEFAULT 0, [基準値2] money DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_週報分類] PRIMARY KEY ([週報分類コード])
)
GO
CREATE TABLE [M_食品] (
    [食品群] smallint DEFAULT 0 NOT NULL, [食品コード] smallint DEFAULT 0 NOT NULL, [食品枝番] nvarchar(1) DEFAULT '' NOT NULL,
    [食品成分群] smallint DEFAULT 0, [食品成分コード] smallint DEFAULT 0, [食品成分枝番] nvarchar(1) DEFAULT '',
    [週報用食品名] nvarchar(100) DEFAULT '', [献立表用食品名] nvarchar(100) DEFAULT '', [呼び名] nvarchar(100) DEFAULT '',
    [ひらがな] nvarchar(100) DEFAULT '', [規格] nvarchar(100) DEFAULT '', [管理コード] nvarchar(20) DEFAULT '',
    [週報分類コード] smallint DEFAULT 0, [食品構成コード] smallint DEFAULT 0, [支払分類コード] smallint DEFAULT 0,
    [6つの基礎食品] smallint DEFAULT 0, [産地コード] smallint DEFAULT 0, [単位1] nvarchar(10) DEFAULT '',
    [単位2] nvarchar(10) DEFAULT '', [単位3] nvarchar(10) DEFAULT '', [単位4] nvarchar(10) DEFAULT '',
    [換算1] money DEFAULT 0, [換算2] money DEFAULT 0, [換算3] money DEFAULT 0, [換算4] money DEFAULT 0,
    [単価1] money DEFAULT 0, [単価2] money DEFAULT 0, [単価3] money DEFAULT 0, [単価4] money DEFAULT 0,
    [ロット単位1] nvarchar(10) DEFAULT '', [ロット単位2] nvarchar(10) DEFAULT '', [ロット単位3] nvarchar(10) DEFAULT '',
    [ロット単位4] nvarchar(10) DEFAULT '', [ロット換算1] money DEFAULT 0, [ロット換算2] money DEFAULT 0, [ロット換算3] money DEFAULT 0,
    [ロット換算4] money DEFAULT 0, [ロット単価1] money DEFAULT 0, [ロット単価2] money DEFAULT 0, [ロット単価3] money DEFAULT 0,
    [ロット単価4] money DEFAULT 0, [発注業者コード] smallint DEFAULT 0, [発注業者グループ] smallint DEFAULT 0, [発注単位] smallint DEFAULT 0,
    [発注まるめ] smallint DEFAULT 0, [発注まるめ桁] smallint DEFAULT 0, [発注区分] smallint DEFAULT 0, [課税区分] smallint DEFAULT 0,
    [消費税率区分] smallint DEFAULT 0, [納品日指定] smallint DEFAULT 0, [納品日区分] smallint DEFAULT 0, [納品時刻区分] smallint DEFAULT 0,
    [納品時刻時] smallint DEFAULT 0, [小麦粉フラグ] smallint DEFAULT 0, [穀類フラグ] smallint DEFAULT 0,
    [保存食日誌フラグ] smallint DEFAULT 0, [お気に入りフラグ] smallint DEFAULT 0, [廃棄率] money DEFAULT 0, [戻し率] money DEFAULT 0,
    [納品時刻分] smallint DEFAULT 0, [在庫区分] smallint DEFAULT 0, [糖尿区分] smallint DEFAULT 0, [腎臓区分] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', [納品日時刻時] smallint DEFAULT 0,
    [納品日時刻分] smallint DEFAULT 0, CONSTRAINT [PK_M_食品] PRIMARY KEY ([食品群], [食品コード], [食品枝番])
)
GO
CREATE TABLE [M_食品群] (
    [食品群] smallint DEFAULT 0 NOT NULL, [食品群名] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_食品群] PRIMARY KEY ([食品群])
)
GO
CREATE TABLE [M_食品成分] (
    [食品成分群] smallint DEFAULT 0 NOT NULL, [食品成分コード] smallint DEFAULT 0 NOT NULL,
    [食品成分枝番] nvarchar(1) DEFAULT '' NOT NULL, [食品名] nvarchar(100) DEFAULT '', [成分表フラグ] smallint DEFAULT 0,
    [栄養価1] money DEFAULT 0, [栄養価2] money DEFAULT 0, [栄養価3] money DEFAULT 0, [栄養価4] money DEFAULT 0,
    [栄養価5] money DEFAULT 0, [栄養価6] money DEFAULT 0, [栄養価7] money DEFAULT 0, [栄養価8] money DEFAULT 0,
    [栄養価9] money DEFAULT 0, [栄養価10] money DEFAULT 0, [栄養価11] money DEFAULT 0, [栄養価12] money DEFAULT 0,
    [栄養価13] money DEFAULT 0, [栄養価14] money DEFAULT 0, [栄養価15] money DEFAULT 0, [栄養価16] money DEFAULT 0,
    [栄養価17] money DEFAULT 0, [栄養価18] money DEFAULT 0, [栄養価19] money DEFAULT 0, [栄養価20] money DEFAULT 0,
    [栄養価21] money DEFAULT 0, [栄養価22] money DEFAULT 0, [栄養価23] money DEFAULT 0, [栄養価24] money DEFAULT 0,
    [栄養価25] money DEFAULT 0, [栄養価26] money DEFAULT 0, [栄養価27] money DEFAULT 0, [栄養価28] money DEFAULT 0,
    [栄養価29] money DEFAULT 0, [栄養価30] money DEFAULT 0, [栄養価31] money DEFAULT 0, [栄養価32] money DEFAULT 0,
    [栄養価33] money DEFAULT 0, [栄養価34] money DEFAULT 0, [栄養価35] money DEFAULT 0, [栄養価36] money DEFAULT 0,
    [栄養価37] money DEFAULT 0, [栄養価38] money DEFAULT 0, [栄養価39] money DEFAULT 0, [栄養価40] money DEFAULT 0,
    [栄養価41] money DEFAULT 0, [栄養価42] money DEFAULT 0, [栄養価43] money DEFAULT 0, [栄養価44] money DEFAULT 0,
    [栄養価45] money DEFAULT 0, [栄養価46] money DEFAULT 0, [栄養価47] money DEFAULT 0, [栄養価48] money DEFAULT 0,
    [栄養価49] money DEFAULT 0, [栄養価50] money DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', [小分類コード] smallint DEFAULT 0,
    [栄養価51] money DEFAULT 0, [栄養価52] money DEFAULT 0, [栄養価53] money DEFAULT 0, [栄養価54] money DEFAULT 0,
    [栄養価55] money DEFAULT 0, [栄養価56] money DEFAULT 0,
    CONSTRAINT [PK_M_食品成分] PRIMARY KEY ([食品成分群], [食品成分コード], [食品成分枝番])
)
GO
CREATE TABLE [M_食品業者割当] (
    [食品群] smallint DEFAULT 0 NOT NULL, [食品コード] smallint DEFAULT 0 NOT NULL, [食品枝番] nvarchar(1) DEFAULT '' NOT NULL,
    [発注グループ番号] smallint DEFAULT 0 NOT NULL, [業者コード] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_食品業者割当] PRIMARY KEY ([食品群], [食品コード], [食品枝番], [発注グループ番号])
)
GO
CREATE TABLE [M_食品構成] (
    [食品構成名] nvarchar(100) DEFAULT '', [食品構成グループコード] smallint DEFAULT 0 NOT NULL,
    [食品構成コード] smallint DEFAULT 0 NOT NULL, [基準値1] money DEFAULT 0, [基準値2] money DEFAULT 0, [基準値3] money DEFAULT 0,
    [基準値4] money DEFAULT 0, [基準値5] money DEFAULT 0, [基準値6] money DEFAULT 0, [基準値7] money DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_食品構成] PRIMARY KEY ([食品構成グループコード], [食品構成コード])
)
GO
CREATE TABLE [M_食品構成グループ] (
    [食品構成グループコード] smallint DEFAULT 0 NOT NULL, [食品構成グループ名] nvarchar(100) DEFAULT '',
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_M_食品構成グループ] PRIMARY KEY ([食品構成グループコード])
)
GO
CREATE TABLE [M_食品構成分類] (
    [食品構成名称] nvarchar(100) DEFAULT '', [食品構成コード] smallint DEFAULT 0, [グループコード] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [M_食品構成割当] (
    [食品群] smallint DEFAULT 0 NOT NULL, [食品コード] smallint DEFAULT 0 NOT NULL, [食品枝番] nvarchar(1) DEFAULT '' NOT NULL,
    [食品構成グループコード] smallint DEFAULT 0 NOT NULL, [食品構成コード] smallint DEFAULT 0, [可食量比率] money DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_食品構成割当] PRIMARY KEY ([食品構成グループコード], [食品群], [食品コード], [食品枝番])
)
GO
CREATE TABLE [M_食品構成基準値] (
    [施設番号] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [食品構成グループコード] smallint DEFAULT 0,
    [食品構成コード] smallint DEFAULT 0, [食品構成名] nvarchar(100) DEFAULT '', [基準値] nvarchar(100) DEFAULT '',
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [M_食品構成小分類] (
    [小分類コード] smallint DEFAULT 0 NOT NULL, [小分類名称] nvarchar(100) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_食品構成小分類] PRIMARY KEY ([小分類コード])
)
GO
CREATE TABLE [M_食品構成荷重平均基本マスタ] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [食品構成グループコード] smallint DEFAULT 0 NOT NULL,
    [食品構成コード] smallint DEFAULT 0 NOT NULL, [栄養価1] money DEFAULT 0, [栄養価2] money DEFAULT 0, [栄養価3] money DEFAULT 0,
    [栄養価4] money DEFAULT 0, [栄養価5] money DEFAULT 0, [栄養価6] money DEFAULT 0, [栄養価7] money DEFAULT 0,
    [栄養価8] money DEFAULT 0, [栄養価9] money DEFAULT 0, [栄養価10] money DEFAULT 0, [栄養価11] money DEFAULT 0,
    [栄養価12] money DEFAULT 0, [栄養価13] money DEFAULT 0, [栄養価14] money DEFAULT 0, [栄養価15] money DEFAULT 0,
    [栄養価16] money DEFAULT 0, [栄養価17] money DEFAULT 0, [栄養価18] money DEFAULT 0, [栄養価19] money DEFAULT 0,
    [栄養価20] money DEFAULT 0, [栄養価21] money DEFAULT 0, [栄養価22] money DEFAULT 0, [栄養価23] money DEFAULT 0,
    [栄養価24] money DEFAULT 0, [栄養価25] money DEFAULT 0, [栄養価26] money DEFAULT 0, [栄養価27] money DEFAULT 0,
    [栄養価28] money DEFAULT 0, [栄養価29] money DEFAULT 0, [栄養価30] money DEFAULT 0, [栄養価31] money DEFAULT 0,
    [栄養価32] money DEFAULT 0, [栄養価33] money DEFAULT 0, [栄養価34] money DEFAULT 0, [栄養価35] money DEFAULT 0,
    [栄養価36] money DEFAULT 0, [栄養価37] money DEFAULT 0, [栄養価38] money DEFAULT 0, [栄養価39] money DEFAULT 0,
    [栄養価40] money DEFAULT 0, [栄養価41] money DEFAULT 0, [栄養価42] money DEFAULT 0, [栄養価43] money DEFAULT 0,
    [栄養価44] money DEFAULT 0, [栄養価45] money DEFAULT 0, [栄養価46] money DEFAULT 0, [栄養価47] money DEFAULT 0,
    [栄養価48] money DEFAULT 0, [栄養価49] money DEFAULT 0, [栄養価50] money DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [栄養価51] money DEFAULT 0, [栄養価52] money DEFAULT 0, [栄養価53] money DEFAULT 0, [栄養価54] money DEFAULT 0, [栄養価55] money DEFAULT 0, [栄養価56] money DEFAULT 0,
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_食品構成荷重平均基本マスタ] PRIMARY KEY ([施設番号], [食品構成グループコード], [食品構成コード])
)
GO
CREATE TABLE [M_食数設定区分] (
    [設定区分] smallint DEFAULT 0 NOT NULL, [設定区分名] nvarchar(50) DEFAULT '', [職員フラグ] bit DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_食数設定区分] PRIMARY KEY ([設定区分])
)
GO
CREATE TABLE [M_食種] (
    [食種区分] smallint DEFAULT 0 NOT NULL, [食種略称] nvarchar(100) DEFAULT '', [食種名] nvarchar(100) DEFAULT '',
    [治療食] smallint DEFAULT 0, [ソート順] smallint DEFAULT 0, [食種番号] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_M_食種] PRIMARY KEY ([食種区分])
)
GO
CREATE TABLE [T_ステータス管理] (
    [施設番号] smallint DEFAULT 0, [献立原案番号] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [料理番号] smallint DEFAULT 0, [食品群] smallint DEFAULT 0, [食品コード] smallint DEFAULT 0,
    [ユーザー名] nvarchar(100) DEFAULT '', [テーブル名] nvarchar(100) DEFAULT '', [調理形態大分類] smallint DEFAULT 0,
    [調理形態小分類] smallint DEFAULT 0, [個人コード] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [T_個人履歴] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [個人コード] smallint DEFAULT 0 NOT NULL, [変更日] nvarchar(8) DEFAULT '' NOT NULL,
    [時間区分] smallint DEFAULT 0 NOT NULL, [個人処理区分] smallint DEFAULT 0 NOT NULL, [棟番号] smallint DEFAULT 0,
    [部屋番号] smallint DEFAULT 0, [入所者区分] smallint DEFAULT 0, [身体活動レベル] smallint DEFAULT 0, [疾病番号] smallint DEFAULT 0,
    [食種区分] smallint DEFAULT 0, [調理形状番号] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [給食曜日] nvarchar(7) DEFAULT '', [給食時間] nvarchar(7) DEFAULT '',
    [調理形態大分類朝] smallint DEFAULT 0, [調理形態小分類朝] smallint DEFAULT 0, [料理番号朝] smallint DEFAULT 0, [特記事項朝] nvarchar(36) DEFAULT '',
    [調理形態大分類昼] smallint DEFAULT 0, [調理形態小分類昼] smallint DEFAULT 0, [料理番号昼] smallint DEFAULT 0, [特記事項昼] nvarchar(36) DEFAULT '',
    [調理形態大分類夕] smallint DEFAULT 0, [調理形態小分類夕] smallint DEFAULT 0, [料理番号夕] smallint DEFAULT 0, [特記事項夕] nvarchar(36) DEFAULT '',
    [特記事項1] nvarchar(36) DEFAULT '', [特記事項2] nvarchar(36) DEFAULT '', [特記事項3] nvarchar(36) DEFAULT '',
    [特記事項4] nvarchar(36) DEFAULT '', [特記事項5] nvarchar(36) DEFAULT '', [特記事項6] nvarchar(36) DEFAULT '',
    [アレルギー項目コード1] smallint DEFAULT 0, [アレルギー項目コード2] smallint DEFAULT 0, [アレルギー項目コード3] smallint DEFAULT 0,
    [アレルギー項目コード4] smallint DEFAULT 0, [アレルギー項目コード5] smallint DEFAULT 0, [アレルギー項目コード6] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_個人履歴] PRIMARY KEY ([施設番号], [個人コード], [変更日], [時間区分], [個人処理区分])
)
GO
CREATE TABLE [T_在庫] (
    [食品群] smallint DEFAULT 0 NOT NULL, [食品コード] smallint DEFAULT 0 NOT NULL, [食品枝番] nvarchar(1) DEFAULT '' NOT NULL,
    [在庫単位] nvarchar(100) DEFAULT '', [在庫量g] money DEFAULT 0, [備考] nvarchar(1000) DEFAULT '',
    [年月日] nvarchar(8) DEFAULT '' NOT NULL, [発注集計グループ] smallint DEFAULT 0, [在庫量] money DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_在庫] PRIMARY KEY ([食品群], [食品コード], [食品枝番], [年月日])
)
GO
CREATE TABLE [T_献立カレンダー] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立日] nvarchar(8) DEFAULT '' NOT NULL, [実施フラグ] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_献立カレンダー] PRIMARY KEY ([施設番号], [食種区分], [献立枝番], [献立日])
)
GO
CREATE TABLE [T_献立メモ] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立日] nvarchar(8) DEFAULT '' NOT NULL, [行事メモ] nvarchar(1000) DEFAULT '',
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_献立メモ] PRIMARY KEY ([施設番号], [時間区分], [食種区分], [献立枝番], [献立日])
)
GO
CREATE TABLE [T_献立予定] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立日] nvarchar(8) DEFAULT '' NOT NULL, [料理数] smallint DEFAULT 0,
    [イメージファイル] nvarchar(100) DEFAULT '', [実施フラグ] bit DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_T_献立予定] PRIMARY KEY ([施設番号], [時間区分], [食種区分], [献立枝番], [献立日])
)
GO
CREATE TABLE [T_献立予定料理] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立日] nvarchar(8) DEFAULT '' NOT NULL, [料理番号] smallint DEFAULT 0 NOT NULL,
    [明細数] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0, [調理形態小分類] smallint DEFAULT 0,
    [料理名] nvarchar(50) DEFAULT '', [料理名かな] nvarchar(100) DEFAULT '', [調理指示] nvarchar(1000) DEFAULT '',
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '', [明細番号] smallint DEFAULT 0,
    [食品群] smallint DEFAULT 0, [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT '', [食数1] smallint DEFAULT 0,
    [食数2] smallint DEFAULT 0, [食数3] smallint DEFAULT 0, [食数4] smallint DEFAULT 0, [食数5] smallint DEFAULT 0,
    [調理日設定] smallint DEFAULT 0, [調理時間区分] smallint DEFAULT 0, [料理連番] money DEFAULT 0, [一人分量単位] smallint DEFAULT 0,
    [一人分量1] money DEFAULT 0, [一人分量g1] money DEFAULT 0, [使用量g1] money DEFAULT 0, [使用量g2] money DEFAULT 0,
    [使用量g3] money DEFAULT 0, [使用量g4] money DEFAULT 0, [使用量g5] money DEFAULT 0, [人数1] smallint DEFAULT 0,
    [人数2] smallint DEFAULT 0, [人数3] smallint DEFAULT 0, [人数4] smallint DEFAULT 0, [人数5] smallint DEFAULT 0,
    [個人主食料理番号] smallint DEFAULT 0, [熱損耗フラグ] bit DEFAULT 0, [切り方コード] smallint DEFAULT 0,
    [料理毎食数設定フラグ] smallint DEFAULT 0,
    CONSTRAINT [PK_T_献立予定料理] PRIMARY KEY ([施設番号], [時間区分], [食種区分], [献立枝番], [献立日], [料理番号])
)
GO
CREATE TABLE [T_献立予定食品] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立日] nvarchar(8) DEFAULT '' NOT NULL, [連番] smallint DEFAULT 0 NOT NULL,
    [個付番号] smallint DEFAULT 0 NOT NULL, [料理番号] smallint DEFAULT 0, [個付フラグ] bit DEFAULT 0,
    [個付内容量] money DEFAULT 0, [食品群] smallint DEFAULT 0, [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT '',
    [一人分量単位] smallint DEFAULT 0, [使用量単位] smallint DEFAULT 0, [一人分量1] money DEFAULT 0, [一人分量g1] money DEFAULT 0,
    [使用量1] money DEFAULT 0, [一人分量2] money DEFAULT 0, [一人分量g2] money DEFAULT 0, [使用量2] money DEFAULT 0,
    [使用量単価] money DEFAULT 0, [熱損耗フラグ] bit DEFAULT 0, [切り方コード] smallint DEFAULT 0, [納品日] nvarchar(8) DEFAULT '',
    [納品時刻] nvarchar(4) DEFAULT '', [発注量] money DEFAULT 0, [発注量単位] money DEFAULT 0, [発注量単価] money DEFAULT 0,
    [発注業者コード] smallint DEFAULT 0, [編集発注量] money DEFAULT 0, [産地コード] smallint DEFAULT 0,
    [備考] nvarchar(1000) DEFAULT '', [一括合算] smallint DEFAULT 0, [発注グループ年] nvarchar(4) DEFAULT '',
    [発注グループ番号] smallint DEFAULT 0, [発注登録区分] smallint DEFAULT 0, [購入実績フラグ] smallint DEFAULT 0,
    [ステータス] smallint DEFAULT 0, [料理内表示番号] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', [使用日] nvarchar(8) DEFAULT '', [納品量単位] smallint DEFAULT 0, [納品量] money DEFAULT 0,
    [納品量2] money DEFAULT 0, [納品量3] money DEFAULT 0, [納品量4] money DEFAULT 0, [納品量5] money DEFAULT 0,
    [ロット番号] smallint DEFAULT 0 NOT NULL, [発注量g] money DEFAULT 0, [発注量g2] money DEFAULT 0, [発注量g3] money DEFAULT 0,
    [発注量g4] money DEFAULT 0, [発注量g5] money DEFAULT 0, [発注量2] money DEFAULT 0, [発注量3] money DEFAULT 0,
    [発注量4] money DEFAULT 0, [発注量5] money DEFAULT 0, [納品単価] money DEFAULT 0, [納品業者コード] smallint DEFAULT 0,
    [納品産地コード] smallint DEFAULT 0, [使用量3] money DEFAULT 0, [使用量4] money DEFAULT 0, [使用量5] money DEFAULT 0,
    [在庫使用量] money DEFAULT 0, [使用時間区分] smallint DEFAULT 0,
    CONSTRAINT [PK_T_献立予定食品] PRIMARY KEY ([施設番号], [時間区分], [食種区分], [献立枝番], [献立日], [連番], [個付番号], [ロット番号])
)
GO
CREATE TABLE [T_献立基本] (
    [献立原案番号] smallint DEFAULT 0 NOT NULL, [献立年月] nvarchar(6) DEFAULT '' NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL,
    [食種区分] smallint DEFAULT 0 NOT NULL, [献立枝番] smallint DEFAULT 0 NOT NULL, [献立番号] smallint DEFAULT 0 NOT NULL,
    [料理数] smallint DEFAULT 0, [反映年月日] nvarchar(8) DEFAULT '', [イメージファイル] nvarchar(100) DEFAULT '',
    [反映年月日1] nvarchar(8) DEFAULT '', [反映年月日2] nvarchar(8) DEFAULT '', [反映年月日3] nvarchar(8) DEFAULT '',
    [反映年月日4] nvarchar(8) DEFAULT '', [反映年月日5] nvarchar(8) DEFAULT '', [反映年月日6] nvarchar(8) DEFAULT '',
    [反映年月日7] nvarchar(8) DEFAULT '', [反映年月日8] nvarchar(8) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_献立基本] PRIMARY KEY ([献立原案番号], [献立年月], [時間区分], [食種区分], [献立枝番], [献立番号])
)
GO
CREATE TABLE [T_献立基本メモ] (
    [献立原案番号] smallint DEFAULT 0 NOT NULL, [献立年月] nvarchar(6) DEFAULT '' NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL,
    [食種区分] smallint DEFAULT 0 NOT NULL, [献立枝番] smallint DEFAULT 0 NOT NULL, [献立番号] smallint DEFAULT 0 NOT NULL,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_献立基本メモ] PRIMARY KEY ([献立原案番号], [献立年月], [時間区分], [食種区分], [献立枝番], [献立番号])
)
GO
CREATE TABLE [T_献立基本基準食数リンク] (
    [献立原案番号] smallint DEFAULT 0 NOT NULL, [施設番号] smallint DEFAULT 0 NOT NULL, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', CONSTRAINT [PK_T_献立基本基準食数リンク] PRIMARY KEY ([献立原案番号], [施設番号])
)
GO
CREATE TABLE [T_献立基本料理] (
    [献立原案番号] smallint DEFAULT 0 NOT NULL, [献立年月] nvarchar(6) DEFAULT '' NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL,
    [食種区分] smallint DEFAULT 0 NOT NULL, [献立枝番] smallint DEFAULT 0 NOT NULL, [献立番号] smallint DEFAULT 0 NOT NULL,
    [料理番号] smallint DEFAULT 0 NOT NULL, [明細数] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0,
    [調理形態小分類] smallint DEFAULT 0, [料理名] nvarchar(50) DEFAULT '', [料理名かな] nvarchar(100) DEFAULT '',
    [調理指示] nvarchar(1000) DEFAULT '', [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    [食数1] smallint DEFAULT 0, [食数2] smallint DEFAULT 0, [食数3] smallint DEFAULT 0,
    [食数4] smallint DEFAULT 0, [食数5] smallint DEFAULT 0, [料理毎食数設定フラグ] smallint DEFAULT 0,
    CONSTRAINT [PK_T_献立基本料理] PRIMARY KEY ([献立原案番号], [献立年月], [時間区分], [食種区分], [献立枝番], [献立番号], [料理番号])
)
GO
CREATE TABLE [T_献立基本食品] (
    [献立原案番号] smallint DEFAULT 0 NOT NULL, [献立年月] nvarchar(6) DEFAULT '' NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL,
    [食種区分] smallint DEFAULT 0 NOT NULL, [献立枝番] smallint DEFAULT 0 NOT NULL, [献立番号] smallint DEFAULT 0 NOT NULL,
    [連番] smallint DEFAULT 0 NOT NULL, [個付番号] smallint DEFAULT 0, [料理番号] smallint DEFAULT 0, [個付フラグ] bit DEFAULT 0,
    [個付内容量] money DEFAULT 0, [食品群] smallint DEFAULT 0, [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT '',
    [一人分量単位] smallint DEFAULT 0, [使用量単位] smallint DEFAULT 0, [一人分量1] money DEFAULT 0, [一人分量g1] money DEFAULT 0,
    [一人分量2] money DEFAULT 0, [一人分量g2] money DEFAULT 0, [一人分量3] money DEFAULT 0, [一人分量g3] money DEFAULT 0,
    [一人分量4] money DEFAULT 0, [一人分量g4] money DEFAULT 0, [一人分量5] money DEFAULT 0, [一人分量g5] money DEFAULT 0,
    [単価] money DEFAULT 0, [業者コード] smallint DEFAULT 0, [熱損耗フラグ] bit DEFAULT 0, [切り方コード] smallint DEFAULT 0,
    [料理内表示番号] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_献立基本食品] PRIMARY KEY ([献立原案番号], [献立年月], [時間区分], [食種区分], [献立枝番], [献立番号], [連番])
)
GO
CREATE TABLE [T_献立実績] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立日] nvarchar(8) DEFAULT '' NOT NULL, [料理数] smallint DEFAULT 0,
    [イメージファイル] nvarchar(100) DEFAULT '', [献立区分] smallint DEFAULT 0, [天気] nvarchar(100) DEFAULT '',
    [気温1] nvarchar(100) DEFAULT '', [気温2] nvarchar(100) DEFAULT '', [湿度1] nvarchar(100) DEFAULT '',
    [湿度2] nvarchar(100) DEFAULT '', [残菜量1] nvarchar(100) DEFAULT '', [残菜量2] nvarchar(100) DEFAULT '',
    [残菜量3] nvarchar(100) DEFAULT '', [冷蔵庫温度1] nvarchar(100) DEFAULT '', [冷蔵庫温度2] nvarchar(100) DEFAULT '',
    [冷凍庫温度1] nvarchar(100) DEFAULT '', [冷凍庫温度2] nvarchar(100) DEFAULT '', [保冷庫温度1] nvarchar(100) DEFAULT '',
    [保冷庫温度2] nvarchar(100) DEFAULT '', [牛乳保管庫温度1] nvarchar(100) DEFAULT '', [牛乳保管庫温度2] nvarchar(100) DEFAULT '',
    [食材保管庫温度1] nvarchar(100) DEFAULT '', [食材保管庫温度2] nvarchar(100) DEFAULT '', [残留塩素1] nvarchar(100) DEFAULT '',
    [残留塩素2] nvarchar(100) DEFAULT '', [午前作業終了時] nvarchar(100) DEFAULT '', [午前作業終了分] nvarchar(100) DEFAULT '',
    [午後作業終了時] nvarchar(100) DEFAULT '', [午後作業終了分] nvarchar(100) DEFAULT '', [実績登録フラグ] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_献立実績] PRIMARY KEY ([施設番号], [時間区分], [食種区分], [献立枝番], [献立日])
)
GO
CREATE TABLE [T_献立実績料理] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立日] nvarchar(8) DEFAULT '' NOT NULL, [料理番号] smallint DEFAULT 0 NOT NULL,
    [明細数] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0, [調理形態小分類] smallint DEFAULT 0,
    [料理名] nvarchar(50) DEFAULT '', [料理名かな] nvarchar(100) DEFAULT '', [調理指示] nvarchar(1000) DEFAULT '',
    [残食量] money DEFAULT 0, [出来上がり重量] money DEFAULT 0, [残食率] money DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_献立実績料理] PRIMARY KEY ([施設番号], [時間区分], [食種区分], [献立枝番], [献立日], [料理番号])
)
GO
CREATE TABLE [T_献立実績食品] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [献立日] nvarchar(8) DEFAULT '' NOT NULL, [連番] smallint DEFAULT 0 NOT NULL,
    [個付番号] smallint DEFAULT 0 NOT NULL, [料理番号] smallint DEFAULT 0, [個付フラグ] bit DEFAULT 0,
    [個付内容量] money DEFAULT 0, [食品群] smallint DEFAULT 0, [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT '',
    [一人分量単位] smallint DEFAULT 0, [使用量単位] smallint DEFAULT 0, [一人分量1] money DEFAULT 0, [一人分量g1] money DEFAULT 0,
    [使用量1] money DEFAULT 0, [一人分量2] money DEFAULT 0, [一人分量g2] money DEFAULT 0, [使用量2] money DEFAULT 0,
    [熱損耗フラグ] bit DEFAULT 0, [切り方コード] smallint DEFAULT 0, [産地コード] smallint DEFAULT 0, [納品量] money DEFAULT 0,
    [納品量単位] smallint DEFAULT 0, [納品単価] money DEFAULT 0, [納品業者コード] smallint DEFAULT 0,
    [予定連番] nvarchar(100) DEFAULT '', [料理内表示番号] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '',
    [更新日付] nvarchar(14) DEFAULT '', [明細番号] smallint DEFAULT 0, [使用量3] money DEFAULT 0,
    [使用量4] money DEFAULT 0, [使用量5] money DEFAULT 0, [使用量単価] money DEFAULT 0, [料理数] smallint DEFAULT 0,
    [明細数] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0, [調理形態小分類] smallint DEFAULT 0,
    CONSTRAINT [PK_T_献立実績食品] PRIMARY KEY ([施設番号], [時間区分], [食種区分], [献立枝番], [献立日], [連番], [個付番号])
)
GO
CREATE TABLE [T_発注] (
    [施設番号] smallint DEFAULT 0, [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [献立日] nvarchar(8) DEFAULT '', [連番] smallint DEFAULT 0, [個付番号] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [T_食品構成] (
    [食品構成コード] smallint DEFAULT 0, [グループコード] smallint DEFAULT 0, [小分類コード] smallint DEFAULT 0,
    [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [T_食数予定] (
    [施設番号] smallint DEFAULT 0, [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [献立日] nvarchar(8) DEFAULT '', [人数] smallint DEFAULT 0, [学年番号] smallint DEFAULT 0, [クラス番号] smallint DEFAULT 0,
    [設定区分] smallint DEFAULT 0, [牛乳のみ] smallint DEFAULT 0, [牛乳なし] smallint DEFAULT 0, [食種番号] smallint DEFAULT 0,
    [性別] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [T_食数基本] (
    [施設番号] smallint DEFAULT 0 NOT NULL, [時間区分] smallint DEFAULT 0 NOT NULL, [食種区分] smallint DEFAULT 0 NOT NULL,
    [献立枝番] smallint DEFAULT 0 NOT NULL, [適応開始日] nvarchar(8) DEFAULT '' NOT NULL, [学年番号] smallint DEFAULT 0 NOT NULL,
    [クラス番号] smallint DEFAULT 0 NOT NULL, [設定区分] smallint DEFAULT 0 NOT NULL, [曜日区分] smallint DEFAULT 0 NOT NULL,
    [人数] smallint DEFAULT 0, [食種番号] smallint DEFAULT 0, [性別] smallint DEFAULT 0, [年月日] nvarchar(8) DEFAULT '',
    [牛乳のみ] smallint DEFAULT 0, [牛乳なし] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT '',
    CONSTRAINT [PK_T_食数基本] PRIMARY KEY ([施設番号], [適応開始日], [時間区分], [食種区分], [献立枝番], [設定区分], [曜日区分], [学年番号], [クラス番号])
)
GO
CREATE TABLE [T_食数実績] (
    [施設番号] smallint DEFAULT 0, [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [献立日] nvarchar(8) DEFAULT '', [人数] smallint DEFAULT 0, [牛乳のみ] smallint DEFAULT 0, [牛乳なし] smallint DEFAULT 0,
    [食種番号] smallint DEFAULT 0, [学年番号] smallint DEFAULT 0, [クラス番号] smallint DEFAULT 0, [設定区分] smallint DEFAULT 0,
    [性別] smallint DEFAULT 0, [更新ユーザー名] nvarchar(30) DEFAULT '', [更新日付] nvarchar(14) DEFAULT ''
)
GO
CREATE TABLE [W_使用量計算] (
    [施設番号] smallint DEFAULT 0, [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [献立日] nvarchar(8) DEFAULT '', [連番] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0,
    [調理形態小分類] smallint DEFAULT 0, [料理番号] smallint DEFAULT 0, [料理名] nvarchar(50) DEFAULT '', [食品群] smallint DEFAULT 0,
    [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT '', [一人分量単位] smallint DEFAULT 0, [一人分量] money DEFAULT 0,
    [一人分量g] money DEFAULT 0, [使用量単位] smallint DEFAULT 0, [合計使用量] money DEFAULT 0, [合計使用量g] money DEFAULT 0,
    [使用量g1] money DEFAULT 0, [使用量g2] money DEFAULT 0, [使用量g3] money DEFAULT 0, [使用量g4] money DEFAULT 0,
    [使用量g5] money DEFAULT 0, [人数1] smallint DEFAULT 0, [人数2] smallint DEFAULT 0, [人数3] smallint DEFAULT 0,
    [人数4] smallint DEFAULT 0, [人数5] smallint DEFAULT 0, [個人主食料理番号] smallint DEFAULT 0, [料理内表示番号] smallint DEFAULT 0,
    [発注登録区分] smallint DEFAULT 0, [献立料理番号] smallint DEFAULT 0, [使用日] nvarchar(8) DEFAULT '',
    [使用時間区分] smallint DEFAULT 0, [熱損耗フラグ] bit DEFAULT 0, [切り方コード] smallint DEFAULT 0
)
GO
CREATE TABLE [W_使用量計算２] (
    [施設番号] smallint DEFAULT 0, [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [献立日] nvarchar(8) DEFAULT '', [連番] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0,
    [調理形態小分類] smallint DEFAULT 0, [料理番号] smallint DEFAULT 0, [料理名] nvarchar(50) DEFAULT '', [食品群] smallint DEFAULT 0,
    [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT '', [一人分量単位] smallint DEFAULT 0, [一人分量] money DEFAULT 0,
    [一人分量g] money DEFAULT 0, [使用量単位] smallint DEFAULT 0, [合計使用量] money DEFAULT 0, [合計使用量g] money DEFAULT 0,
    [使用量g1] money DEFAULT 0, [使用量g2] money DEFAULT 0, [使用量g3] money DEFAULT 0, [使用量g4] money DEFAULT 0,
    [使用量g5] money DEFAULT 0, [人数1] smallint DEFAULT 0, [人数2] smallint DEFAULT 0, [人数3] smallint DEFAULT 0,
    [人数4] smallint DEFAULT 0, [人数5] smallint DEFAULT 0, [個人主食料理番号] smallint DEFAULT 0, [料理内表示番号] smallint DEFAULT 0,
    [発注登録区分] smallint DEFAULT 0, [献立料理番号] smallint DEFAULT 0, [使用日] nvarchar(8) DEFAULT '',
    [使用時間区分] smallint DEFAULT 0, [熱損耗フラグ] bit DEFAULT 0, [切り方コード] smallint DEFAULT 0,
    [集計用連番] smallint DEFAULT 0, [調理形態表示順] smallint DEFAULT 0,
    CONSTRAINT [PK_W_使用量計算２] PRIMARY KEY ([施設番号], [時間区分], [食種区分], [献立枝番], [献立日], [連番])
)
GO
CREATE TABLE [W_個人献立] (
    [施設番号] smallint DEFAULT 0, [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0, [献立枝番] smallint DEFAULT 0,
    [献立日] nvarchar(8) DEFAULT '', [個人コード] smallint DEFAULT 0, [棟番号] smallint DEFAULT 0, [部屋番号] smallint DEFAULT 0,
    [入所者区分] smallint DEFAULT 0, [身体活動レベル] smallint DEFAULT 0, [調理形状番号] smallint DEFAULT 0,
    [調理形態大分類] smallint DEFAULT 0, [調理形態小分類] smallint DEFAULT 0, [料理番号] smallint DEFAULT 0,
    [主食特記事項] nvarchar(36) DEFAULT '', [特記事項1] nvarchar(36) DEFAULT '', [特記事項2] nvarchar(36) DEFAULT '',
    [特記事項3] nvarchar(36) DEFAULT '', [特記事項4] nvarchar(36) DEFAULT '', [特記事項5] nvarchar(36) DEFAULT '',
    [特記事項6] nvarchar(36) DEFAULT '', [アレルギー項目コード1] smallint DEFAULT 0, [アレルギー項目コード2] smallint DEFAULT 0,
    [アレルギー項目コード3] smallint DEFAULT 0, [アレルギー項目コード4] smallint DEFAULT 0, [アレルギー項目コード5] smallint DEFAULT 0,
    [アレルギー項目コード6] smallint DEFAULT 0
)
GO
CREATE TABLE [W_在庫集計] (
    [年月日] nvarchar(8) DEFAULT '', [食品群] smallint DEFAULT 0, [食品コード] smallint DEFAULT 0,
    [食品枝番] nvarchar(1) DEFAULT '', [在庫単位] nvarchar(100) DEFAULT '', [購入量g_入所者] money DEFAULT 0,
    [購入量g_職員] money DEFAULT 0, [払出量g_入所者] money DEFAULT 0, [払出量g_職員] money DEFAULT 0, [在庫調整量] money DEFAULT 0,
    [備考] nvarchar(1000) DEFAULT ''
)
GO
CREATE TABLE [W_料理調理日] (
    [献立日] nvarchar(8) DEFAULT '', [施設番号] smallint DEFAULT 0, [時間区分] smallint DEFAULT 0, [食種区分] smallint DEFAULT 0,
    [献立枝番] smallint DEFAULT 0, [料理番号] smallint DEFAULT 0, [明細数] smallint DEFAULT 0, [調理形態大分類] smallint DEFAULT 0,
    [調理形態小分類] smallint DEFAULT 0, [料理名] nvarchar(50) DEFAULT '', [料理名かな] nvarchar(100) DEFAULT '',
    [食数1] smallint DEFAULT 0, [食数2] smallint DEFAULT 0, [食数3] smallint DEFAULT 0, [食数4] smallint DEFAULT 0,
    [食数5] smallint DEFAULT 0, [調理日] nvarchar(8) DEFAULT '', [調理時間区分] smallint DEFAULT 0,
    [調理日内料理番号] smallint DEFAULT 0, [調理指示] nvarchar(1000) DEFAULT ''
)
GO
CREATE TABLE [W_料理食数再利用設定] (
    [再利用先_施設番号] smallint DEFAULT 0, [料理食数再利用区分] smallint DEFAULT 0, [再利用元_番号] smallint DEFAULT 0,
    [基準食数] smallint DEFAULT 0
)
GO
CREATE TABLE [W_日付] (
    [年月日] nvarchar(8) DEFAULT ''
)
GO
CREATE TABLE [W_献立予定在庫食品] (
    [献立日] nvarchar(8) DEFAULT '', [納品日] nvarchar(8) DEFAULT '', [施設番号] smallint DEFAULT 0, [食品群] smallint DEFAULT 0,
    [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT '', [使用量単位] smallint DEFAULT 0,
    [納品量単位] smallint DEFAULT 0, [払出量g1] money DEFAULT 0, [払出量g2] money DEFAULT 0, [払出量g3] money DEFAULT 0,
    [払出量g4] money DEFAULT 0, [払出量g5] money DEFAULT 0, [購入量g1] money DEFAULT 0, [購入量g2] money DEFAULT 0,
    [購入量g3] money DEFAULT 0, [購入量g4] money DEFAULT 0, [購入量g5] money DEFAULT 0
)
GO
CREATE TABLE [W_発注グループ] (
    [発注グループ年] nvarchar(4) DEFAULT '', [発注グループ番号] smallint DEFAULT 0, [使用量1] money DEFAULT 0, [使用量2] money DEFAULT 0,
    [使用量3] money DEFAULT 0, [使用量4] money DEFAULT 0, [使用量5] money DEFAULT 0, [使用量6] money DEFAULT 0,
    [使用量7] money DEFAULT 0, [使用量8] money DEFAULT 0, [使用量9] money DEFAULT 0, [使用量10] money DEFAULT 0,
    [使用量11] money DEFAULT 0, [使用量12] money DEFAULT 0, [使用量13] money DEFAULT 0, [使用量14] money DEFAULT 0,
    [使用量15] money DEFAULT 0, [使用量16] money DEFAULT 0, [使用量17] money DEFAULT 0, [使用量18] money DEFAULT 0,
    [使用量19] money DEFAULT 0, [使用量20] money DEFAULT 0, [使用量21] money DEFAULT 0, [使用量22] money DEFAULT 0,
    [使用量23] money DEFAULT 0, [使用量24] money DEFAULT 0, [使用量25] money DEFAULT 0, [使用量26] money DEFAULT 0,
    [使用量27] money DEFAULT 0, [使用量28] money DEFAULT 0, [使用量29] money DEFAULT 0, [使用量30] money DEFAULT 0,
    [使用量31] money DEFAULT 0, [使用量32] money DEFAULT 0, [使用量33] money DEFAULT 0, [使用量34] money DEFAULT 0,
    [使用量35] money DEFAULT 0, [使用量36] money DEFAULT 0, [使用量37] money DEFAULT 0, [使用量38] money DEFAULT 0,
    [使用量39] money DEFAULT 0, [使用量40] money DEFAULT 0, [使用量41] money DEFAULT 0, [使用量42] money DEFAULT 0,
    [使用量43] money DEFAULT 0, [使用量44] money DEFAULT 0, [使用量45] money DEFAULT 0, [使用量46] money DEFAULT 0,
    [使用量47] money DEFAULT 0, [使用量48] money DEFAULT 0, [使用量49] money DEFAULT 0, [使用量50] money DEFAULT 0,
    [使用量51] money DEFAULT 0, [使用量52] money DEFAULT 0, [使用量53] money DEFAULT 0, [使用量54] money DEFAULT 0,
    [使用量55] money DEFAULT 0, [使用量56] money DEFAULT 0, [使用量57] money DEFAULT 0, [使用量58] money DEFAULT 0,
    [使用量59] money DEFAULT 0, [使用量60] money DEFAULT 0, [使用量61] money DEFAULT 0, [使用量62] money DEFAULT 0,
    [使用量63] money DEFAULT 0, [使用量64] money DEFAULT 0, [使用量65] money DEFAULT 0, [使用量66] money DEFAULT 0,
    [使用量67] money DEFAULT 0, [使用量68] money DEFAULT 0, [使用量69] money DEFAULT 0, [使用量70] money DEFAULT 0,
    [使用量71] money DEFAULT 0, [使用量72] money DEFAULT 0, [使用量73] money DEFAULT 0, [使用量74] money DEFAULT 0,
    [使用量75] money DEFAULT 0, [使用量76] money DEFAULT 0, [使用量77] money DEFAULT 0, [使用量78] money DEFAULT 0,
    [使用量79] money DEFAULT 0, [使用量80] money DEFAULT 0, [使用量81] money DEFAULT 0, [使用量82] money DEFAULT 0,
    [使用量83] money DEFAULT 0, [使用量84] money DEFAULT 0, [使用量85] money DEFAULT 0, [使用量86] money DEFAULT 0,
    [使用量87] money DEFAULT 0, [使用量88] money DEFAULT 0, [使用量89] money DEFAULT 0, [使用量90] money DEFAULT 0,
    [使用量91] money DEFAULT 0, [使用量92] money DEFAULT 0, [使用量93] money DEFAULT 0, [使用量94] money DEFAULT 0,
    [使用量95] money DEFAULT 0, [使用量96] money DEFAULT 0, [使用量97] money DEFAULT 0, [使用量98] money DEFAULT 0,
    [使用量99] money DEFAULT 0
)
GO
CREATE TABLE [W_複合食品アレルギー] (
    [食品群] smallint DEFAULT 0, [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT ''
)
GO
CREATE TABLE [W_食品アレルギー] (
    [食品群] smallint DEFAULT 0, [食品コード] smallint DEFAULT 0, [食品枝番] nvarchar(1) DEFAULT ''
)
GO