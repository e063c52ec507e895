-- 試験データ：帳票と画面のテストが共に使う小さなデータ（ReportTests.subLoadData が入れる）。文は GO の行で区切る。
-- 番号は 900 番台、既存の行と重ならないように。
GO
-- issue 22 施設版の帳票：施設 2201・2202（発注グループ 2201：施設の調理帳票は施設番号を発注グループ番号として渡す）、食種 2201、食品 1-2201～2203（栄養価番号は clsEnum.e_eiyo_no）、アレルギー項目 22（帳票が 1～50 を使う）、2022年1月の予定献立
DELETE FROM M_食品 WHERE 食品群 = 1 AND 食品コード BETWEEN 2200 AND 2299
GO
INSERT INTO M_食品 (食品群, 食品コード, 食品枝番, 食品成分群, 食品成分コード, 食品成分枝番, 呼び名, 単位1, 換算1, 単価1, 糖尿区分, 腎臓区分, 発注業者コード)
SELECT 1, 2201, '0', 1, 2201, '0', '試験米', 'g', 1, 1, 1, 7, 2201 UNION ALL SELECT 1, 2202, '0', 1, 2202, '0', '試験卵', 'g', 1, 2, 0, 0, 2201
UNION ALL SELECT 1, 2203, '0', 1, 2203, '0', '試験芋', 'g', 1, 1, 0, 0, 2201
GO
DELETE FROM M_食品成分 WHERE 食品成分群 = 1 AND 食品成分コード BETWEEN 2200 AND 2299
GO
INSERT INTO M_食品成分 (食品成分群, 食品成分コード, 食品成分枝番, 食品名, 栄養価1, 栄養価3, 栄養価7, 栄養価11)
SELECT 1, 2201, '0', '試験米', 342, 6, 1, 77 UNION ALL SELECT 1, 2202, '0', '試験卵', 150, 12, 10, 0
UNION ALL SELECT 1, 2203, '0', '試験芋', 100, 1, 0, 20
GO
DELETE FROM M_施設 WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO M_施設 (施設番号, 施設名, 施設略称, 発注グループ番号, 献立枝番) SELECT 2201, '試験施設A', '施設A', 2201, 0 UNION ALL SELECT 2202, '試験施設B', '施設B', 2201, 0
GO
DELETE FROM M_食種 WHERE 食種区分 = 2201
GO
INSERT INTO M_食種 (食種区分, 食種名, 食種略称) VALUES (2201, '試験常食', '常食')
GO
DELETE FROM M_施設食種 WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO M_施設食種 (施設番号, 食種区分, 食種名, 表示順, 換算率) SELECT 2201, 2201, '試験常食', 1, 1 UNION ALL SELECT 2202, 2201, '試験常食', 1, 1
GO
DELETE FROM M_施設入所者 WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO M_施設入所者 (施設番号, 入所者区分, 換算率, 対象) SELECT 2201, 1, 1, 1 UNION ALL SELECT 2201, 2, 1, 1 UNION ALL SELECT 2202, 1, 1, 1
GO
INSERT INTO M_時間区分 (時間区分, 時間区分略称, 時間区分名, 時間区分名正式) SELECT 1, '朝', '朝食', '朝食' WHERE NOT EXISTS (SELECT 1 FROM M_時間区分 WHERE 時間区分 = 1)
GO
INSERT INTO M_時間区分 (時間区分, 時間区分略称, 時間区分名, 時間区分名正式) SELECT 2, 'おやつ', 'おやつ', 'おやつ' WHERE NOT EXISTS (SELECT 1 FROM M_時間区分 WHERE 時間区分 = 2)
GO
INSERT INTO M_時間区分 (時間区分, 時間区分略称, 時間区分名, 時間区分名正式) SELECT 3, '昼', '昼食', '昼食' WHERE NOT EXISTS (SELECT 1 FROM M_時間区分 WHERE 時間区分 = 3)
GO
INSERT INTO M_時間区分 (時間区分, 時間区分略称, 時間区分名, 時間区分名正式) SELECT 5, '夕', '夕食', '夕食' WHERE NOT EXISTS (SELECT 1 FROM M_時間区分 WHERE 時間区分 = 5)
GO
INSERT INTO M_献立枝番 (献立枝番, 献立枝番名) SELECT 0, '基本' WHERE NOT EXISTS (SELECT 1 FROM M_献立枝番 WHERE 献立枝番 = 0)
GO
DELETE FROM T_献立予定料理 WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO T_献立予定料理 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理番号, 料理名, 明細数, 食数1, 食数2)
SELECT 2201, 1, 2201, 0, '20220110', 1, 'ごはん', 1, 10, 5 UNION ALL SELECT 2201, 2, 2201, 0, '20220110', 2, 'ふかし芋', 1, 10, 5
UNION ALL SELECT 2201, 5, 2201, 0, '20220110', 3, '卵焼き', 1, 10, 5 UNION ALL SELECT 2201, 3, 2201, 0, '20220111', 1, 'ごはん', 1, 10, 5
GO
DELETE FROM T_献立予定 WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO T_献立予定 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 料理数, 実施フラグ)
SELECT 2201, 1, 2201, 0, '20220110', 1, 1 UNION ALL SELECT 2201, 2, 2201, 0, '20220110', 1, 1
UNION ALL SELECT 2201, 5, 2201, 0, '20220110', 1, 1 UNION ALL SELECT 2201, 3, 2201, 0, '20220111', 1, 1
GO
DELETE FROM T_献立予定食品 WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO T_献立予定食品 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 連番, 個付番号, 料理番号, 食品群, 食品コード, 食品枝番, 一人分量1, 一人分量g1, 使用日, 納品日, 納品時刻, 発注量, 発注量2, 発注業者コード, 納品業者コード, 発注登録区分, 使用量1, 使用量単価, 料理内表示番号, 発注量単位)
SELECT 2201, 1, 2201, 0, '20220110', 1, 0, 1, 1, 2201, '0', 80, 80, '20220110', '20220110', '0900', 1200, 0, 2201, 2201, 2, 1200, 1, 1, 1
UNION ALL SELECT 2201, 2, 2201, 0, '20220110', 1, 0, 2, 1, 2203, '0', 50, 50, '20220110', '20220110', '0900', 750, 0, 2201, 2201, 2, 750, 1, 1, 1
UNION ALL SELECT 2201, 5, 2201, 0, '20220110', 1, 0, 3, 1, 2202, '0', 50, 50, '20220110', '20220110', '0900', 750, 0, 2201, 2201, 2, 750, 2, 1, 1
UNION ALL SELECT 2201, 3, 2201, 0, '20220111', 1, 0, 1, 1, 2201, '0', 80, 80, '20220111', '20220111', '0900', 1200, 0, 2201, 2201, 2, 1200, 1, 1, 1
GO
UPDATE T_献立予定食品 SET 納品量 = 発注量, 納品量単位 = 1, 納品単価 = 使用量単価, ステータス = 1 WHERE 施設番号 = 2201
GO
DELETE FROM M_業者 WHERE 業者コード = 2201
GO
INSERT INTO M_業者 (業者コード, 業者名) VALUES (2201, '試験業者')
GO
DELETE FROM T_献立カレンダー WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO T_献立カレンダー (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 実施フラグ) SELECT 2201, 0, 2201, 0, '20220110', 1 UNION ALL SELECT 2201, 0, 2201, 0, '20220111', 1
GO
DELETE FROM T_食数予定 WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO T_食数予定 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 人数, 学年番号, クラス番号, 設定区分, 性別)
SELECT 2201, 1, 2201, 0, '20220110', 12, 0, 0, 1, 0 UNION ALL SELECT 2201, 1, 2201, 0, '20220110', 3, 0, 0, 2, 0
GO
DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 = 25171
GO
INSERT INTO M_出力栄養価設定 (画面帳票番号, デフォルト区分, 出力栄養価番号, 表示順序, 栄養価番号, 略称, 主要栄養価用名称, 表示単位, 小数桁) VALUES (25171, 1, 1, 1, 1, 'ｴﾈﾙｷﾞｰ', 'エネルギー', 'kcal', 0)
GO
DELETE FROM M_施設時間 WHERE 施設番号 IN (2201, 2202)
GO
INSERT INTO M_施設時間 (施設番号, 時間区分, 表示, 予算) SELECT 2201, 1, 1, 0 UNION ALL SELECT 2201, 2, 1, 0 UNION ALL SELECT 2201, 3, 1, 0 UNION ALL SELECT 2201, 5, 1, 0
GO
DELETE FROM M_出力栄養価設定 WHERE 画面帳票番号 = 26081
GO
INSERT INTO M_出力栄養価設定 (画面帳票番号, デフォルト区分, 出力栄養価番号, 表示順序, 栄養価番号, 略称, 主要栄養価用名称, 表示単位, 小数桁) VALUES (26081, 1, 1, 1, 1, 'ｴﾈﾙｷﾞｰ', 'エネルギー', 'kcal', 0)
GO
DELETE FROM M_栄養所要量 WHERE 施設番号 = 2201
GO
INSERT INTO M_栄養所要量 (施設番号, 食種区分, 身体活動レベル, 登録日, 年齢区分, 性別, 栄養価1) VALUES (2201, 2201, 2, '20220105', 3, 2, 1850)
GO
DELETE FROM M_基準値 WHERE 施設番号 = 2201
GO
INSERT INTO M_基準値 (施設番号, 食種区分, 施設区分, 一人分量, P基準値, F基準値, C基準値, 栄養価1, 栄養価3, 栄養価7, 栄養価11) VALUES (2201, 2201, 0, 1, 15, 25, 60, 1800, 65, 50, 270)
GO
DELETE FROM M_食品構成 WHERE 食品構成グループコード = 22
GO
INSERT INTO M_食品構成 (食品構成名, 食品構成グループコード, 食品構成コード) VALUES ('穀類', 22, 1)
GO
DELETE FROM M_食品構成基準値 WHERE 施設番号 = 2201
GO
INSERT INTO M_食品構成基準値 (施設番号, 食種区分, 食品構成グループコード, 食品構成コード, 食品構成名, 基準値) VALUES (2201, 2201, 22, 1, '穀類', '200')
GO
DELETE FROM M_アレルギー項目 WHERE アレルギー項目コード = 22
GO
INSERT INTO M_アレルギー項目 (アレルギー項目名, アレルギー項目コード, 表示フラグ, 表示記号) VALUES ('試験卵', 22, 1, '卵')
GO
DELETE FROM M_アレルギー食品 WHERE アレルギー項目コード = 22
GO
INSERT INTO M_アレルギー食品 (食品群, 食品コード, 食品枝番, アレルギー項目コード) VALUES (1, 2202, '0', 22)
GO
DELETE FROM M_個人処理区分 WHERE 個人処理区分 IN (2201, 2202)
GO
INSERT INTO M_個人処理区分 (個人処理区分, 処理名, 処理種別, 給食フラグ) SELECT 2201, '試験入所', 3, 1 UNION ALL SELECT 2202, '試験変更', 3, 1
GO
DELETE FROM M_棟 WHERE 棟番号 = 22
GO
INSERT INTO M_棟 (名称, 棟番号, 施設番号, 部屋番号, 表示順) SELECT '試験棟', 22, 2201, 0, 1 UNION ALL SELECT '101号', 22, 2201, 1, 1
GO
DELETE FROM M_個人情報 WHERE 施設番号 = 2201
GO
INSERT INTO M_個人情報 (施設番号, 個人コード, 個人ID, 氏名, フリガナ, 生年月日, 性別, 入所者区分)
SELECT 2201, 2201, 'ID2201', '試験一郎', 'ｼｹﾝｲﾁﾛｳ', '19500401', 1, 1 UNION ALL SELECT 2201, 2202, 'ID2202', '試験花子', 'ｼｹﾝﾊﾅｺ', '19450101', 2, 1
GO
DELETE FROM T_個人履歴 WHERE 施設番号 = 2201
GO
INSERT INTO T_個人履歴 (施設番号, 時間区分, 食種区分, 献立枝番, 献立日, 個人コード, 変更日, 個人処理区分, 棟番号, 部屋番号, 入所者区分, アレルギー項目コード1, 身体活動レベル)
SELECT 2201, 1, 2201, 0, '20220101', 2201, '20220101', 2201, 22, 1, 1, 0, 1 UNION ALL SELECT 2201, 1, 2201, 0, '20220110', 2201, '20220110', 2202, 22, 1, 1, 22, 2
UNION ALL SELECT 2201, 1, 2201, 0, '20220101', 2202, '20220101', 2201, 22, 1, 1, 0, 1
GO
UPDATE T_個人履歴 SET 給食曜日 = '1111111', 給食時間 = '1111111' WHERE 施設番号 = 2201
