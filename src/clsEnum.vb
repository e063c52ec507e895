' Gives names to the integer codes used across the program: screen and report numbers, data-kind
' selectors, database and connection kinds, table ids, statuses, rounding and date-format modes,
' and control sizes, colors and styles. Only nested Enum declarations are here, so nothing runs.
' Members without an initializer take the previous value plus one, and the first one starts at
' zero. Many enums give several names to one value, so comparisons cannot tell those names apart,
' and ToString on such a value may return any of them. With Option Strict Off an Integer can be
' assigned to these enum types without a conversion, and nothing checks that the number has a
' name.
Option Strict Off
Option Explicit On


''' <summary>
''' Serves only as a container. Because the enums are nested in a public class, code elsewhere names
''' them as clsEnum.e_name.member, and no instance of the class is needed to use them.
''' </summary>
Public Class clsEnum

#Region "列挙体の定義"
    ''' <summary>
    ''' None of the four kinds has an initializer, so they take 0 to 3 in order of declaration. The
    ''' second set of names reuses exactly those numbers, so a value of 2 is both kokurui and
    ''' Protein.
    ''' </summary>
    Public Enum e_cal_ratio_kbn
        tanpaku         '蛋白質比
        sisitu          '脂質比
        kokurui         '穀類比
        tansuikabutu    '炭水化物比
        ''' <summary>
        ''' Each explicit value here lands on a member declared above it, so this enum has four
        ''' distinct values behind eight names. A Select Case with separate Case labels for tanpaku
        ''' and Iou would only ever reach the first of them.
        ''' </summary>
        Iou = 0             'tanpakuと同じ(×4)
        Iou9 = 1            'sisituと同じ(×9)
        Protein = 2         'kokuruiと同じ(熱量比)
        Tou = 3             'tansuikabutuと同じ(×4)
    End Enum
    ''' <summary>
    ''' none is zero, which is also what a newly declared e_tax_rate_kbn variable holds before
    ''' anything is assigned.
    ''' </summary>
    Public Enum e_tax_rate_kbn
        none = 0
        tax1 = 1
        tax2 = 2
    End Enum
    ''' <summary>
    ''' sisetu_def is 99, the same number as e_tyoribi_settei.sisetu, so a value stored through
    ''' either enum reads back equal under the other after conversion to Integer. The numbers
    ''' between 0 and 99 have no names.
    ''' </summary>
    Public Enum e_thoribi_set
        none = 0
        sisetu_def = 99
    End Enum
    ''' <summary>
    ''' base_timekbn and base_thoribi_set are both 0, so they are one value under two names and
    ''' cannot be told apart at run time. Only base_thori_timekbn, at 99, differs.
    ''' </summary>
    Public Enum e_thoribi_base_set
        base_timekbn = 0                'base
        base_thoribi_set = 0            '下ごしらえ日
        base_thori_timekbn = 99
    End Enum
    ''' <summary>
    ''' Here no is 0 and yes is 1, the reverse of e_hacchu_milk and e_zanshoku, where yes is 0. A
    ''' value from one of these cannot be carried into another by number without flipping its
    ''' meaning.
    ''' </summary>
    Public Enum e_ryo_shokusuu_reuse
        no = 0          '再利用しない
        yes = 1         '再利用する
        cho_shokusuu = 2         '調理食数算出する

    End Enum
    ''' <summary>
    ''' Values run 0 to 2 with soto_tax as the zero, so an unassigned e_tax_kbn variable reads as
    ''' soto_tax.
    ''' </summary>
    Public Enum e_tax_kbn
        soto_tax = 0    '外税
        uchi_tax = 1    '内税
        hika_tax = 2    '非課税
    End Enum
    ''' <summary>
    ''' No member has the value 0, so a default-initialized variable of this type matches none of
    ''' the names. The last three names repeat 1, 2 and 3.
    ''' </summary>
    Public Enum e_type
        btn = 1
        radio = 2
        pic = 3
        button = 1          'btnと同じ
        radiobutton = 2     'radioと同じ
        pictrurebox = 3     'picと同じ
    End Enum
    ''' <summary>
    ''' milk is 1 and other is 2, so 0, the default of an unset variable, has no name.
    ''' </summary>
    Public Enum e_milk_chk
        milk = 1
        other = 2
    End Enum
    Public Enum e_eiyoka_def_kbn
        def = 0         'デフォルト
        cus = 1         'カスタム
    End Enum
    Public Enum e_eiyoka_sel_kind
        kijunti = 1
        shokuhin = 2
        eiyoka_sel = 3
    End Enum
    Public Enum e_kanri_level
        user = 0
        system = 1
    End Enum

    Public Enum e_sex
        man = 1
        woman = 2
    End Enum
    ''' <summary>
    ''' The kinds run 1 to 5 and then jump to 99 for other, so a range test such as value &lt;= Win8
    ''' excludes other.
    ''' </summary>
    Public Enum e_os_kind
        WinXp = 1
        WinSvr2003 = 2
        WinVista = 3
        Win7 = 4
        Win8 = 5
        other = 99
    End Enum
    ''' <summary>
    ''' Only six numbers here are real database kinds: sqlsvr 1, sqlcpt 2, access 3, sqllcl 4,
    ''' sqlexp 5 and PostGreSQL 6. Every other name is 0 or an alias of 2, so a test like kind =
    ''' e_db_kind.none is also true for main, kon, mst and every other zero-valued name.
    ''' Enum.GetValues returns one entry per name, so it repeats 0 many times.
    ''' </summary>
    Public Enum e_db_kind
        sqlsvr = 1
        sqlcpt = 2
        access = 3
        sqllcl = 4
        ''' <summary>
        ''' [Nothing] is bracketed because Nothing is a reserved word in Visual Basic. It shares 0
        ''' with none and any.
        ''' </summary>
        [Nothing] = 0       '指定なし(pub_DbKindに従う)
        none = 0
        any = 0
        sqlexp = 5          'SQLサーバー Express(SqlClient)
        PostGreSQL = 6
        sqlserver = 0       '別版の「本体のデータベース」（mainと同じ：共通の種類で判定）
        sqlsrv = 0
        sql_server = 0
        ''' <summary>
        ''' compact and sqlce are both 2, the same value as sqlcpt, so all three select the same
        ''' kind.
        ''' </summary>
        compact = 2         'sqlcptと同じ
        sqlce = 2
        '以下は接続先の呼び名。接続文字列と種類は共通設定(pub_CnStr/pub_DbKind)による
        main = 0
        main_db = 0
        MainDB = 0
        p_main = 0
        local = 0
        Normal = 0
        kihon = 0
        base = 0
        mst = 0
        usr = 0
        code = 0
        data = 0
        kon = 0
        cal = 0
        process = 0
        mine = 0
        mami = 0
        ego = 0
        cot_Base = 0
        AllType = 0
        RSCV4 = 0
        GenbaDB = 0
        ChunDB = 0
        SolvovoDB = 0
        sql_new = 0
    End Enum
    Public Enum e_hac_edit_kbn
        none = 0            '編集なし
        gyo_edit = 1        '業者名で編集
        hac_edit = 2        '発注区分で編集
    End Enum
    ''' <summary>
    ''' Only three states exist, 0 to 2. nomal is 0, which is also the default of an unset variable,
    ''' so an uninitialized value reads as nomal.
    ''' </summary>
    Public Enum e_ikkatu_gassan
        nomal = 0           '一括ではない　通常
        parent = 1          '一括の親
        child = 2           '一括の子
    End Enum

    ''' <summary>
    ''' Numbers here are grouped by range rather than running on: screens start at 100, prints at
    ''' 500, master lists at 601, the larger prints at 25011 and up, and the 700 block sits near the
    ''' end. e_gmn_prt_kind holds 100 and 500, the starting numbers of the first two groups. Several
    ''' names near the end reuse numbers from earlier groups.
    ''' </summary>
    Public Enum e_gmn_prt_no
        'Amt_gmn(0)
        g_eiyoka_main = 100             '栄養価計算(コード度称号)
        g_eiyoka_sel = 101              '栄養価選択
        g_shnIkkatu = 102               '食品一括登録
        g_gyousha = 103                 '業者設定
        g_sanchi = 104                  '産地設定
        g_arlkmk = 105                  'アレルギー項目登録
        g_shiharai = 106                '支払分類
        g_kenshokukomoku = 107          '栄養価栄養素設定
        g_kozuke = 108                  '下ごしらえ設定
        g_bunrui_komoku = 109           '分類体系設定（項目）
        g_bunrui_grp = 110              '分類体系設定（グループ）
        g_shobunrui = 111               '食品小分類種
        g_shobunrui_grp = 112           '食品小分類グループ
        g_ksikijunchi = 113             '基準値設定
        g_shngun = 114                  '食品群
        g_kirikata = 115                '切り方
        g_shnksi = 116                  '食材種
        g_shuuhou = 117                 '調理法
        g_shokusyu = 118                '職種
        g_nyushosya = 119               '入所者区分
        g_chouri = 120                  '調理区分
        g_shippei = 121                 '疾病
        g_tokki = 122                   '特記事項
        g_kon_tyosei_yti = 130          '幼稚園栄養摂取量調整
        g_kon_tyosei_jsk = 131          '児童摂取量調整
        g_kon_plan_tyofukuchk = 135     '計画メニュー重複チェック
        g_hachu_edit = 140              '発注書編集
        g_kojin_inf = 150               '個人情報
        g_kojin_rireki = 151            '個人歴
        g_main_menu = 300               'メインメニュー
        g_login = 310                   'ログイン
        g_user_kanri = 311                '利用者管理
        g_ecm_link = 401                '学校給食管理
        'Amt_Prt
        p_eiyoka = 500                          'アンケ
        p_EiyouNippou = 501                     '栄養価日報
        p_KondateList = 502                     '献立一覧表
        p_EiyouListM = 503                      '栄養価一覧表(月令)
        p_EiyouListY = 504                      '栄養価一覧表(年令)
        p_PfcGraph = 505                        'PFCグラフ
        p_KouseiEiyouList = 506                 '構成割合・栄養量一覧表
        p_SesshuListM = 507                     '摂取量一覧表(月令)
        p_SesshuListY = 508                     '摂取量一覧表(年令)
        p_KouseiGraph = 509                     '構成割合グラフ
        p_KondatePlanList = 510                 '献立計画表(月単位）
        p_KondateGenanList = 511                '献立原案表
        p_HaifuKondate1 = 512                   '配布献立表(プログラム提供)
        p_HaifuKondate2 = 513                   '配布献立表
        p_VisualKon = 514                       '給食献立表(グラフィック)
        p_GekkanKondate = 515                   '月間献立表
        p_KondateYotei = 516                    '献立予定表
        p_ShuukanKondate = 517                  '週間献立表
        p_ChouriTehai1 = 518                    '調理手配書1
        p_ChouriTehai2 = 519                    '調理手配書2
        p_ChouriTehai3 = 520                    '調理手配書3
        p_Kenshoku1 = 521                       '検食簿（幼稚園・児童（詳細）
        p_Kenshoku2 = 522                       '検食簿（幼稚園・児童（簡潔)
        p_KyuushokuNisshi = 523                 '給食日誌
        p_HozonNisshi = 524                     '保存食日誌
        p_KyuushokuJininDaichou = 525           '給食時人員台帳
        p_Hacchuu1 = 526                        '発注書
        p_Hacchuu2 = 527                        '発注書(小学校)
        p_GyoHacchuuList = 528                  '業者別発注一覧表
        p_ShnKenshuu1 = 529                     '食品検収票（授乳期)
        p_ShnKenshuu2 = 530                     '食品検収票
        p_GyoShiharai = 531                     '業者別支払一覧表
        p_GyoShiharaiKei_M = 532                '業者別支払計
        p_GyoShiharaiKei_Y = 533                '業者別支払計
        p_ShishutsuKingaku_M = 534              '使用食品支出金額一覧表
        p_ShishutsuKingaku_Y = 535
        p_ShiyouShuukei_M = 536                 '食品使用集計表(月令)
        p_ShiyouSuii_Y = 537                    '食品使用推移表(年令)
        p_GakkouEiyouHoukoku1 = 538             '学校給食栄養報告表1
        p_GakkouEiyouHoukoku2 = 539             '学校給食栄養報告表2
        p_AlrCheck = 540                       'アレルギーアイコンチェック
        p_AlrKonList1 = 541                     'アレルギー対応献立一覧表1
        p_AlrKonList2 = 542                     'アレルギー対応献立一覧表2
        p_Zanshoku = 543                        '残食調査表
        p_SagyouKoutei = 544                    '作業工程
        p_HaifuKondate3 = 545                   '配布献立表3
        p_EiyouHoukoku_M = 546                  '栄養量報告表(月)
        p_EiyouHoukoku_M2 = 547                 '栄養量報告書(月)2
        'Amt_Msr
        p_ShnKsiList = 601                      '食材種一覧表
        p_ShuuhouBunList = 602                  '食品分類
        p_ShnList1 = 603                        '食品一覧表1
        p_ShnList2 = 604                        '食品一覧表2
        p_ShnList3 = 605                        '食品一覧表3
        p_ShnList4 = 606                        '食品一覧表4
        p_Allergy = 607                         'アレルギー対象物質一覧表
        p_Sanchi = 608                          '産地一覧表
        p_RyoList = 609                         '料理一覧表
        p_RyouriShousai = 610                   '料理詳細表
        p_RyouriRecipe = 611                    '料理レシピ
        p_Kirikata = 612                        '切り方一覧表
        p_Gyousha = 613                         '業者一覧表
        p_SystemList = 614                      'システム情報
        p_SchoolInfo = 615                      '学校情報
        p_KouseiShn = 616                       '構成食品一覧表
        p_Kijunchi = 617                        '栄養価基準値設定一覧表
        p_KozukeTani = 618                      '下ごしらえ単位一覧表
        p_ShokuhinGun = 619                     '食品群一覧表
        p_Holiday = 620                         '予定表設定一覧表
        p_KisoShnList = 621                     '栄養価対象基本食品一覧表
        p_ShnList5 = 622                        '食品一覧表5
        p_ShnList6 = 623                        '食品一覧表6
        p_ShouBunrui = 624                      '栄養価計算用小分類一覧表(使途栄養価計算用)
        p_EtcList = 625                         'その他
        p_ShiharaiBunrui = 626                  '支払分類一覧表

        'Amt_gmn(1)給食計画・実施
        '計画表、実施表
        p_hEiyouNippou = 25011          '栄養価日報
        p_hKondateList = 25021          '献立一覧表
        p_hEiyouListM = 25031           '栄養価一覧表(月令)
        p_hEiyouListY = 25041           '栄養価一覧表(年令)
        p_hPfcGraph = 25051             'PFCグラフ
        p_hSesshuListM = 25061          '摂取量一覧表(月令)
        p_hEiyouSuitou = 25071          '栄養価推移表
        p_hKouseiGraph = 25081          '構成割合グラフ
        p_hKoukanTounyou = 25091        '入所者交換投入量計算表
        p_hKoukanJinzou = 25101         '入所者交換人数計算表
        p_hTokuteiEiyouHoukoku = 25111  '特定給食施設定期報告栄養量
        p_hShuukanKondate = 25121       '週間献立表(未印字)
        p_hJisshiKondate_1 = 25131      '実施献立票
        p_hJisshiKondate_2 = 25132      '実施献立票
        p_hKihonKondate_1 = 25151       '基本献立書
        p_hKihonKondate_2 = 25152       '基本献立書
        p_hGekkanKondate_1 = 25171      '月間献立表
        p_hGekkanKondate_2 = 25172      '月間献立表
        p_hSelMenu = 25191              '選択献立票
        p_hKondate = 25201              '献立表
        p_hAlrKonList_1 = 25211         'アレルギー対応献立一覧表
        p_hAlrKonList_2 = 25212         'アレルギー対応献立一覧表
        p_hChouriShiji_1 = 25231        '調理指示書
        p_hChouriShiji_2 = 25232        '調理指示書
        p_hChouriShiji_3 = 25233        '調理指示書
        p_hShikomi = 25261              '仕込量料理一覧表
        p_hShikomi2 = 25262
        p_hShikomi3 = 25263
        p_hRyoChouriShiji = 25271       '料理別調理指示
        p_hRyoChouriShiji2 = 25272      '料理別調理指示
        p_hRyoChouriShiji3 = 25273      '料理別調理指示
        p_hKenshoku = 25281             '検食簿
        p_hKenshoku_2 = 25282           '検食簿
        p_hKyuushokuNisshi = 25291      '給食日誌
        p_hSelShokusuuList = 25301      '選択食数一覧表
        p_hShokusuuList_M_1 = 25311     '食数一覧表(月令)
        p_hShokusuuList_M_2 = 25312     '食数一覧表(月令)
        p_hShokusuuNikkei = 25331       '食数日計表
        ''' <summary>
        ''' These three break the ascending order: they sit among the 253xx numbers but carry 26281
        ''' to 26283. Sorting by value therefore places them after p_hSisetuChouriShokusuuList at
        ''' 26271, the highest of the other numbers.
        ''' </summary>
        p_hRyobetuShokusuuList1 = 26281 '料理食数一覧表
        p_hRyobetuShokusuuList2 = 26282
        p_hRyobetuShokusuuList3 = 26283
        p_hHacchuu1 = 25341             '発注書
        p_hHacchuu2 = 25342             '発注書
        p_hGyoHacchuuList = 25351       '業者別発注一覧表
        p_hShnKenshuu1 = 25361          '食品検収票
        p_hShnKenshuu2 = 25362          '食品検収票
        ''' <summary>
        ''' p_hShnKenshuu3 is 25611, far above its two neighbours at 25361 and 25362, and falls just
        ''' after p_hSelectMenuKei at 25601.
        ''' </summary>
        p_hShnKenshuu3 = 25611
        p_hShnSuitou = 25371            '推定在庫一覧表
        p_hZaikoList = 25381            '在庫一覧表
        p_hTanaorosiList = 25391        '棚卸一覧表
        p_hGyoShiharai = 25401          '業者別支払一覧表
        p_hGyoShiharaiKei_M = 25411     '業者別支払計
        p_hGyoShiharaiKei_Y = 25421     '業者別支払計
        p_hKyushokuZairyoKei = 25431    '給食使用食材料計(廃棄率)
        p_hKyushokuZairyoAvg = 25432    '給食使用食材料計
        p_hKyushokuZairyoDayKei = 25441 '給食使用食材料計
        p_hKonGenkaCalc = 25451         '献立原価計算
        p_hUseShnSum = 25461            '給食使用食品集計表
        p_hNyushosyaList = 25471        '入所者一覧表
        p_hKasanHikasanKei = 25481      '加算・非加算計
        p_hKojinShokureki = 25491       '個人食歴
        p_hKojinAlyJokyoChk = 25501
        p_hKojinAlyShnUseKon = 25511
        p_hKojinAlyShnUseKonShn = 25512
        p_hTukibetuSokutei = 25521
        p_hTaijuuSuiiGraph = 25531
        p_hShokusatu = 25541
        p_hHaizenList = 25551
        p_hShokusyuKanjaList = 25561    '食種別入所者状況一覧表
        p_hNyushosyaChangeList = 25571  '入所者変更一覧表
        p_hHaishokuList = 25581
        p_hKojinShokusuuKanri = 25591
        p_hSelectMenuKei = 25601
        p_hShokusyuList = 26011
        p_hKijunchi = 26021
        p_hGyousha = 26031
        p_hKirikata = 26041
        p_hShnKouseiMst = 26051
        p_hShnKouseiList = 26061
        p_hShnKouseiEiyoka = 26071
        p_hNenreibetuSessyuAvg_1 = 26081
        p_hNenreibetuSessyuAvg_2 = 26082
        p_hRyoList = 26091
        p_hRyouriShousai = 26101
        p_hRyouriRecipe = 26111
        p_hShnList1 = 26121
        p_hShnList2 = 26122
        p_hShnList3 = 26123
        p_hShnList4 = 26124
        p_hShnList5 = 26125
        p_hShnList6 = 26126
        p_hShnList7 = 26127
        p_hAllergy = 26131
        p_hShokuhinGun = 26141
        p_hHoliday = 26151
        p_hSystemList = 26161
        p_hSisetuInfo = 26171
        p_hUserKanriList = 26181
        p_hSanchi = 26191
        p_hNyushosyaKbnList = 26201
        p_hThouriKeijouList = 26211
        p_hSippeiList = 26221
        p_hTokkiJikouList = 26231
        p_hTouHeyaList = 26241
        p_hChouriKeitaiList = 26251
        '2013・11・19追加
        p_hSisetuChouriShokusuuList = 26271
        '計画表のみ
        p_hShnKanetukakou = 25621
        ''' <summary>
        ''' Both names repeat numbers declared above, 25511 and 25512, so they add no new codes.
        ''' </summary>
        gmnPrt25511 = 25511     'p_hKojinAlyShnUseKonと同じ
        gmnPrt25512 = 25512     'p_hKojinAlyShnUseKonShnと同じ
        ''' <summary>
        ''' These m_ names reuse the screen codes 103 to 117 from the g_ block. For example,
        ''' m_shokuhingun equals g_shngun at 114, and m_shuuhouBun equals g_shuuhou at 117.
        ''' </summary>
        m_gyousha = 103         'g_gyoushaと同じ
        m_sanchi = 104          'g_sanchiと同じ
        m_arlkmk = 105          'g_arlkmkと同じ
        m_shiharai = 106        'g_shiharaiと同じ
        m_kozuke = 108          'g_kozukeと同じ
        m_shokuhingun = 114     'g_shngunと同じ
        m_kirikata = 115        'g_kirikataと同じ
        m_shuuhouBun = 117      'g_shuuhouと同じ
        ''' <summary>
        ''' The 700 block covers g_master and m_kjkbo to m_shuuhonmst_master at 700 to 706, and
        ''' p_System to p_BunruiKoumoku at 710 to 714. In value it falls between the 6xx and 25xxx
        ''' groups, although it is declared last.
        ''' </summary>
        g_master = 700          'マスタ
        m_kjkbo = 701
        m_gyousha_master = 702
        m_sanchi_master = 703
        m_shnkosei_master = 704
        m_shiharai_master = 705
        m_shuuhonmst_master = 706
        p_System = 710          'システム
        p_Sisetu = 711          '施設
        p_Kijun = 712           '基準
        p_KinmuBunrui = 713
        p_BunruiKoumoku = 714
    End Enum
    ''' <summary>
    ''' Codes are grouped by thousands per area. Each labelled block near the end continues just
    ''' past the last number of the matching earlier block, so the only repeated numbers are the
    ''' gam/k_jsk pairs and m_nyusyosha. Values reach 90168, so they need a full Integer.
    ''' </summary>
    Public Enum e_data_kind
        'Amt_kbn(0)
        m_system = 1001                 'システム
        m_sisetsu = 1002                '施設
        m_kirikata = 1003               '切り方
        m_sanchi = 1004                 '産地
        m_arlkmk = 1005                 'アレルギー項目
        m_shuuhouBun = 1006             '食品分類
        m_shiharai = 1007               '支払分類
        m_gyousha = 1008                '業者
        m_seibun = 1009                 '成分
        m_shokuhin_serch = 1010         '食品検索
        m_shokuhin = 1011               '食品
        m_arlshn = 1012                 'アレルギー食品 g_arlkmk_shnの引数に使用
        m_fukugou = 1013                '蛋白質複合体
        m_timekbn = 1014                '時間区分
        m_holiday = 1015                '予定表設定
        m_gamen_print = 1016            '画面設定
        m_kenshokukomoku = 1017         '検食項目
        m_kozuke = 1018                 '下ごしらえ
        m_gakunen_cls = 1019            '学年・クラス
        m_kijunchi = 1020               '基準値
        ''' <summary>
        ''' m_shokuhingun takes 1022, so 1021 has no name. After 1049 the next value is 1071.
        ''' </summary>
        m_shokuhingun = 1022            '食品群
        m_shnkenshu = 1023              '食品検収
        m_ssusetKbn = 1024              '食数設定
        m_eiyoka = 1025                 '栄養価
        m_kanzan = 1026                 '換算比
        m_ryokbn = 1027                 '料理区分
        m_zairyo = 1028                 '材料
        m_eda = 1029                    '枝
        m_ryori_shn = 1030              '料理食品
        m_ryori = 1031                  '料理レシピ
        m_ryo_mei = 1032                    '料理名
        m_ryo_mei2 = 1033                   '料理名器
        m_ryo_mei3 = 1034                   '料理名
        m_shnksi = 1035
        m_sisetu_shokusyu = 1036        '施設食種
        m_out_eiyoka = 1037             '栄養計算出力項目
        m_out_eiyoka_all = 1038         '栄養価計算出力項目(全件)
        m_ouin = 1039                   '押印
        m_sisetu_gen_kbn = 1040         '施設現員
        m_netu = 1041                   '熱量
        m_sisetu_kanzan = 1042          '施設換算比率
        m_shokusyu = 1043               '食種
        m_base_value = 1044             '単価
        m_sisetu_kbn = 1045             '施設区分
        m_version = 1046                'バージョン
        m_version_dist = 1047           'ディストリビューション情報
        m_chouri = 1048                 '調理区分
        m_shokuhingun2 = 1049           '栄養価計算書用食品群

        m_gakunen_kanzan = 1071         '学年換算
        m_koduke_set_base = 1072
        m_koduke_set = 1073
        m_koduke_base = 1074
        m_user = 1075                   '利用者管理
        m_user2 = 1076                   '利用者管理

        m_server_info = 1077            'サーバー情報
        t_status_kanri = 1078           'ステータス管理

        m_eiyo_setsumei = 1101          '栄養素説明

        'Amt_kbn(1)
        m_shokusyu_arl = 1201               '食種別目標
        m_eiyo_avg = 1202                   '栄養量平均基準
        m_hacchushukei = 1203               '発注集計(未使用)
        m_shokuji_base = 1204               '食事回数基礎(未使用)
        m_nyusyosya = 1205                  '入所者設定
        m_sisetu_time = 1206                '施設_時間
        m_sisetu_time2 = 1207               '施設_時間
        m_sisetu_nyuusyosya = 1208          '施設別_入所者設定
        m_chokei = 1209                     '集計表(未使用)
        m_tokki = 1210                      '特記事項
        m_sippei = 1211                     '疾病

        m_shnksi_grp = 1212                 '食材種_グループ
        m_shnksi_base = 1213                '食材種_畑
        m_shnksi_avg_base = 1214            '食材種_平均量基準
        m_shnksi_avg_make = 1215            '食材種_平均量設定
        m_shnksi_avg_make_shn = 1216        '食材種_食品
        m_byoutou = 1217                    '病棟
        m_shnksi_base_val = 1218            '食材種_単価
        m_shnksi_wariate = 1219             '食材種_割り当て
        m_ryo_daigae = 1220                 '料理_代替
        m_ryori_shn_tnk = 1221              '料理食品(単価)
        m_shn_ksi_eiyoka = 1222             '献立栄養価

        m_shokuji_ptn = 1223                '食事パターン
        m_shokuji_ptn_name = 1224           '食事パターン名
        m_nyusyosya2 = 1225                  'ニューDB用入所者（サーバー集計）
        m_chouri2 = 1226
        m_ryo_mei_sisetu1 = 1227             '施設料理名１（料理名マスタ）
        m_ryo_mei_sisetu2 = 1228             '施設料理名２（料理名マスタ）
        m_ryo_mei_sisetu3 = 1229             '施設料理名３（料理名マスタ）
        m_sisetu_chouri_ssu = 1230           '施設_調理食数
        m_ryori_sisetu_chouri_ssu = 1231             '料理_施設_調理食数


        'Amt_kbn(2)
        k_gen1 = 2001                '原案(料理)
        k_gen2 = 2002                '原案(料理数)
        k_gen3 = 2003                '原案選択(料理)
        k_gen4 = 2004                '原案複写(選択)
        k_gen5 = 2005                '原案選択(表示)
        k_gen6 = 2006                '原案曜日
        k_gen7 = 2007                '原案料理(献立登録)
        k_gen8 = 2008                '原案料理(献立登録)大分類
        k_gen9 = 2009                '原案料理(献立登録)中分類
        k_gen10 = 2010                '原案料理(献立登録)小分類
        k_gen22 = 2022                '原案摂取量登録
        k_gen23 = 2023                '原案料理摂取量登録
        k_gen29 = 2029                '原案検索画面
        k_kon1 = 3001                 '献立(内容)
        k_kon2 = 3002                 '献立(内容)
        k_kon3 = 3003                 '献立選択
        k_kon4 = 3004                 '献立複写
        k_kon5 = 3005                 '献立選択(表示)
        k_kon6 = 3006                 '献立曜日
        k_kon7 = 3007                 '献立食数(登録)
        k_kon8 = 3008                 '献立芹付(大分類)
        k_kon9 = 3009                 '献立芹付(中分類)
        k_kon10 = 3010                 '献立芹付(小分類)
        k_kon22 = 3022                 '実施献立入力
        k_kon23 = 3023                 '実施料理摂取量登録
        k_kon26 = 3026                 '実施 単価
        k_kon27 = 3027                 '実施 重量
        k_kon28 = 3028                 '実施 検索画面
        k_kon29 = 3029                '献立検索画面
        k_kon30 = 3030                 '実施料理単価登録
        ''' <summary>
        ''' Each s_shs value is 4000 plus the suffix in its name, so s_shs21 is 4021. The numbers
        ''' 4012 to 4020, 4022 and 4023 have no names.
        ''' </summary>
        s_shs1 = 4001               '施設_パターン
        s_shs2 = 4002               '施設_利用者
        s_shs3 = 4003               '施設_摂取量(検索)
        s_shs4 = 4004               '施設_摂取量(選択)
        s_shs5 = 4005               '施設_摂取量(入力)
        s_shs6 = 4006               '施設_状況
        s_shs7 = 4007               '施設_入所者
        s_shs8 = 4008               '施設_入所者-検索
        s_shs9 = 4009               '施設_入所者セットアップ
        s_shs10 = 4010               '施設_入所者-料理パターン
        s_shs11 = 4011               '施設_入所者-事情
        s_shs21 = 4021              '施設_摂取量-0FB対応-
        s_shs24 = 4024              '施設_摂取量-選択-
        s_shs25 = 4025              '入所者料理
        s_shs26 = 4026              '予約料理
        s_shs27 = 4027              '前日残ほ料理
        s_shs28 = 4028              '単品追加料理
        s_shs29 = 4029
        s_shs30 = 4030              '料理別入所者
        s_shs31 = 4031              '入所者別
        ''' <summary>
        ''' j_kjn21 to j_kjn28 are 4501 to 4508, so here the value is 4480 plus the suffix rather
        ''' than 4000 plus the suffix as in s_shs.
        ''' </summary>
        j_kjn21 = 4501              '観察
        j_kjn22 = 4502              '観察-検警
        j_kjn23 = 4503              '観察-料理
        j_kjn24 = 4504              '観察-調査
        j_kjn25 = 4505              '観察-計上
        j_kjn26 = 4506              '観察-会食
        j_kjn27 = 4507              '観察-中検
        j_kjn28 = 4508              '観察-
        ''' <summary>
        ''' m_shnSeiMst3 at 5032 is followed by m_shnMst1 at 5034, leaving 5033 unnamed.
        ''' m_shnKsiMst1 at 5039 sits inside the m_shnMst run, between m_shnMst5 at 5038 and
        ''' m_shnMst6 at 5040.
        ''' </summary>
        m_shnSeiMst1 = 5030         '食品照会
        m_shnSeiMst2 = 5031         '食品照会-食品検索
        m_shnSeiMst3 = 5032         'マスタ_食表示
        m_shnMst1 = 5034            'マスタ_料理
        m_shnMst2 = 5035           'マスタ_料理(調理)
        m_shnMst3 = 5036           'マスタ_料理(検索)
        m_shnMst4 = 5037           'マスタ_料理(
        m_shnMst5 = 5038           'マスタ_料理(
        m_shnKsiMst1 = 5039              'マスタ_料理(
        m_shnMst6 = 5040              'マスタ_料理(
        m_shnMst7 = 5041              'マスタ_料理(
        m_shnMst8 = 5042              'マスタ_料理(
        m_shnMst9 = 5043              'マスタ_料理(
        m_shnMst10 = 5044             'マスタ_料理(
        ''' <summary>
        ''' h_hacDataMove1 through h_hacShiyoMax fill 6001 to 6011. The h_hac names equal 6000 plus
        ''' their suffix, as h_hac21 is 6021.
        ''' </summary>
        h_hacDataMove1 = 6001               '発注
        h_hacDataMove2 = 6002               '発注
        h_hacDataMoveCheck = 6003           '発注検索
        h_hacDataMoveMeisai = 6004          '発注明細
        h_hacIppan = 6005                   '発注
        h_hacIkkatu = 6006                  '発注
        h_hacGyosya = 6007                  '発注
        h_hacDataCheck = 6008               '発注
        h_hacDataHacCheck = 6009            '発注
        h_hacReleaseSelect = 6010           '発注
        h_hacShiyoMax = 6011
        h_hac21 = 6021              '発注-
        h_hac25 = 6025              '発注-
        h_hac26 = 6026              '発注-
        h_hac27 = 6027              '発注-
        ''' <summary>
        ''' Each k_jsk value is 7000 plus the suffix. There is no k_jsk5, k_jsk7 or k_jsk8, so 7005,
        ''' 7007 and 7008 have no name.
        ''' </summary>
        k_jsk1 = 7001               '給食実績
        k_jsk2 = 7002               '給食実績
        k_jsk3 = 7003               '給食実績
        k_jsk4 = 7004               '給食実績
        k_jsk6 = 7006               'ＯＪＴ計画
        k_jsk9 = 7009
        k_jsk21 = 7021
        k_jsk22 = 7022
        k_jsk23 = 7023
        k_jsk29 = 7029
        'Amt_kbn visible panel用
        n_sisetu = 8001
        n_eda = 8002
        n_genkbn = 8003
        n_shokusyu = 8004
        n_sisetukbn = 8005
        n_timekbn = 8006
        n_gyousha = 8008
        n_gyousha_rnm = 8009
        n_shnksisbun = 8010
        n_shnksi = 8011
        n_shnksisbun_t = 8012
        n_Shn = 8013
        n_Yobina = 8014
        n_koduke_tani = 8015        '下ごしらえ単位
        n_gakunen = 8016        '学年
        n_sisetu_rnm = 8017      '施設略称
        n_chourikeitai = 8018      '調理形態
        n_chori_dai = 8019      '大分類
        n_chori_sho = 8020      '小分類
        n_ryo_kbn = 8021        '料理区分
        n_zai_kbn = 8022        '材料区分
        n_koduke_settei = 8023    '下ごしらえ設定
        n_ryouri = 8024       '料理
        n_sel_menu = 8025       '選択献立
        n_siharaibun = 8026       '支払分類
        n_hatyu_grp_name = 8027   '発注グループ名称
        ''' <summary>
        ''' This name and the seven after it have no initializer, so they count on from
        ''' n_hatyu_grp_name at 8027: n_shnksi_grp is 8028 and n_shokusyu_hatyu is 8035. A name
        ''' added at the end of this run would take 8036, which m_shisetsu_sel already uses further
        ''' down.
        ''' </summary>
        n_shnksi_grp       '食材種グループセレクトメニュー
        n_shokusyu_mst       '食種セレクトメニュー
        n_nyushosyakbn      '入所者区分
        n_byoutou_byou      '病棟
        n_byoutou_heya      '病棟部屋
        n_base_kon_no
        n_ryouri2   '料理2
        n_shokusyu_hatyu    '発注用食種
        'Amt_kbn(9)
        p_Print2_yti = 9002            'ＩＤページプリント
        p_Print2_jsk = 9003            'ＩＤページプリント
        p_Print3_yti = 9004            '入所者区分別一覧表
        p_Print3_jsk = 9005            '入所者区分別一覧表
        p_Print4_yti = 9006            '献立予定表
        p_Print4_jsk = 9036            '献立予定表
        p_Print5_yti = 9008            '摂取量記録表（月令）
        p_Print5_jsk = 9009            '摂取量記録表（月令）
        p_Print6 = 9010            '摂取量推移表（学年）
        p_Print7 = 9011            '食品使用量集計表
        p_Print8_yti = 9012            '1食品使用量一覧表
        p_Print8_jsk = 9013            '2食品使用量一覧表
        p_Print11 = 9016            '客数表
        p_Print12 = 9017            '献立表
        p_Print14 = 9019            'アレルギー対応献立一覧表
        p_Print15 = 9020            '料理調理指示表
        p_Print16 = 9021            '検食簿（調理者兼栄養士）
        p_Print17_yti = 9022            '検食簿（栄養士）各学年
        p_Print17_jsk = 9023            '検食簿（栄養士）各学年
        p_Print18_yti = 9024            '検食簿（栄養士）各学年
        p_Print19 = 9025            '給食日誌
        p_Print20 = 9026            '人員台帳
        p_Print21_jsk = 9027            '保存食日誌
        p_Print22 = 9028            '発注書書
        p_Print23 = 9029            '検収書
        p_Print25 = 9031            '業者別支払一覧表
        p_Print26 = 9032            '業者別支払計
        p_Print27 = 9033            '使用食品支出金額一覧表
        p_Print28 = 9034            'マスタ情報
        p_Print29 = 9035            '一覧表
        p_Print30 = 9037            '給食管理定期報告用の栄養量の報告
        p_Print31_yti = 9038            '各種情報(幼稚園）
        p_Print31_jsk = 9039            '各種情報(小学校）
        p_Print21_yti = 9040            '保存食日誌
        p_Print32_yti = 9041            '適時実施献立確認表
        p_Print2_gen = 9042            '原案アンケ絡入力票                       　適時実施献立確認表中の帳票
        p_Print3_gen = 9043            '原案アンケ食品必要量の調査                 適時実施献立確認表中の帳票
        p_Print101_yti = 9071   'マスタ食品メニュー表(幼稚園)
        p_Print102_yti = 9072   '食品詳細メニュー表(幼稚園)
        p_Print103_yti = 9073   '補助用食品吸い上げメニュー表(幼稚園)
        p_Print103_jsk = 9074   '食品吸い上げメニュー表(幼+小)
        p_Print104_yti = 9075   'マスタ用料理検索メニュー(幼稚園)
        p_Print104_jsk = 9076   '料理検索メニュー(幼+小)
        p_Print105_khn = 9077   '適時実施献立　入力用紙
        p_Print106_khn = 9078   '適時実施献立　調査依頼用紙
        p_Print107_yti = 9079   '手配工程表(幼稚園)
        p_Print108_yti = 9080   '献立表(幼稚園)
        ''' <summary>
        ''' Some names from here on carry five-digit values formed by appending a digit, such as
        ''' p_Print108_yti2 at 90801 beside p_Print108_yti at 9080. Ordering by value therefore
        ''' separates them from their base codes.
        ''' </summary>
        p_Print108_yti2 = 90801  '献立表(幼稚園)
        p_Print109_yti = 9081   'バイキング献立表(幼稚園)
        p_Print110_yti = 9082  '栄養価調査(幼稚園)
        p_Print110_yti2 = 90821  '栄養価調査(幼稚園)
        p_Print111_yti = 9083  'マスタ料理献立表(幼稚園)
        p_Print112_yti = 9084  '業者別発注書(幼稚園)
        p_Print113_yti = 9085  '給食提供一覧表(幼稚園)
        p_Print113_jsk = 9086  '給食提供一覧表(幼稚園)
        p_Print114_yti = 9087  '月間食数調査表
        p_Print115_yti = 9088  '保存食日誌(児童)
        p_Print115_yti2 = 90881   '保存食日誌(幼)※調理工程は2・3行のサイズ
        p_Print116_yti = 9089  '実食録(幼稚園)
        p_Print116_jsk = 90891  '実食録・所見(児童)
        p_Print117 = 9090  '検食簿(児童)
        p_Print118 = 9091  '給食日誌(児童)
        p_Print119_khn = 9092  '食直氏名一覧表(栄養)
        p_Print120_khn = 9093  '食直氏名一覧表(シンプル)
        p_Print121 = 9094  '栄養価計算書
        p_Print122 = 9095  '調理手配書(全共給対応)
        p_Print123 = 9096  '献立表(全共給対応)
        p_Print124 = 9097  '食品照会(年齢・食品単価あり/なし)
        p_Print125 = 9098  '給食時人員台帳(児童)
        p_Print126 = 9099  '献立一覧
        ''' <summary>
        ''' p_Print127 onward continue at 90100 rather than 9100 and run to p_Print150_yti at 90125.
        ''' The later report block picks up at 90126.
        ''' </summary>
        p_Print127 = 90100  '集計表
        p_Print128 = 90101  '成分表
        p_Print129 = 90102  '集計表
        p_Print130 = 90103  '成分表
        p_Print131_yti = 90104   '食品配食表
        p_Print131_jsk = 90105   '食品配食表
        p_Print132_yti = 90106   '入所者区分別配食表
        p_Print132_jsk = 90107   '入所者区分別配食表
        p_Print133 = 90108   '献立表(全)
        p_Print134 = 90109   '献立表(主食副食)
        p_Print135 = 90110   '献立表(中欄)
        p_Print136 = 90111   '献立表(主食副食中欄)
        p_Print137 = 90112   '献立表栄養価
        p_Print138 = 90113   '食品使用量集計表(月間食品使用量集計表)
        p_Print139 = 90114   '1食品使用量一覧表(食品使用量一覧表)
        p_Print140 = 90115   '献立表(カレンダー帳票)
        p_Print141 = 90116   '汎用料理表示
        p_Print142 = 90117   '汎用料理表示
        p_Print143 = 90118   '献立表(汎用料理表示)
        p_Print144 = 90119   '月間献立主食副食中欄
        p_Print145 = 90120   '月間献立主食副食中欄
        p_Print146_yti = 90121   '栄養価調査
        p_Print147 = 90122   '高校向け栄養価調査
        p_Print148_yti = 90123  '芹付確認表
        p_Print149_yti = 90124
        p_Print150_yti = 90125   'レシピ
        'Amt_kbn dialog用
        o_ryo_sel = 9903        '料理セレクト
        o_menu = 9990            'メニュー
        o_calsys = 9998            'SolvedorSystem
        o_tbllst = 9999            'テーブル定義
        '原案(clsDbSqlGen)
        k_gen_attestation = 2030
        k_gen_attestation2 = 2031
        k_gen_disp_meal_base_food = 2032
        k_getListMealData = 2033
        k_gen_SelectMenu = 2034
        '献立(clsDbSqlKon)
        k_kon = 3031
        k_kon_data_shokuzai = 3032
        k_kon_tsk = 3033
        k_kon_kaori = 3034
        k_menu = 3035
        k_memo = 3036
        k_kon_kaori_ryouri = 3037
        k_cost_chk = 3038
        k_kon_shokuzei_menu = 3039
        k_menu_shokuzai = 3040
        k_kon_kaori2 = 3041
        k_kon_kakutei = 3042
        k_kon_kaori_ryouri2 = 3043
        k_kon_kaori_reg = 3044
        j_kon3 = 3045
        k_yotei3 = 3046
        k_jyis3 = 3047
        k_yotei30 = 3048
        k_jisseki30 = 3049
        k_yot = 3050
        k_jis = 3051
        k_data_ren = 3052
        '食数(clsDbSqlShs)
        y_sisetu_shs_syo = 4032
        j_sisetu_shs_syo = 4033
        t_yotei_ninzu = 4034
        t_jitu_ninzu = 4035
        '個人(clsDbSqlKojin)
        個人情報 = 4509
        個人履歴 = 4510
        個人測定結果 = 4511
        帳票個人履歴 = 4512
        個人帳票全項目 = 4513
        個人帳票非計画 = 4514
        個人帳票履歴条件 = 4515
        '食品(clsDbSqlShn)
        SH_SHOHIN = 5045
        SS_SEIBUN_ALL = 5046
        MAX_SEIBUN_CD = 5047
        SH_SEIBUN = 5048
        MAX_HINCD = 5049
        SEIBUN_HYO_SHOHIN = 5050
        SS_SEIBUN = 5051
        SS_SHOHIN = 5052
        SL_ALL = 5053
        FS_KOUSEI = 5054
        MAX_HYOJI = 5055
        MAX_SW_KOUSEI = 5056
        MAX_SW_GYOUSHA = 5057
        SH_SHOHIN_ALL = 5058
        '発注(clsDbSqlhac)
        all_cmn_05 = 6028
        all_cmn_06 = 6029
        all_cmn_07 = 6030
        all_cmn_08 = 6031
        all_cmn_08_01 = 6032
        all_cmn_08_02 = 6033
        all_cmn_19 = 6034
        all_cmn_20 = 6035
        all_cmn_21 = 6036
        all_cmn_23 = 6037
        all_cmn_24 = 6038
        sisetu_cmn_08_02 = 6039
        sisetu_cmn_23_02 = 6040
        sisetu_cmn_23_03 = 6041
        sisetu_cmn_23_06 = 6042
        '実績(clsDbSqlJsk) 同じ番号のk_jskと同じ値
        gam_data_kintai_sinsei = 7001
        gam_data_kintai_suuryouryouhinmeisai = 7002
        g_am_data_mikaku = 7003
        gam_data_kintai_mikaku = 7006
        g_amGrp_para_Plan_Menu = 7009
        ti_su = 7021
        book_dairyoryouhityou = 7022
        kintai_suuryou_comment_p = 7023
        g_amGrp_para_Plan_Menu_JisiEntry = 7029
        '名称リスト(clsDbSqlNm)
        m_shisetsu_sel = 8036
        m_konrei_sel = 8037
        m_konrei_genan_sel = 8038
        m_shisetsu_syokushu_sel = 8039
        m_shisetsu_syokushu_cmb = 8040
        m_syokushu_sel = 8041
        m_sisetsu_category_sel = 8042
        m_shisetsu_jikan_sel = 8043
        m_gyousha_sel = 8044
        m_gyousha_mei_sel = 8045
        m_syoubunrui_sel = 8046
        m_syokuhin_kousei_sel = 8047
        t_syokuhin_kousei_cmb = 8048
        m_syokuhin_seibun_sel = 8049
        m_sisand_sel = 8050
        m_ko_tani_sel = 8051
        m_gakunen_sel = 8052
        m_syzm_sel = 8053
        m_chourikeitai_sel = 8054
        m_chourikeitai_Dsel = 8055
        m_chourikeitai_Ssel = 8056
        m_ryouritorokukubun_sel = 8057
        m_zairyou_sel = 8058
        m_kogurishu_sel = 8059
        m_ryouri_sel = 8060
        m_ryouri_sel_ch = 8061
        m_shiharai_bunrui_sel = 8062
        m_shisetsu_sGrp_sel = 8063
        m_shokuhin_kousei_group_sel = 8064
        m_shisetsu_syokushu_kubun_sel = 8065
        m_buil_syokushu_kubun_sel = 8066
        m_room_syokushu_kubun_sel = 8067
        m_yotei_konrei_gennsann_kubun_sel = 8068
        '帳票(clsDbSqlPri)
        Plan_Syokuzi = 90126
        Jissi_Syokuzi = 90127
        Kihon_Syokuzi = 90128
        Plan_sisyoku = 90129
        Jissi_sisyoku = 90130
        Kihon_Sisyoku = 90131
        PlanKikanMemo = 90132
        Plan_Kokurui = 90133
        Jissi_Kokurui = 90134
        Kihon_sisyou = 90135
        Kihon_kaihi = 90136
        Plan_kaihi = 90137
        Jissi_kaihi = 90138
        HukugouSyokuhin = 90139
        Kei_kouKmk = 90140
        Sisetu = 90141
        Kihon_sisyou_syoku = 90142
        Januzu_syokuhin = 90143
        SisetuSize_syokuhin = 90144
        SisetuSize_sisyoku = 90145
        KobetuSize_sisyoku = 90146
        KobetuSize_sisyokuTyuuBun = 90147
        Kobetu_ryouSisyoku = 90148
        SisetsuSize_taika_syuukei = 90149
        SisetuSize_taikaiKikan_syuukei = 90150
        Kobetu_ryouSisyokuMeisai = 90151
        HukugouSyokuhinList = 90152
        Hattyu_syuukei = 90153
        Hattyu_syuukeiBikou = 90154
        Hattyu_ichiran = 90155
        Hattyu_ichiranBikou = 90156
        Nouhin_syuukei = 90157
        SisetuSyokuzaiLot = 90158
        Plan_kaihiSyokuzaiLot = 90159
        Jissi_kaihiSyokuzaiLot = 90160
        KaihiKikanMemo = 90161
        JissiKikanMemo = 90162
        vw_List_ksn_eiyoka_keisan_sub_menu = 90163
        vw_List_ksn_eiyoka_keisan_sub_subGr_menu = 90164
        v_shokuji_keisiki_m = 90165
        v_shokuji_keisiki_s = 90166
        ''' <summary>
        ''' 26061 lies far outside this enum's own ranges, and no other name in e_data_kind uses it.
        ''' </summary>
        f_shokuji_keisiki_m = 26061       '食品構成割当一覧表の出力栄養価設定の画面帳票番号（p_hShnKouseiList）
        t_eiyou = 90168
        ''' <summary>
        ''' m_nyusyosha and m_nyusyosya are one value, 1205.
        ''' </summary>
        m_nyusyosha = 1205             'm_nyusyosyaと同じ
    End Enum

    ''' <summary>
    ''' any is 0, so an unset e_chk_kind reads as any. The others run 1 to 5.
    ''' </summary>
    Public Enum e_chk_kind
        any = 0     'なんでもOK
        time_kbn = 1     '時間区分しばり
        time_kbn_3 = 2     '時間区分 3食
        alrmark = 3     'アレルギー記号確認
        all = 4             '全て
        withoutZenjitu = 5  '前日以外
    End Enum

    Public Enum e_cmb_kind
        any = 0            'なんでもOK
        kon_gen_no = 1                  'キーNO
        hattyu_grp_no = 2               '発注Gキーno
        sisetu_kbn = 3                  '施設区分
        sisetu_nm = 4                   '施設名
        eda = 5                         '枝
        shokusyu = 6                    '食種
        time_kbn = 7                    '時間区分
        time_select = 8                  '時間選択
        todofuken = 10                  '都道府県
        nouhin_shitei = 11              '納品指定
        kazei_kbn = 12                  '課税区分
        hachu_kbn = 13                   '発注区分
        kon_no = 14                     '献立No.
        koduke_tani = 15            '下ごしらえ単位
        kiso_3color = 16            '基礎3色
        gakunen = 17                '学年
        gyousha = 18                '業者設定数量単位No
        shnkousei = 19              '食品構成区分
        sisetu_rnm = 20             '施設略称
        shiharaibun = 21            '支払分類
        chourikeitai = 22           '調理形態
        ryourinm = 23               '料理名
        chori_dai = 24          '調理大分類
        chori_sho = 25          '調理小分類
        ryo_kbn = 26                '料理区分
        zai_kbn = 27                '材料区分
        koduke_settei = 28      '下ごしらえ設定
        kon_kbn = 29            '献立区分
        ryouri = 30            '料理
        chori_dai2 = 31             '調理大分類2
        chori_sho2 = 32             '調理小分類2
        gyousya_rnm = 33            '業者略称
        shnksi_grp = 34             '食品構成区分
        shokusyu_mst = 35           '食種マスタ
        nyushosya_nm = 36           '入所者
        byoutou_byo = 37            '病棟
        byoutou_heya = 38           '病棟部屋
        base_kon_no = 39        'ベース献立No
        sex = 40        '性別
        chori_dai_blank = 41             '調理大分類
        chori_sho_blank = 42             '調理小分類
        chori_dai2_blank = 43            '調理大分類2
        chori_sho2_blank = 44             '調理小分類2
        ryouri2 = 45            '料理
        sisetu_nm2 = 46             '施設名
        sisetu_rnm2 = 47            '施設略称
        ryo_shokusuu_copy = 48             '料理食数複写
        shokusyu_hachu_grp = 49  '発注用食種グループ
        Jisseki_shisetu = 50
        Hatyu_sisetu = 51
        Jisseki_edaban = 52
        Yoteikanri_genkbn = 53
        Jisseki_shokusyu = 54
        Shokusyu_hatyu = 55
        Timekbn = 56
        Time = 57
        Day = 58
        Zeikbn = 59
        Shouhinkbn = 60
        Kontable = 61
        Kodumi_tani = 62
        Nakamaclass = 63
        Gyousha_rnm_rireki = 64
        Hatyu_sisetu_rnm = 65
        Kdskeiseirui = 66
        Siharaibun = 67
        Chori_dai_hyoujimei = 68
        Chori_sho_hyoujimei = 69
        Chori_dai_hyoujimei_teirei = 70
        Chori_sho_hyoujimei_teirei = 71
        Chori_dai_hyoujimei_Jisseki = 72
        Chori_sho_hyoujimei_Jisseki = 73
        Chori_dai_hyoujimei_teirei_Jisseki = 74
        Chori_sho_hyoujimei_teirei_Jisseki = 75
        Koduke_hyoujimei = 76
        Konkbn_mst = 77
        Hatuyu_name_sisetu = 78
        Nyushosyakbn = 79
        Byoutou = 80
        Byoutoubetu_heyabangou = 81
        gakkou = 82
        syokuhin = 83
        siharai = 84
        ryori_keitai = 85
        jiin = 86
        shisetsu = 87
        syokushu = 88
        shisetsu2 = 89
        menu1 = 90
        shisetsukbn = 91
        address = 92
        targetdays = 93
        taxkbn = 94
        hasyuukbn = 95
        menu_no = 96
        tani = 97
        kisyokaisou = 98
        r_moto = 99
        ryouri_moto = 100
        zg_cyouzai = 101
        zg_sinai = 102
        r_moto_sub = 103
        ryouri_moto_sub = 104
        zg_syokuzai = 105
        zg_sinai_sub = 106
        ryouri_kbn = 107
        zairyou_kbn = 108
        menu_kbn = 109
        kihon_no = 110
        Kousei = 111
    End Enum

    ''' <summary>
    ''' dk_stop, cancel and dk_close share 3, and dk_skip and dk_recent share 2. Values 6 and 7 are
    ''' unused, and sel_next starts at 8. There is no 0 member, so an unset value matches no name.
    ''' </summary>
    Public Enum e_dk_kakunin
        dk_exec = 1     '動作確認済
        dk_skip = 2     '飛ばし
        dk_stop = 3     '中止
        cancel = 3          'dk_stopと同じ
        delete_on = 4       '削除する
        delete_notexec = 5  '削除しない
        dk_recent = 2       'dk_skipと同じ
        dk_close = 3        'dk_stopと同じ
        sel_next = 8
        sel_no = 9
        sel_cancel = 10
    End Enum

    ''' <summary>
    ''' Numbers are not in declaration order: edit_end (6) and end_exec (7) are declared after
    ''' menu_nomal (10) and menu_sub (11). The values 8 and 9 are unused.
    ''' </summary>
    Public Enum e_gmn_ptn
        serch = 1       '検索
        edit = 2       '新規・編集
        read_only = 3       '読み取り
        edit_new = 4       '新規・編集(２系統)
        all_lock = 5       '全体ロック
        menu_nomal = 10
        menu_sub = 11
        edit_end = 6        '編集終了
        end_exec = 7        '終了処理
    End Enum

    ''' <summary>
    ''' Values step by ten per area. master1 to master3 fill 11 to 13, and kjn is fitted in at 45.
    ''' </summary>
    Public Enum e_gyoumu_kind
        master = 10
        master1 = 11
        master2 = 12
        master3 = 13
        gen = 20
        kon = 30
        shs = 40
        kjn = 45
        shn = 50
        hac = 60
        jsk = 70
        nm = 80
        pri = 90
        oth = 99
        'fncGetTblDataでの呼び名(clsDbMain)
        m_master = 10       'マスター登録
        m_master2 = 11
        m_master3 = 12
        m_master4 = 13
        m_genka = 20        '原案
        m_konsado = 30      '献立
        m_tenpo = 40        '食数
        m_kojin = 45        '個人
        m_shokuhin = 50     '食品
        m_hacchu = 60       '発注
        m_jisseki = 70      '実績
        m_namelist = 80     '名称リスト
        m_print = 90        '帳票
        m_others = 99       'その他
    End Enum

    Public Enum e_col_sizewidth
        small = 1   '数量だけ
        large = 2   '数量と、単価
    End Enum


    Public Enum e_spd_set_tani
        col = 1 '縦方向（行）
        row = 2 '横方向（列）
        cell = 3 'セル
    End Enum

    ''' <summary>
    ''' Values are fixed and not contiguous: 2, 12, 14, 17, 20 to 30, 33 to 37 and 41 to 45 have no
    ''' name. Counting from 0 to the highest value, 56, therefore passes numbers that match no
    ''' member.
    ''' </summary>
    Public Enum e_eiyo_no
        KJ = 0              '熱量(kJ)
        KCAL = 1            '熱量(kcal)
        TANPAKU = 3         '蛋白質(g)
        TANPAKU_D = 4         '蛋白質_動物性(g)
        TANPAKU_S = 5         '蛋白質_植物性(g)
        TANPAKU_AMINO = 6   '蛋白質必須アミノ酸(g)
        SHISHITSU = 7       '脂質(g)
        SHISHITSU_D = 8     '脂質_動物性(g)
        SHISHITSU_S = 9     '脂質_植物性(g)
        TORIASIRU = 10
        TANSUIKABUTU = 11   '炭水化物(g)
        NATORIUMU = 13      'ナトリウム
        KARUSHIUMU = 15      'カルシウム
        MAGUNESHIUMU = 16      'マグネシウム(mg)
        TETSU = 18           '鉄(mg)
        AEN = 19               '亜鉛(mg)
        RECHINORU_TOURYOU = 31
        VITAMIN_D = 32                'ビタミンD
        VITAMIN_B1 = 38                'ビタミンB1(mg)
        VITAMIN_B2 = 39                'ビタミンB2
        NAIASIN = 40                  'ナイアシン
        VITAMIN_C = 46                'ビタミンC
        SIBOUSAN_HOUWA = 47                '脂肪酸_飽和
        SIBOUSAN_IKKA = 48                '脂肪酸_一価
        SIBOUSAN_TAKA = 49                '脂肪酸_多価
        CHOLESTEROL = 50                'コレステロール(mg)
        SHOKUMOTSUSENI_SUI = 51                '食物繊維_水溶(g)
        SHOKUMOTSUSENI_FU = 52                '食物繊維_不溶(g)
        SHOKUMOTSUSENI_SOURYOU = 53                '食物繊維総量(g)
        SHOKUEN_SOTORYO = 54                '食塩相当量(g)
        TANTOU_TOURYOU = 55
        NAIASIN_TOURYOU = 56                'ナイアシン当量
    End Enum

    ''' <summary>
    ''' local_sqlsvr and local_server are both 0, and network_sqlsvr and remote_server are both 1.
    ''' The values 2 and 3 have one name each.
    ''' </summary>
    Public Enum e_con_kind
        local_sqlsvr = 0
        network_sqlsvr = 1
        local_compact = 2
        local_local_db = 3
        local_server = 0    'local_sqlsvrと同じ
        remote_server = 1   'network_sqlsvrと同じ
    End Enum


    ''' <summary>
    ''' The colors run 1 to 17, with [Nothing] at 0 declared after them. The brackets are needed
    ''' because Nothing is a reserved word.
    ''' </summary>
    Public Enum e_color
        btn_sel = 1
        list_lock = 2
        list_head = 3
        btn_kon = 4
        btn_shs = 5
        btn_prt = 6
        tani_back = 7
        tani_back_yti = 8
        tani_back_htu = 9
        tani_back_jsk = 10
        list_sel = 11
        must_input = 12
        gmn_back_gen = 13
        gmn_back_yti = 14
        gmn_back_jsk = 15
        [Nothing] = 0       '色指定なし
        shiroBase = 16      '白(背景)
        black = 17          '黒
    End Enum
    ''各種
    Public Enum e_keyno_gen
        ''' <summary>
        ''' Values are consecutive from 0 in declaration order, which is what lets them work as
        ''' zero-based positions. The same names sit at different positions in e_keyno_kon: timi_div
        ''' is 2 here and 1 there, and shokusyu is 3 here and 2 there.
        ''' </summary>
        kon_gen_no = 0
        kon_ym = 1
        timi_div = 2
        shokusyu = 3
        eda = 4
        kon_no = 5
    End Enum

    Public Enum e_keyno_kon
        sisetu = 0
        timi_div = 1
        shokusyu = 2
        eda = 3
        kon_day = 4
    End Enum

    Public Enum e_keyno_ryo
        tkt_l = 0
        tkt_s = 1
        syokusyu = 2
        daigae = 3
        ryo_no = 4
    End Enum

    ''' <summary>
    ''' No member is 0, so an unset e_kon_kind matches no name. yotei and Keikaku are both 2, and
    ''' jisseki and jissi are both 3.
    ''' </summary>
    Public Enum e_kon_kind
        genan = 1
        yotei = 2
        jisseki = 3
        Keikaku = 2         'yoteiと同じ(計画)
        jissi = 3           'jissekiと同じ
    End Enum
    ''' <summary>
    ''' Unlike e_kon_kind, this enum names 0 as ryo. genan, yotei and jisseki hold the same numbers,
    ''' 1 to 3, as in e_kon_kind, so those three carry over between the enums by value.
    ''' </summary>
    Public Enum e_kon_edit_mode
        ryo = 0
        genan = 1
        yotei = 2
        jisseki = 3
        yotei_yti = 2       'yoteiと同じ
        edit = 4
    End Enum

    ''' <summary>
    ''' read_rcl_yotei and read_rcl_jisi repeat 3 and 4, so only five distinct values exist, 1 to 5.
    ''' </summary>
    Public Enum e_konmei_read_mode
        read_kon = 1
        read_ryo = 2
        read_rcl_yti = 3
        read_rcl_jsk = 4
        read_rcl_yotei = 3  'read_rcl_ytiと同じ
        read_rcl_jisi = 4   'read_rcl_jskと同じ
        read_jis = 5
    End Enum

    ''各時間区分
    Public Enum e_time_kbn
        ''' <summary>
        ''' The meal codes 1 to 5 match e_kon_time_code and e_jikan_kbn by number: lunch at 3 equals
        ''' e_kon_time_code.Lunch and e_jikan_kbn.hiru. kei at 6 and other at 7 line up with
        ''' Keishoku and Other there.
        ''' </summary>
        brkfast = 1    '朝食
        oyatu10 = 2    'おやつ10時    
        lunch = 3      '昼食
        oyatu3 = 4     'おやつ15時
        diner = 5      '夕食
        kei = 6        '計
        other = 7
        Dinner = 5          'dinerと同じ
        ''' <summary>
        ''' NextDay_Lunch takes 8, one past other, while diner and Dinner share 5.
        ''' </summary>
        NextDay_Lunch = 8   '翌日昼食
    End Enum


    ''写真ボタンサイズや参考献立
    Public Enum e_icon_btn_size
        w24h24 = 1              ' 24,24
        w32h32 = 2              ' 32,32
    End Enum
    ''' <summary>
    ''' par is -1, the only negative value here. file through print count 0 to 4.
    ''' </summary>
    Public Enum e_menu_kbn
        par = -1
        file = 0         'ファイル
        edit = 1            '編集
        read = 2          '呼出
        tool = 3           'ツール
        print = 4         '印刷
    End Enum

    Public Enum e_context_menu
        cut = 1
        copy = 2
        paste = 3
        ins = 4
        del = 5
        row_clr = 6
        row_ins = 7
        row_del = 8
    End Enum

    ''' <summary>
    ''' Codes step by ten per kind, with extra forms at 31, 32, 41 and 61. Every name from shn2 on
    ''' repeats or fills one of those numbers, so this enum has 11 distinct values behind 22 names.
    ''' </summary>
    Public Enum e_save_kind
        gen = 10              '原案
        kon = 20              '献立
        shn1 = 30             '食品１
        shn3 = 32             '食品3(名称等)
        ryo = 40              '料理
        ryo2 = 41              '料理2（一覧表向け)
        mst = 50              'マスター
        all = 60              '一括
        pic = 61              '写真の保存
        all_bak = 70         'フルバックアップ
        ''' <summary>
        ''' shn2 is 31, between shn1 and shn3, although it is declared after all_bak.
        ''' </summary>
        shn2 = 31
        h_gensi_file = 10   'genと同じ
        h_kondate_file = 20 'konと同じ
        h_syokuhin_file = 30    'shn1と同じ
        h_syokuhin_file_all = 31    'shn2と同じ
        h_ryouri_file = 40  'ryoと同じ
        h_master_file = 50  'mstと同じ
        h_pic_file = 61     'picと同じ
        h_hosyu_file = 60   'allと同じ
        Kind_Kyodo = 30     'shn1と同じ(食品コード指定)
        Kind_All = 31       'shn2と同じ(全て)
        dkrecl_data = 60    'allと同じ(データ復元)
    End Enum

    Public Enum e_save_mode
        none = 0
        ins = 1
        upd = 2
        del = 3
    End Enum

    ''' <summary>
    ''' ryo_save_bat and ry_save_ry share 0. The remaining modes are 1 to 3.
    ''' </summary>
    Public Enum e_ryo_save_mode
        ryo_save_bat = 0
        ryo_save_ryo = 1
        ryo_save_kon = 2
        ryo_save_dk = 3
        ry_save_ry = 0      'ryo_save_batと同じ(一括保存)
    End Enum

    ''' <summary>
    ''' ryo_load_mrs and ryo_load_ms reuse 4 and 3. The values 8 and 9 are unused, and saihu to
    ''' moto_seisaku resume at 10 to 13.
    ''' </summary>
    Public Enum e_ryo_sel_mode
        sel = 0
        save = 1
        kanri = 2
        kanri_nmchg = 3
        kanri_move = 4
        dk_ryore = 5
        daigae = 6
        sel_continue = 7
        ryo_load_mrs = 4      'kanri_moveと同じ(料理番号順の空き番号入り一覧)
        ryo_load_ms = 3       'kanri_nmchgと同じ(料理番号順の空き番号入り一覧)
        saihu = 10
        select_gun = 11
        select_kanri = 12
        moto_seisaku = 13
    End Enum

    Public Enum e_tool_kind
        menu = 1
        tool = 2
    End Enum

    'ツールバーのイメージの位置
    Public Enum e_tool_menu_kind
        ''' <summary>
        ''' Nothing used as a constant enum value converts to 0, so tool_any is 0, and the names
        ''' after it without initializers count up from there.
        ''' </summary>
        tool_any = Nothing  '適当
        ''' <summary>
        ''' tool_new is therefore 1 and tool_exit 6. tool_sel and tool_read then take 7 and 8
        ''' explicitly, and tool_copy, declared before them, is 9.
        ''' </summary>
        tool_new             '新規
        tool_save           '保存
        tool_line_ins       '行挿入
        tool_line_del       '行削除
        tool_line_clr        '行クリア
        tool_exit            '閉じる
        tool_copy = 9    'コピー
        tool_sel = 7         '選択
        tool_read = 8        '呼出
        tool_delete = 10     '削除
        tool_hitori_cnv = 11        '幼稚園小学生変換
        tool_pfc_glp = 12        'PFCグラフ
        tool_shoks_glp = 13        '食塩相当量　グラフ
        tool_read2 = 14        '呼出
        tool_recycle = 15             'データリサイクル
        tool_kon_copy = 20            '複写
        tool_kon_tenkai = 21            '展開
        tool_ryo_conv = 22            '料理変換
        tool_shn_conv = 23            '食品変換
        tool_irekae = 24            '入れ替え
        tool_irekae_kaijo = 25            '入れ替え解除
        tool_tyo_disp = 26            '調整調整表示
        tool_tyo_kaijo = 27            '調整解除
        tool_time_disp = 28            '設定時間表示
        tool_undo = 29          '戻る
        tool_redo = 30          '1つ進む
        tool_ryo_daigae = 31           '料理代替
        tool_jyoshoku_copy = 32          '食種複写
        tool_tool = 33          'ツール
        tool_hannei = 34          '反映
        tool_back = 35          '戻る
        tool_save_title = 36          '保存タイトル
        tool_mst_title = 37          'マスター
        tool_henkan = 38          '変換
        tool_mst_shn = 39          'マスター食品
        tool_mst_ryo = 40          'マスター料理 
        tool_sum = 41          '集計
        tool_kaijo = 42          '解除
        tool_marume = 43          '丸め
        tool_shn_add = 44          '食品追加
        tool_shn_del = 45          '食品削除
        tool_print_title = 46          '印刷
        tool_ryo_del = 47              '料理削除
        tool_kon_detail = 48              '献立詳細表示
        tool_ryo_ssu = 49
        ''' <summary>
        ''' These three name existing members rather than numbers, so tool_save_over and update are
        ''' both 2 and form_end is 6. Changing tool_save or tool_exit moves them too.
        ''' </summary>
        tool_save_over = tool_save     'tool_save Or tool_save_overで使用
        update = tool_save  '登録
        form_end = tool_exit    '終了
        ''' <summary>
        ''' From toolRegist at 50 the values run one by one to toolRyourihenkanDelete at 92. The
        ''' values 16 to 19 remain unnamed.
        ''' </summary>
        toolRegist = 50
        toolLoadKikaku = 51
        toolLoadKondateA = 52
        toolLoadMePakageTemp = 53
        toolEnd = 54
        toolNew = 55
        toolClearRow = 56
        toolDeleteRow = 57
        toolInsertRow = 58
        toolUndo = 59
        toolRedo = 60
        toolCopy = 61
        toolDeleteLine = 62
        toolOnepersonConverter = 63
        toolPrinter = 64
        toolPFGraph = 65
        toolKousei1Grahp = 66
        toolSaiyouKondateCopyA = 67
        toolKondatetenkai = 68
        toolRyourihenkan = 69
        toolshokuhinhenkan = 70
        toolSWITCH = 71
        toolSwitchkaijo = 72
        toolOverlap = 73
        toolOverlapKaijo = 74
        toolToJikanNone = 75
        tooMePakageRepace = 76
        tooMePakageNomalCopy = 77
        toolTool = 78
        toolMePackageTempDataCopy = 79
        toolMePackageTempModoru = 80
        toolKondateSave = 81
        toolMst = 82
        toolRMst = 83
        toolSMst = 84
        toolRyorihenkan = 85
        toolSyukei = 86
        toolSyukeiCancel = 87
        toolHacchuMarume = 88
        toolDetailView = 89
        toolShokuhinDelete = 90
        toolShokuhinInsert = 91
        toolRyourihenkanDelete = 92
    End Enum


    Public Enum e_exists
        exists = 1
        no_exists = 2
    End Enum

    Public Enum e_date_type
        date_time = 1
        text = 2
    End Enum

    Public Enum e_list_mode
        none = 0
        base = 1
        gen_date = 2
    End Enum
    ''' <summary>
    ''' Two schemes share the numbers. none, Kari and sire_zou are 0, while edit, Hontouroku and
    ''' Hac_Hontouroku are 1, so a stored 1 is edit as well as Hontouroku. Hac_Sumi alone is 2, and
    ''' del, ins_hatyu and ins_kounyu at 3 to 5 have no alias.
    ''' </summary>
    Public Enum e_konshn_sts
        none = 0
        edit = 1
        del = 3
        ins_hatyu = 4
        ins_kounyu = 5
        Kari = 0            '仮登録(ステータス0)
        sire_zou = 0
        Hontouroku = 1      '本登録(ステータス1)
        Hac_Hontouroku = 1
        Hac_Sumi = 2        '発注済
    End Enum

    ''' <summary>
    ''' There are only four distinct values, 0 to 3. compose, shn_ryo and sgr equal shn at 2, and
    ''' koduke and ktu equal shn_koduke at 3.
    ''' </summary>
    Public Enum e_kon_row_kind
        blank = 0
        ryo = 1
        shn = 2
        shn_koduke = 3
        compose = 2         'shnと同じ
        shn_ryo = 2
        ''' <summary>
        ''' Because sgr is 2, a test kind &gt;= sgr picks out shn and shn_koduke rows (2 and 3) and
        ''' excludes blank (0) and ryo (1).
        ''' </summary>
        sgr = 2             'これ以上が食品行
        koduke = 3          'shn_kodukeと同じ
        ktu = 3
    End Enum

    Public Enum e_ken_ryokbn
        none = 0
        shu = 1
        fuku = 2
    End Enum

    ''' <summary>
    ''' alr and en_alr_kbn_alr share 1. cont, en_alr_kbn_kansen and repA share 2.
    ''' </summary>
    Public Enum e_alr_kbn
        none = 0
        alr = 1
        cont = 2
        en_alr_kbn_alr = 1  'alrと同じ
        en_alr_kbn_kansen = 2   'contと同じ(コンタミ)
        repA = 2            'contと同じ(△)
    End Enum

    ''' <summary>
    ''' kyuusyoku_kei has no initializer and so is 2. The rest are set explicitly in groups of ten:
    ''' 11 and 12, 20 to 24, and 31 to 33.
    ''' </summary>
    Public Enum e_kojin_syori_kbn
        nyusyo = 1
        kyuusyoku_kei
        taisyo = 11
        syokudome = 12
        kyuusyoku_spot = 20
        select1 = 21
        select2 = 22
        select3 = 23
        select4 = 24
        ''' <summary>
        ''' These three are declared in falling order, 33, 32, 31. The values, not the declaration
        ''' order, decide comparisons.
        ''' </summary>
        kinsyoku = 33
        gaihaku = 32
        kessyoku = 31
    End Enum

    ''' <summary>
    ''' Only nyusyo is set explicitly; taisyo, keizoku and spot follow as 2, 3 and 4.
    ''' </summary>
    Public Enum e_kojin_syori_kind
        nyusyo = 1
        taisyo              '退所（料理取消)
        keizoku             '状況変更
        spot                'スポット（原案追加・入所せず）
    End Enum

    Public Enum e_kojin_sintai_level
        low = 1
        mid = 2
        high = 3
    End Enum

    ''' <summary>
    ''' With no initializers, edit is 0 and tokki is 4.
    ''' </summary>
    Public Enum e_kojin_edit_kbn
        edit                         '編集
        base
        kyusyoku
        syusyoku
        tokki
    End Enum
    Public Enum e_spd_inf_act
        column_add = 1                  '列追加
        column_set = 2                  '列設定
        row_add = 3                     '行追加
        row_set = 4                     '行設定
        cell_set = 5                    'セル設定
    End Enum

    Public Enum e_gen_mode
        genan = 1
        cycle = 2
    End Enum

    ''' <summary>
    ''' This enum and e_spd_cell_typ below number the same kinds differently: btn is 5 here and 2
    ''' there, and num is 2 here and 3 there. A value cannot be passed from one to the other by
    ''' number.
    ''' </summary>
    Public Enum e_spd_cell_type
        text = 1
        num = 2
        cmb_box = 3
        chk_box = 4
        btn = 5
        date_time = 6
        image = 7
    End Enum

    '各セルタイプ
    Public Enum e_spd_cell_typ
        ''' <summary>
        ''' text is 1 in both cell-type enums, but nothing else lines up.
        ''' </summary>
        text = 1        'テキスト
        btn = 2         'ボタン
        num = 3         '数値
        chk = 4         'チェック
        cmb = 5         'コンボ
        mlt_cmb = 6     'マルチコンボ
        ''' <summary>
        ''' date_time and image have no initializer, so they follow mlt_cmb as 7 and 8. That is one
        ''' higher than in e_spd_cell_type, where they are 6 and 7.
        ''' </summary>
        date_time       'DateTime
        image           '画像
        chk_lst = 9
        cmb_lst = 10
    End Enum

    ''' <summary>
    ''' Values are 0, 1, 2, 4 and 5, so 3 is unused. EqualTo and NotEqualTo are declared first,
    ''' although they are the largest.
    ''' </summary>
    Public Enum e_spd_cmp_opr
        EqualTo = 4
        NotEqualTo = 5
        IsTrue = 0
        IsFalse = 1
        Between = 2
    End Enum

    ''' <summary>
    ''' Values are explicit and out of order, with gaps at 5 and 7 to 10, so declaration order does
    ''' not match value order.
    ''' </summary>
    Public Enum e_spd_line_kind
        None = 0
        DashDot = 4
        DashDotDot = 3
        Dotted = 2
        HairLine = 1
        ThinLine = 6
        MediumLine = 11
        ThickLine = 12
        DoubleLine = 13
    End Enum

    ''' <summary>
    ''' del, clr and ins share 1 to 3 with act_Drop, act_Clr and act_Add. copy, at 4, has no alias.
    ''' </summary>
    Public Enum e_spd_lst_act
        del = 1
        clr = 2
        ins = 3
        copy = 4
        act_Drop = 1        'delと同じ
        act_Clr = 2         'clrと同じ
        act_Add = 3         'insと同じ
    End Enum

    Public Enum e_spd_op_mode
        nomal = 1
        row_multi = 2
        row_single_row = 3
        row_single_cell = 4
        read_only = 5
        cell_single_select = 6
    End Enum

    Public Enum e_sts_lock
        no_lock = 0
        owner_lock = 1
        other_lock = 2
    End Enum

    ''' <summary>
    ''' Only three values exist: 0 for none, no_visible, invisible and not_visible; 1 for the bottom
    ''' names; and 2 for visible_right.
    ''' </summary>
    Public Enum e_visible_pos
        none = 0
        visible_btm = 1
        visible_right = 2
        no_visible = 0      'noneと同じ
        invisible = 0
        not_visible = 0
        visible_down = 1    'visible_btmと同じ
        visible_bottom = 1
    End Enum

    Public Enum e_focus_set
        fcs_none = 1
        fcs_first = 2
        fcs_next = 3
        fcs_form = 4        'フォーム
        fcs_list = 5        'リスト
    End Enum

    ''' <summary>
    ''' Each value equals the number in its name, so CInt(e_font_size.fontsize_12) gives 12
    ''' directly.
    ''' </summary>
    Public Enum e_font_size
        fontsize_8 = 8
        fontsize_10 = 10
        fontsize_12 = 12
        fontsize_14 = 14
    End Enum

    Public Enum e_atb
        txt = 1
        num = 2
        dec = 3
        tel = 4
    End Enum


    '発注画面
    Public Enum e_h_hachu_kind
        flag_on = 1
        flag_off = 0
    End Enum

    Public Enum e_hachu_kaijo_syori_kind
        all = 1
        msg_disp_only = 2
        data_set_only = 3
    End Enum

    ''' <summary>
    ''' yes is 0 and no is 1 here, the opposite of e_ryo_shokusuu_reuse, so a check such as value
    ''' &lt;&gt; 0 means no in this enum.
    ''' </summary>
    Public Enum e_hacchu_milk
        yes = 0
        no = 1
    End Enum
    ''' <summary>
    ''' ippan, hacchu_null and none are all 0. All at 8 and NO_SELECT at 9 leave 3 to 7 unnamed.
    ''' </summary>
    Public Enum e_hacchu_kbn
        ippan = 0
        ikkatu = 1
        nashi = 2
        hacchu_null = 0     '指定なし
        none = 0
        All = 8             '全て
        NO_SELECT = 9       '選択なし
    End Enum

    Public Enum e_hacchu_term
        month = 0
        half_month = 1
        week = 2        '週間　月間　半月
    End Enum

    '調理類
    Public Enum e_hasu_mode
        ''' <summary>
        ''' There are four distinct modes, 0 to 3, each with a second name declared below.
        ''' </summary>
        kiriage = 0
        syorinasi = 1
        kirisute = 2
        sisyagonyu = 3
        kiri_age = 0        'kiriageと同じ
        nashi = 1           'syorinasiと同じ
        suteru = 2          'kirisuteと同じ
        shoyu_ten_1 = 3     'sisyagonyuと同じ(四捨五入)
    End Enum

    ''' <summary>
    ''' a4 is 1, and a3 and b4 follow as 2 and 3, the same numbers as e_paper_size.size_A4 to
    ''' size_B4.
    ''' </summary>
    Public Enum e_youshi
        a4 = 1
        a3
        b4
    End Enum

    ''' <summary>
    ''' close has no initializer and so is 2. Every later name repeats 1 or 2, giving eight names
    ''' over two values.
    ''' </summary>
    Public Enum e_callback
        sel = 1
        close
        cb_return = 1       'selと同じ
        cb_cancel = 2       'closeと同じ
        cb_gyousya = 1      'selと同じ(業者・産地の選択)
        cb_koukai = 2       'closeと同じ
        cllbk_ReadData = 1  'selと同じ
        cllbk_Close = 2     'closeと同じ
    End Enum

    ''' <summary>
    ''' small is 1, and the four after it take 2 to 5.
    ''' </summary>
    Public Enum e_com_size
        small = 1
        small_midium
        midium
        midium_large
        large
    End Enum
    '各コントロールサイズ
    Public Enum e_btn_size
        ''' <summary>
        ''' Sizes run 0 to 43 without gaps, with nomal at 0 as the value of an unset variable.
        ''' </summary>
        nomal = 0
        w220h45 = 1
        w150h30 = 2
        w100h30 = 3
        w100h45 = 4
        w50h25 = 5
        w100h25 = 6
        w50h30 = 7
        w120h30 = 8
        w35h60 = 9
        w25h25 = 10
        w120h40 = 11
        w100h40 = 12
        w80h40 = 13
        w120h27 = 14
        w70h30 = 15
        w240h45 = 16
        w150h40 = 17
        w150h25 = 18
        w180h50 = 19
        w200h30 = 20
        w180h27 = 21
        w225h32 = 22
        w35h28 = 23
        w25h28 = 24
        w75h27 = 25
        w50h22 = 26
        w180h30 = 27
        w225h27 = 28
        w150h27 = 29
        w20h20 = 30
        w270h27 = 31
        nomal2 = 32
        nomal3 = 33
        nomal4 = 34
        nomal5 = 35
        nomal6 = 36
        nomal7 = 37
        nomal8 = 38
        wide = 39
        hohei = 40
        hohei2 = 41
        mainButton = 42
        w60h25 = 43
    End Enum

    ''' <summary>
    ''' top and bottom share this enum with the horizontal names and take 4 and 5, while e_alm_vcl
    ''' numbers top as 1, so the two enums cannot be swapped by value.
    ''' </summary>
    Public Enum e_align
        left = 1
        center = 2
        right = 3
        top = 4
        bottom = 5
    End Enum
    ''' <summary>
    ''' center and right count on from left as 2 and 3. none, at 0, is declared last.
    ''' </summary>
    Public Enum e_alm_hzn
        left = 1
        center
        right
        none = 0            '指定なし
    End Enum
    ''' <summary>
    ''' top is 1, center 2 and botom 3, and there is no 0 member.
    ''' </summary>
    Public Enum e_alm_vcl
        top = 1
        center
        botom
    End Enum

    ''' <summary>
    ''' The first seven names count 1 to 7, so yyyymm is 3, yyyy 4, g 5 and gmd 7.
    ''' </summary>
    Public Enum e_ymd_kind
        yyyymmdd = 1
        yymmdd
        yyyymm
        yyyy
        g
        gm              'y/mを入れる
        gmd             'y/m/dを入れる
        ''' <summary>
        ''' These refer to earlier members, so y and nendo equal yyyy at 4, ym and nendo_gesshi
        ''' equal yyyymm at 3, and nendo_gesshi_nichi equals yyyymmdd at 1. Only yymm is new, at 10.
        ''' </summary>
        y = yyyy               '年
        ym = yyyymm              '年月
        yymm = 10
        nendo_gesshi_nichi = yyyymmdd     '年度・月・日
        nendo_gesshi = yyyymm   '年度・月
        nendo = yyyy          '年度
    End Enum

    Public Enum e_week_kind
        holiday = 1
        weekday = 2
        saturday = 3
    End Enum

    ''' <summary>
    ''' Sunday is 1 and Saturday 7, the numbering of Visual Basic's Weekday function with its
    ''' default first day. System.DayOfWeek counts Sunday as 0, so a DayOfWeek needs one added to
    ''' match.
    ''' </summary>
    Public Enum e_week_kbn
        sun = 1
        mon = 2
        tue = 3
        wed = 4
        thr = 5
        fri = 6
        sat = 7
    End Enum

    Public Enum e_week_shokusyu_kind
        week = 1
        shokusyu = 2
    End Enum

    Public Enum e_week_fmt
        str1 = 1
        str2 = 2
        kakko = 3
        str3 = 4
    End Enum

    Public Enum e_shohin_no
        school_st = 875 '幼+小
        school_lt = 876 '幼 or 幼+小
        school_jr = 877 '小
        sisetsu = 826
        sisetsu_k = 827
    End Enum

    Public Enum e_shohin_kind
        school = 1
        sisetsu = 2
        jido = 3
    End Enum

    ''' <summary>
    ''' The kinds count 1 to 14, with no 0 member.
    ''' </summary>
    Public Enum e_sisetu_kbn
        hoikuen = 1
        youchien = 2
        syougaku = 3
        chuugaku = 4
        koukou = 5
        ippan = 6
        sonota = 7
        SionHou = 8
        _2SyoKou = 9
        Tanki = 10
        Tousyo = 11
        Kenkyuu = 12
        Kainin = 13
        HayasiKeiyaku = 14
    End Enum

    Public Enum e_sort
        asc = 0
        desc = 1
    End Enum

    ''' <summary>
    ''' year, month and day are 1 to 3, and y, ym and ymd repeat them.
    ''' </summary>
    Public Enum e_date_term
        year = 1
        month = 2
        day = 3
        y = 1               'yearと同じ
        ym = 2              'monthと同じ
        ymd = 3             'dayと同じ
    End Enum

    ''' <summary>
    ''' last_m and last_year repeat pre_m at 1 and pre_y at 2. today, at 4, is the only value past
    ''' next_m.
    ''' </summary>
    Public Enum e_init_date
        this_m = 0    '今月
        pre_m = 1     '前月
        pre_y = 2     '前年度
        next_m = 3    '来月
        today = 4
        last_m = 1          'pre_mと同じ
        last_year = 2       'pre_yと同じ
    End Enum

    Public Enum e_date_range
        none = 0
        year = 1
        month = 2
        week = 3
        days = 4
    End Enum

    ''' <summary>
    ''' Only six_shn is set at the start, and the nine after it take 2 to 10. The explicit values
    ''' from ageing_kbn at 11 continue the same count, so each number from 1 to 20 is used exactly
    ''' once.
    ''' </summary>
    Public Enum e_item_data_kbn
        six_shn = 1
        tounyou
        jinzou
        hattyu_marume1
        hattyu_marume2
        hatyu_kbn
        kazei_kbn
        nhn_day_sitei
        nhn_time_kbn
        ryo_shokusuu_copy
        ageing_kbn = 11
        hejun_ptn = 12
        betubetu_hyou = 13
        bussi_kbn = 14
        sire_zeikbn = 15
        syousuu_coe_kbn = 16
        hasu_syori = 17
        sire_day = 18
        emergency_day = 19
        kakou_reuse_h = 20
    End Enum

    ''' <summary>
    ''' ryouri and ryori are one value, 1.
    ''' </summary>
    Public Enum e_kijun_shokusuu
        shokusyu = 0
        ryouri = 1
        ryori = 1           'ryouriと同じ
    End Enum

    Public Enum e_time_sel
        all = 0
        sisetu = 1
        sel = 2
    End Enum

    ''' <summary>
    ''' yes is 0 and no 1, as in e_hacchu_milk. The other four take 2 to 5.
    ''' </summary>
    Public Enum e_zanshoku
        yes = 0
        no = 1
        eZanSyoku_Nothing = 2   '指定なし
        koumoku = 3
        Zanshoku = 4
        don_zan = 5
    End Enum

    Public Enum e_nhn_hani_set
        none = 0    '期間設定なし
        bft = 1     '朝食のみ
        bft_to_lnc = 2  '朝食昼食
        all_time = 3    '3食
    End Enum

    Public Enum e_shn_newButton_kind
        show_on = 1
        show_off
    End Enum

    Public Enum e_shn_ksi_kijunti_set
        sisetu = 0
        shokusyu = 1
    End Enum

    Public Enum e_shnkousei_grp
        shobunrui = 0
        kiso6 = 1
        shuhoubun = 2
        shnksi = 3
        shiharaibun = 4
        etc = 5
    End Enum

    ''' <summary>
    ''' print is 1; preview, excel_out and csv_out follow as 2, 3 and 4.
    ''' </summary>
    Public Enum e_print_kind
        print = 1
        preview
        excel_out
        csv_out
    End Enum

    Public Enum e_preview_type
        normal = 0
        excel
    End Enum

    ''' <summary>
    ''' These numbers are keyed by paper name, not by e_youshi value: a4 is 68 here but 1 in
    ''' e_youshi, so converting one into the other by number does not work.
    ''' </summary>
    Public Enum e_print_scall
        a3 = 100
        a4 = 68
        b4 = 84
    End Enum

    Public Enum e_gmn_prt_kbn
        gmn = 1    '画面
        prt = 2     '帳票
    End Enum

    ''' <summary>
    ''' gmn at 100 and prt at 500 match the first screen code, e_gmn_prt_no.g_eiyoka_main, and the
    ''' first print code, e_gmn_prt_no.p_eiyoka.
    ''' </summary>
    Public Enum e_gmn_prt_kind
        gmn = 100
        prt = 500
    End Enum

    Public Enum e_gmn_prm_thoribi
        thoribi_set = 0                 '下ごしらえ日
        thori_time_kbn = 1              '下ごしらえ日の時間区分
        konday = 2
        timekbn = 3
        ht_time_to_name = 4
        thoribi_data_view = 5           '処理日取得データ可視
        holiday_data_view = 6           '休日データ可視
    End Enum

    ''' <summary>
    ''' landscape is 0 and Portrait 2, with normal between them at 1, so an unset variable reads as
    ''' landscape.
    ''' </summary>
    Public Enum e_print_Orientation
        landscape = 0   '横
        normal = 1      '標準 
        Portrait = 2    '縦
    End Enum

    Public Enum e_tannin_cnv
        shokuin = 0
        gakunenn
    End Enum

    Public Enum e_fukugou_kbn
        sonota = 0
        pan = 1
        men = 2
    End Enum

    ''' <summary>
    ''' Master tables count 0 to 72 with no gap, and the transaction tables start again at 100.
    ''' </summary>
    Public Enum e_tblId
        ver = 0 'バージョン
        m_system = 1           'システム
        m_ary_km = 2
        m_ary_shn = 3
        m_user = 4
        m_eiyoka = 5           '栄養素マスター
        m_eiyoka_setumei = 6           '栄養素マスター
        m_ouin = 7             '押印
        m_gmn_print = 8         '画面設定マスター
        m_gakunen_cls = 9       '学年クラス
        m_kanzan_ritu = 10           '換算率マスター
        m_kijunti = 11          '基準値
        m_holiday = 12         '休校日
        m_gyo = 13           '業者
        m_kensyu_kmk = 14       '検食項目 
        m_kensyoku_kmk = 15        '検食項目
        m_kongen_no = 16         'キーNO
        m_koneda = 17
        m_koduke_set = 18
        m_koduke_tani = 19         '下ごしらえ単位
        m_zairyo = 20           '材料  
        m_santi = 21           '産地  
        m_siharai = 22           '支払分類
        m_sisetu = 23
        m_sistu_kbn = 24
        m_sietu_syu = 25
        m_time_kbn = 26            '時間
        m_shuho = 27           '調理法
        m_outeiyoka_set = 28        '栄養価設定出力
        m_out_komoku = 29
        m_shokusyu = 30        '職種
        m_ssu_setkbn = 31
        m_shn = 32
        m_shn_gun = 33
        m_skn_ksi = 34
        m_shn_sei = 35
        m_cut = 36
        m_tki = 37
        m_netu_smu = 38
        m_htu_sum = 39
        m_shn_fukugo = 40
        m_ryo = 41
        m_ryokbn = 42
        m_ryo_mei = 43
        m_eiyo_syoyouryo = 44
        m_kjn_shori_kbn = 45
        m_kjn_info = 46
        m_kjn_sokutei = 47
        m_sisetu_time = 48      '施設時間
        m_sisetu_nyusho = 49    '施設別入所者設定
        m_sippei = 50
        m_sessyu_base = 51
        m_sessyu_base_kbn = 52
        m_sessyu_shoyou = 53                 '摂取量基準量
        m_sessyu_nenrei = 54                 '摂取量基準量
        m_shn_gyo_wariate = 55
        m_shn_ksi_grp = 56
        m_shn_ksi_avg_base = 57
        m_shn_ksi_avg_make = 58
        m_shn_ksi_wariate = 59
        m_shn_ksi_base = 60
        m_cho_keijo = 61
        m_tou = 62
        m_tokki = 63
        m_nyusho_kbn = 64
        m_hachu_grp_set = 65    '発注グループ設定
        m_ryo_dai = 66          '料理台帳
        m_server_info = 67         'サーバー情報
        m_gmn_set = 68              '画面設定
        m_seibun_ver = 69
        m_sisetu_chouri_ssu = 70   '施設_調理食数
        m_outthorikti_set = 71
        m_sisetu_thoribi = 72       '施設_下ごしらえ日
        'Amt_tbl
        t_sts_kanri = 100       'lock
        t_kon_memo = 101        '献立日付メモ     
        t_konbase = 102
        t_konbase_memo = 103
        t_konbase_shn = 104
        t_konbase_ryo = 105
        t_konjsk = 106          '実施
        t_konjsk_shn = 107
        t_konjsk_ryo = 108
        t_konyti = 109          '計画　献立
        t_konyti_shn = 110
        t_konyti_ryo = 111
        t_ssu_base = 112
        t_ssu_jsk = 113
        t_ssu_yti = 114
        t_kon_calen = 116
        t_kjn_rireki = 117
        t_zaiko = 118
        t_konbase_link = 119
        ''' <summary>
        ''' m_version repeats ver at 0, so both name the first table.
        ''' </summary>
        m_version = 0       'verと同じ
    End Enum

    Public Enum e_textalign
        left = 1
        center
        right
    End Enum

    Public Enum e_kozuke_kind
        none = 0
        kozuke_0 = 1
        kozuke = 2
    End Enum

    ''' <summary>
    ''' chourikeitai_dai and chourikeitai_sho are both 15, so one value stands for both limits and
    ''' ToString on 15 may give either name.
    ''' </summary>
    Public Enum e_max
        gen_kbn_cnt = 8
        chourikeitai_dai = 15
        chourikeitai_sho = 15
    End Enum

    ''' <summary>
    ''' These numbers differ from the Visual Basic MsgBoxResult values, where Yes is 6, No is 7 and
    ''' OK is 1, so a dialog result has to be mapped rather than cast into this enum.
    ''' </summary>
    Public Enum e_msgprs
        yes = 0
        no = 1
        cancel = 2
        ok = 3
        re = 4
    End Enum
    ''' <summary>
    ''' Message numbers count 0 to 59 without gaps, with any at 0.
    ''' </summary>
    Public Enum e_msg_no
        any = 0
        q_edit_change = 1
        q_del = 2
        i_edit_change = 3
        i_serch_noinp = 4
        i_no_del = 5
        q_save = 6    '保存しますか？
        q_ovr_save = 7
        w_no_save = 8
        i_dup_data = 9   '既に登録されています
        i_no_data = 10
        w_no_set = 11   '未入力項目
        q_sel_del = 12
        w_ng_range = 13   '範囲外です
        q_selrow_clr = 14
        q_selrow_del = 15
        e_print = 16
        q_selrow_merge = 17
        q_hac_release = 18   '取下げますか？
        i_hac_not_shn = 19   '食品がありません。
        i_hac_not_koumoku = 20     '食品が指定されていません。
        w_hac_ika_not_add = 21   '以下は追加しません
        q_hac_all_cls = 22      '全て中止しますか？
        q_hac_difference = 23   ' 一覧表と現在の内容が異なります
        i_serch_no_conditions = 24 '該当がありません
        w_max_over = 25
        e_err = 26
        q_save_exit = 27
        w_no_selected = 28
        q_file_save = 29
        q_file_overwrite = 30
        q_db_rcy = 31
        q_hac_marume = 32
        w_no_ryori = 33
        w_hac_nouhin = 34
        i_finish = 35
        i_shn_update = 36
        w_hac_shn_no_add = 37
        w_hac_not_nouhin = 38
        i_hac_btn_end = 39
        i_hac_sum_kakunin = 40
        i_hac_not_sum = 41
        q_hac_sum_run = 42
        q_edit_clear = 43
        w_access_kyohi = 44
        q_hac_difference2 = 45
        q_sel_paste = 46
        q_kon_copy = 47
        w_login_err = 48
        w_use_other_user = 49
        q_hac_edited_kaijo1 = 50
        q_hac_edited_kaijo2 = 51
        q_hac_edited_kaijo_back = 52
        q_conv = 53
        i_option_kinou = 54
        w_tanaorosi_commit = 55
        e_print_csv = 56  'csvを出力中です
        w_shoku_gasan = 57
        w_ver_err = 58
        i_temp = 59
    End Enum

    ''' <summary>
    ''' From and To are reserved words in Visual Basic, hence the brackets. They repeat date_from at
    ''' 1 and date_to at 2.
    ''' </summary>
    Public Enum e_from_to
        date_from = 1
        date_to = 2
        [From] = 1          'date_fromと同じ
        [To] = 2            'date_toと同じ
    End Enum


    ''' <summary>
    ''' Values run 0 to 6 in order, with sonota as the default.
    ''' </summary>
    Public Enum e_ageing_kbn
        sonota = 0          'その他
        akarui = 1
        akai_niku = 2
        akai_nyuu = 3
        kiiro_aburasyokuryou = 4
        midoriiro_tyoyousai = 5
        midoriiro_hidoki = 6
    End Enum

    ''' <summary>
    ''' Values are explicit and sparse, and lsMedium is negative at -4138, so a range test that
    ''' assumes positive values excludes it.
    ''' </summary>
    Public Enum e_BorderStyle
        Continuous = 1      '実線
        DotDash = 4         '一点鎖線
        DoubleTop = 9       '二重線
        lsMedium = -4138
    End Enum

    ''' <summary>
    ''' Each of the short enums from here on declares only one or a few members. Any other number
    ''' cast into them has no name, and ToString gives its digits.
    ''' </summary>
    Public Enum e_clr
        none = 0            '色指定なし
    End Enum

    Public Enum e_defaltpath
        dsp = 1             'デスクトップ
    End Enum

    Public Enum e_default_kahi_kbn
        kahi = 1            '可否
    End Enum

    ''' <summary>
    ''' The member names are Japanese identifiers, which Visual Basic accepts as they stand.
    ''' </summary>
    Public Enum e_disp_shubetu
        食品 = 1
        食品構成 = 2
    End Enum

    Public Enum e_eiyo
        栄養価1 = 1
    End Enum

    Public Enum e_hac_toroku_kbn
        pickup = 1
    End Enum

    Public Enum e_hac_tourok_kbn
        Hat = 1             '発注
    End Enum

    Public Enum e_hacchuu_kbn
        Oufuku = 1          '往復
    End Enum

    Public Enum e_hattyu_kbn
        SisetuOutSource = 1 '施設外部委託
    End Enum

    Public Enum e_hejun_ptn
        nasi = 0
        hyou1 = 1
        hyou2 = 2
        hyou3 = 3
        hyou4 = 4
        hyou5 = 5
        hyou6 = 6
        fuhyou1 = 7
        fuhyou2 = 8
        fuhyou3 = 9
        besshu_hyou1 = 10
        besshu_hyou2 = 11
        besshu_hyou3 = 12
        besshu_hyou4 = 13
        besshu_hyou5 = 14
        tokusyu = 15
    End Enum

    Public Enum e_jdge_kbn
        jdge_sel_rec = 1    '選択行
    End Enum

    Public Enum e_jenre_cd
        ryouri = 1          '料理
    End Enum

    Public Enum e_jikan_kbn
        asa = 1             '朝
        oyatu = 2           'おやつ
        hiru = 3            '昼
        saji = 4
        yakan = 5           '夕
    End Enum

    Public Enum e_kojin_mst_status
        seisiti = 1
        kyoyou = 2
    End Enum

    ''' <summary>
    ''' Values 1 to 7 match e_time_kbn brkfast to other by number, so Dinner is 5 in both.
    ''' e_kon_time_code has no member for 8, where e_time_kbn has NextDay_Lunch.
    ''' </summary>
    Public Enum e_kon_time_code
        Brkfast = 1    '朝食
        Oyatsu10 = 2    '10時おやつ
        Lunch = 3    '昼食
        Oyatsu3 = 4    '3時おやつ
        Dinner = 5    '夕食
        Keishoku = 6    '軽食
        Other = 7    'その他
    End Enum

    Public Enum e_konyotei_status
        updated = 1
        branch = 2
        delete = 3
        objectStts = 4
        konyuryo_sansyutu = 5
    End Enum

    Public Enum e_lineColor
        noLines = 0         '線なし
        WaffleLines = 1
    End Enum

    Public Enum e_now_ver_kind
        db = 1              'データベース
    End Enum

    Public Enum e_Oisn_Status
        Touroku = 0         '登録(ステータス0)
        Henkou = 1          '変更(ステータス1)
    End Enum

    ''' <summary>
    ''' size_A4 to size_B4 are 1 to 3, in the same order as e_youshi a4, a3 and b4.
    ''' </summary>
    Public Enum e_paper_size
        size_A4 = 1         'e_youshiと同じ値
        size_A3 = 2
        size_B4 = 3
    End Enum

    Public Enum e_RtnCode
        SELECT_TRUE = 1
    End Enum

    Public Enum e_ryo_shokusyu_copy_sel_kind
        All = 0
        Ryouri = 1
        shokusyu = 2
    End Enum

    Public Enum e_Sakusei_kbn
        wait = 0            'ステータス0
        decision = 1        'ステータス1
    End Enum

    ''' <summary>
    ''' The values 1 and 3 are the same as e_syori_syubetu.kihon and syokuji, so the two enums agree
    ''' by number, and 2 has no name in either.
    ''' </summary>
    Public Enum e_shori_syubetM
        合計_単位_給与量_栄養価 = 1   '処理種別 入所
        期間_単位_給与量_栄養価 = 3   '処理種別 状況変更
    End Enum

    ''' <summary>
    ''' taisyo_hen starts at 2 and sp_hen ends at 4, so there is no 0 or 1.
    ''' </summary>
    Public Enum e_shorihenkou_kbn
        taisyo_hen = 2      '処理種別 退所
        teishi = 3          '処理種別 状況変更
        sp_hen = 4          '処理種別 スポット
    End Enum

    ''' <summary>
    ''' e_status, e_status_kind, e_Sakusei_kbn and e_Oisn_Status all use only 0 and 1, so the same 0
    ''' or 1 matches a name in each of them.
    ''' </summary>
    Public Enum e_status
        ST_KARI = 0         '仮(ステータス0)
        ST_TYOUSEIZUMI = 1 '調整済(ステータス1)
    End Enum

    Public Enum e_status_kind
        k_status_yotei = 0  'ステータス0
        k_status_jisseki = 1    'ステータス1
    End Enum

    Public Enum e_syori_syubetu
        kihon = 1           '処理種別 入所
        syokuji = 3         '処理種別 状況変更
    End Enum

    Public Enum e_tblNo
        no0 = 0
    End Enum

    Public Enum e_tyoribi_settei
        sisetu = 99         '施設設定(e_thoribi_set.sisetu_defと同じ)
    End Enum

    Public Enum e_xl_border
        xlThin = 2
    End Enum

    Public Enum e_xl_color
        white = 2
    End Enum

    Public Enum e_youbi_kbn
        all = 0             '全曜日
    End Enum

    Public Enum excel_color
        Black = 1
    End Enum

#End Region


End Class
