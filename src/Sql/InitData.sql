-- Rows the program needs in a new database before anyone has entered data (statements separated by GO lines).
-- M_システム: the single system row. M_バージョン: version 1.0.0 and the table registry (テーブル番号 = clsEnum.e_tblId).
INSERT INTO M_システム (シリアルNO, 栄養士名, IDNO, 所有者名, 所属名, 都道府県コード, 所在地, 消費税率, 消費税率2, 軽減税率, 軽減税率2, 熱損耗有無, 金額まるめ, 金額まるめ桁, 牛乳有無, 画像表示, 最大料理数, 最大献立明細数, 用紙サイズ, 用紙縮小率, プリンター名, 牛乳料理番号, 原案グループ有無, アレルギー表示, 更新ユーザー名, 更新日付)
VALUES ('', '', '', '', '', 0, '', 10, 8, 0, 1, 0, 0, 0, 0, 0, 10, 30, 1, '100', '', 0, 0, 0, '', '')
GO
INSERT INTO M_バージョン (テーブル番号, Version, Minor, Revision, テーブル名, 保存種別, 保存条件, コメント, 更新ユーザー名, 更新日付)
SELECT 0, 1, 0, 0, 'M_バージョン', 0, '', '', '', ''
UNION ALL SELECT 1, 1, 0, 0, 'M_システム', 0, '', '', '', ''
UNION ALL SELECT 2, 1, 0, 0, 'M_アレルギー項目', 0, '', '', '', ''
UNION ALL SELECT 3, 1, 0, 0, 'M_アレルギー食品', 0, '', '', '', ''
UNION ALL SELECT 4, 1, 0, 0, 'M_ユーザー', 0, '', '', '', ''
UNION ALL SELECT 5, 1, 0, 0, 'M_栄養価', 0, '', '', '', ''
UNION ALL SELECT 6, 1, 0, 0, 'M_栄養価説明', 0, '', '', '', ''
UNION ALL SELECT 7, 1, 0, 0, 'M_押印', 0, '', '', '', ''
UNION ALL SELECT 8, 1, 0, 0, 'M_画面帳票', 0, '', '', '', ''
UNION ALL SELECT 9, 1, 0, 0, 'M_学年クラス', 0, '', '', '', ''
UNION ALL SELECT 10, 1, 0, 0, 'M_換算率', 0, '', '', '', ''
UNION ALL SELECT 11, 1, 0, 0, 'M_基準値', 0, '', '', '', ''
UNION ALL SELECT 12, 1, 0, 0, 'M_休日', 0, '', '', '', ''
UNION ALL SELECT 13, 1, 0, 0, 'M_業者', 0, '', '', '', ''
UNION ALL SELECT 14, 1, 0, 0, 'M_検収項目', 0, '', '', '', ''
UNION ALL SELECT 15, 1, 0, 0, 'M_検食項目', 0, '', '', '', ''
UNION ALL SELECT 16, 1, 0, 0, 'M_献立原案番号', 0, '', '', '', ''
UNION ALL SELECT 17, 1, 0, 0, 'M_献立枝番', 0, '', '', '', ''
UNION ALL SELECT 18, 1, 0, 0, 'M_個付設定', 0, '', '', '', ''
UNION ALL SELECT 19, 1, 0, 0, 'M_個付単位', 0, '', '', '', ''
UNION ALL SELECT 20, 1, 0, 0, 'M_材料', 0, '', '', '', ''
UNION ALL SELECT 21, 1, 0, 0, 'M_産地', 0, '', '', '', ''
UNION ALL SELECT 22, 1, 0, 0, 'M_支払分類', 0, '', '', '', ''
UNION ALL SELECT 23, 1, 0, 0, 'M_施設', 0, '', '', '', ''
UNION ALL SELECT 24, 1, 0, 0, 'M_施設区分', 0, '', '', '', ''
UNION ALL SELECT 25, 1, 0, 0, 'M_施設食種', 0, '', '', '', ''
UNION ALL SELECT 26, 1, 0, 0, 'M_時間区分', 0, '', '', '', ''
UNION ALL SELECT 27, 1, 0, 0, 'M_週報分類', 0, '', '', '', ''
UNION ALL SELECT 28, 1, 0, 0, 'M_出力栄養価設定', 0, '', '', '', ''
UNION ALL SELECT 29, 1, 0, 0, 'M_出力アレルギー設定', 0, '', '', '', ''
UNION ALL SELECT 30, 1, 0, 0, 'M_食種', 0, '', '', '', ''
UNION ALL SELECT 31, 1, 0, 0, 'M_食数設定区分', 0, '', '', '', ''
UNION ALL SELECT 32, 1, 0, 0, 'M_食品', 0, '', '', '', ''
UNION ALL SELECT 33, 1, 0, 0, 'M_食品群', 0, '', '', '', ''
UNION ALL SELECT 34, 1, 0, 0, 'M_食品構成', 0, '', '', '', ''
UNION ALL SELECT 35, 1, 0, 0, 'M_食品成分', 0, '', '', '', ''
UNION ALL SELECT 36, 1, 0, 0, 'M_切り方', 0, '', '', '', ''
UNION ALL SELECT 37, 1, 0, 0, 'M_調理形態', 0, '', '', '', ''
UNION ALL SELECT 38, 1, 0, 0, 'M_熱損耗', 0, '', '', '', ''
UNION ALL SELECT 40, 1, 0, 0, 'M_複合食品', 0, '', '', '', ''
UNION ALL SELECT 41, 1, 0, 0, 'M_料理', 0, '', '', '', ''
UNION ALL SELECT 42, 1, 0, 0, 'M_料理区分', 0, '', '', '', ''
UNION ALL SELECT 43, 1, 0, 0, 'M_料理明細', 0, '', '', '', ''
UNION ALL SELECT 44, 1, 0, 0, 'M_栄養所要量', 0, '', '', '', ''
UNION ALL SELECT 45, 1, 0, 0, 'M_個人処理区分', 0, '', '', '', ''
UNION ALL SELECT 46, 1, 0, 0, 'M_個人情報', 0, '', '', '', ''
UNION ALL SELECT 47, 1, 0, 0, 'M_個人測定結果', 0, '', '', '', ''
UNION ALL SELECT 48, 1, 0, 0, 'M_施設時間', 0, '', '', '', ''
UNION ALL SELECT 49, 1, 0, 0, 'M_施設入所者', 0, '', '', '', ''
UNION ALL SELECT 50, 1, 0, 0, 'M_疾病', 0, '', '', '', ''
UNION ALL SELECT 55, 1, 0, 0, 'M_食品業者割当', 0, '', '', '', ''
UNION ALL SELECT 56, 1, 0, 0, 'M_食品構成グループ', 0, '', '', '', ''
UNION ALL SELECT 57, 1, 0, 0, 'M_食品構成荷重平均基本マスタ', 0, '', '', '', ''
UNION ALL SELECT 59, 1, 0, 0, 'M_食品構成割当', 0, '', '', '', ''
UNION ALL SELECT 60, 1, 0, 0, 'M_食品構成基準値', 0, '', '', '', ''
UNION ALL SELECT 61, 1, 0, 0, 'M_調理形状', 0, '', '', '', ''
UNION ALL SELECT 62, 1, 0, 0, 'M_棟', 0, '', '', '', ''
UNION ALL SELECT 63, 1, 0, 0, 'M_特記事項', 0, '', '', '', ''
UNION ALL SELECT 64, 1, 0, 0, 'M_入所者区分', 0, '', '', '', ''
UNION ALL SELECT 65, 1, 0, 0, 'M_発注グループ設定', 0, '', '', '', ''
UNION ALL SELECT 66, 1, 0, 0, 'M_料理代替', 0, '', '', '', ''
UNION ALL SELECT 68, 1, 0, 0, 'M_画面設定', 0, '', '', '', ''
UNION ALL SELECT 69, 1, 0, 0, 'M_成分バージョン', 0, '', '', '', ''
UNION ALL SELECT 71, 1, 0, 0, 'M_出力調理形態設定', 0, '', '', '', ''
UNION ALL SELECT 72, 1, 0, 0, 'M_施設調理日設定', 0, '', '', '', ''
UNION ALL SELECT 100, 1, 0, 0, 'T_ステータス管理', 0, '', '', '', ''
UNION ALL SELECT 101, 1, 0, 0, 'T_献立メモ', 0, '', '', '', ''
UNION ALL SELECT 102, 1, 0, 0, 'T_献立基本', 0, '', '', '', ''
UNION ALL SELECT 103, 1, 0, 0, 'T_献立基本メモ', 0, '', '', '', ''
UNION ALL SELECT 104, 1, 0, 0, 'T_献立基本食品', 0, '', '', '', ''
UNION ALL SELECT 105, 1, 0, 0, 'T_献立基本料理', 0, '', '', '', ''
UNION ALL SELECT 106, 1, 0, 0, 'T_献立実績', 0, '', '', '', ''
UNION ALL SELECT 107, 1, 0, 0, 'T_献立実績食品', 0, '', '', '', ''
UNION ALL SELECT 108, 1, 0, 0, 'T_献立実績料理', 0, '', '', '', ''
UNION ALL SELECT 109, 1, 0, 0, 'T_献立予定', 0, '', '', '', ''
UNION ALL SELECT 110, 1, 0, 0, 'T_献立予定食品', 0, '', '', '', ''
UNION ALL SELECT 111, 1, 0, 0, 'T_献立予定料理', 0, '', '', '', ''
UNION ALL SELECT 112, 1, 0, 0, 'T_食数基本', 0, '', '', '', ''
UNION ALL SELECT 113, 1, 0, 0, 'T_食数実績', 0, '', '', '', ''
UNION ALL SELECT 114, 1, 0, 0, 'T_食数予定', 0, '', '', '', ''
UNION ALL SELECT 116, 1, 0, 0, 'T_献立カレンダー', 0, '', '', '', ''
UNION ALL SELECT 117, 1, 0, 0, 'T_個人履歴', 0, '', '', '', ''
UNION ALL SELECT 118, 1, 0, 0, 'T_在庫', 0, '', '', '', ''
UNION ALL SELECT 119, 1, 0, 0, 'T_献立基本基準食数リンク', 0, '', '', '', ''
GO
-- M_アレルギー項目: the row of the overlap colour (code clsShard.pub_AlrFukusuCd), read and saved by frmAllergyColorSet.
INSERT INTO M_アレルギー項目 (アレルギー項目名, アレルギー項目コード, 表示フラグ, 表示色, 表示記号) VALUES ('重複', 0, 1, '#FFFFFF', '')
GO
-- M_食品群: the food groups of the standard food composition table (the food list's tree).
INSERT INTO M_食品群 (食品群, 食品群名)
SELECT 1, '穀類' UNION ALL SELECT 2, 'いも及びでん粉類' UNION ALL SELECT 3, '砂糖及び甘味類' UNION ALL SELECT 4, '豆類'
UNION ALL SELECT 5, '種実類' UNION ALL SELECT 6, '野菜類' UNION ALL SELECT 7, '果実類' UNION ALL SELECT 8, 'きのこ類'
UNION ALL SELECT 9, '藻類' UNION ALL SELECT 10, '魚介類' UNION ALL SELECT 11, '肉類' UNION ALL SELECT 12, '卵類'
UNION ALL SELECT 13, '乳類' UNION ALL SELECT 14, '油脂類' UNION ALL SELECT 15, '菓子類' UNION ALL SELECT 16, 'し好飲料類'
UNION ALL SELECT 17, '調味料及び香辛料類' UNION ALL SELECT 18, '調理加工食品類'
GO
-- M_栄養価: the nutrient items, numbered as clsEnum.e_eiyo_no (栄養価N is the column N of M_食品成分; 1 is energy in kcal,
-- as clsDbMain's kJ conversion implies).
INSERT INTO M_栄養価 (栄養価番号, 小数桁, 名称, 表示単位, 略称, 成分表番号)
SELECT 1, 0, 'エネルギー', 'kcal', 'ｴﾈﾙｷﾞｰ', 1 UNION ALL SELECT 3, 1, 'たんぱく質', 'g', 'たんぱく質', 3
UNION ALL SELECT 4, 1, '動物性たんぱく質', 'g', '動物性たんぱく', 4 UNION ALL SELECT 5, 1, '植物性たんぱく質', 'g', '植物性たんぱく', 5
UNION ALL SELECT 6, 1, '必須アミノ酸', 'g', '必須ｱﾐﾉ酸', 6 UNION ALL SELECT 7, 1, '脂質', 'g', '脂質', 7
UNION ALL SELECT 8, 1, '動物性脂質', 'g', '動物性脂質', 8 UNION ALL SELECT 9, 1, '植物性脂質', 'g', '植物性脂質', 9
UNION ALL SELECT 10, 1, 'トリアシルグリセロール当量', 'g', 'ﾄﾘｱｼﾙｸﾞﾘｾﾛｰﾙ', 10
UNION ALL SELECT 11, 1, '炭水化物', 'g', '炭水化物', 11 UNION ALL SELECT 13, 0, 'ナトリウム', 'mg', 'ﾅﾄﾘｳﾑ', 13
UNION ALL SELECT 15, 0, 'カルシウム', 'mg', 'ｶﾙｼｳﾑ', 15 UNION ALL SELECT 16, 0, 'マグネシウム', 'mg', 'ﾏｸﾞﾈｼｳﾑ', 16
UNION ALL SELECT 18, 1, '鉄', 'mg', '鉄', 18 UNION ALL SELECT 19, 1, '亜鉛', 'mg', '亜鉛', 19
UNION ALL SELECT 31, 0, 'レチノール当量', 'μg', 'ﾚﾁﾉｰﾙ当量', 31 UNION ALL SELECT 32, 1, 'ビタミンD', 'μg', 'ﾋﾞﾀﾐﾝD', 32
UNION ALL SELECT 38, 2, 'ビタミンB1', 'mg', 'ﾋﾞﾀﾐﾝB1', 38 UNION ALL SELECT 39, 2, 'ビタミンB2', 'mg', 'ﾋﾞﾀﾐﾝB2', 39
UNION ALL SELECT 40, 1, 'ナイアシン', 'mg', 'ﾅｲｱｼﾝ', 40 UNION ALL SELECT 46, 0, 'ビタミンC', 'mg', 'ﾋﾞﾀﾐﾝC', 46
UNION ALL SELECT 47, 2, '飽和脂肪酸', 'g', '飽和脂肪酸', 47 UNION ALL SELECT 48, 2, '一価不飽和脂肪酸', 'g', '一価不飽和', 48
UNION ALL SELECT 49, 2, '多価不飽和脂肪酸', 'g', '多価不飽和', 49 UNION ALL SELECT 50, 0, 'コレステロール', 'mg', 'ｺﾚｽﾃﾛｰﾙ', 50
UNION ALL SELECT 51, 1, '水溶性食物繊維', 'g', '水溶性繊維', 51 UNION ALL SELECT 52, 1, '不溶性食物繊維', 'g', '不溶性繊維', 52
UNION ALL SELECT 53, 1, '食物繊維総量', 'g', '食物繊維', 53 UNION ALL SELECT 54, 1, '食塩相当量', 'g', '食塩', 54
UNION ALL SELECT 55, 1, '利用可能炭水化物(単糖当量)', 'g', '単糖当量', 55
UNION ALL SELECT 56, 1, 'ナイアシン当量', 'mg', 'ﾅｲｱｼﾝ当量', 56
GO
-- 主要栄養価用名称（献立画面の主要栄養価の帯の名前）と略称3文字（帳票の短い見出し）は略称から
UPDATE M_栄養価 SET 主要栄養価用名称 = 略称, 略称3文字 = SUBSTRING(略称, 1, 3)
GO
-- M_出力栄養価設定: the nutrients of the monthly nutrition report (画面帳票番号 546 = p_EiyouHoukoku_M), which reads the rows of
-- デフォルト区分 1 (デフォルト区分 0 are the initial values the setting screen restores): the school lunch standard items.
INSERT INTO M_出力栄養価設定 (画面帳票番号, デフォルト区分, 出力栄養価番号, 表示順序)
SELECT 546, D.区分, E.番号, E.順序 FROM (SELECT 0 [区分] UNION ALL SELECT 1) D,
(SELECT 1 [番号], 1 [順序] UNION ALL SELECT 3, 2 UNION ALL SELECT 7, 3 UNION ALL SELECT 54, 4 UNION ALL SELECT 15, 5 UNION ALL SELECT 16, 6
UNION ALL SELECT 18, 7 UNION ALL SELECT 19, 8 UNION ALL SELECT 31, 9 UNION ALL SELECT 38, 10 UNION ALL SELECT 39, 11 UNION ALL SELECT 46, 12
UNION ALL SELECT 53, 13) E
GO
-- M_食数設定区分: the one setting kind of a school's head counts (clsCommon.fncGetShs reads the grades through it).
INSERT INTO M_食数設定区分 (設定区分, 設定区分名, 職員フラグ) VALUES (1, '児童生徒', 0)
GO
-- M_入所者区分: the five resident classes the meal counts (食数1～5) and the facility residents (入所者1～5) are kept in.
INSERT INTO M_入所者区分 (入所者区分, 入所者区分名, 入所者区分略称, 職員フラグ)
SELECT 1, '入所者区分1', '区分1', 0 UNION ALL SELECT 2, '入所者区分2', '区分2', 0 UNION ALL SELECT 3, '入所者区分3', '区分3', 0
UNION ALL SELECT 4, '入所者区分4', '区分4', 0 UNION ALL SELECT 5, '入所者区分5', '区分5', 0
GO
-- M_時間区分: the meal times of clsEnum.e_time_kbn (1 朝食, 2 おやつ10時, 3 昼食, 4 おやつ15時, 5 夕食) and e_kon_time_code (6 軽食,
-- 7 その他), the seven places of a resident's 給食時間; 略称 is the label the resident reports print for each place.
INSERT INTO M_時間区分 (時間区分, 時間区分略称, 時間区分名, 時間区分名正式)
SELECT 1, '朝', '朝食', '朝食' UNION ALL SELECT 2, '10', 'おやつ10時', 'おやつ10時' UNION ALL SELECT 3, '昼', '昼食', '昼食'
UNION ALL SELECT 4, '３', 'おやつ15時', 'おやつ15時' UNION ALL SELECT 5, '夕', '夕食', '夕食' UNION ALL SELECT 6, '軽', '軽食', '軽食'
UNION ALL SELECT 7, '他', 'その他', 'その他'
GO
-- M_個人処理区分: the codes of clsEnum.e_kojin_syori_kbn the reports compare (clsHPrintHaishoku, clsHPrintKasanShuukei, ...);
-- 処理種別 as e_kojin_syori_kind (1 入所, 2 退所, 3 状況変更, 4 スポット), 給食フラグ 0 for the codes that stop the meal.
INSERT INTO M_個人処理区分 (個人処理区分, 処理名, 処理種別, 給食フラグ)
SELECT 1, '入所', 1, 1 UNION ALL SELECT 2, '給食継続', 3, 1 UNION ALL SELECT 11, '退所', 2, 0 UNION ALL SELECT 12, '食止め', 3, 0
UNION ALL SELECT 20, 'スポット', 4, 1 UNION ALL SELECT 31, '欠食', 4, 0 UNION ALL SELECT 32, '外泊止め', 3, 0 UNION ALL SELECT 33, '禁食', 3, 0
GO
