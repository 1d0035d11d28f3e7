-- Sample data of the stand-in database (company 1). Reservation dates are set relative to the day it is loaded.
INSERT INTO kaisya VALUES (1, 'サンプル商事株式会社', 0, '価格は税抜額', 2, 2, 0, 1);
INSERT INTO tenpo VALUES (1, 101, '本店'), (1, 102, '駅前店'), (1, 103, '郊外店');
INSERT INTO tanto VALUES (1, 1, '山田 太郎', 0, 1), (1, 2, '佐藤 花子', 1234, 9);
INSERT INTO taxmf VALUES (1, 1, 20191001, 8, 10), (1, 2, 20191001, 8, 8);
INSERT INTO bumon VALUES (1, 10, '食品', 0, 2), (1, 20, '衣料', 0, 1), (1, 30, '雑貨', 1, 1), (1, 40, '商品券', 2, 1);
INSERT INTO maker VALUES (1, 1, '東西食品'), (1, 2, '南北衣料');
INSERT INTO sname VALUES (1, 8, 1, 'レッド'), (1, 8, 2, 'ブルー'), (1, 6, 1, 'S'), (1, 6, 2, 'M'), (1, 6, 3, 'L');
INSERT INTO syohn (kaisya, tenpo, cd, nm, hinban, bumon, maker, colono, sizeno, class, uritax, teika, dkin, dkins, ukin, ukins, deldate)
SELECT 1, t.cd, p.* FROM (VALUES
    (4900000000016, 'お茶 500ml',      'TEA-500', 10, 1, 0, 0, 1, 0, 150,  80,   86,   128,  138,  0),
    (4900000000023, 'Tシャツ 赤 M',    'TS-01',   20, 2, 1, 2, 2, 0, 2000, 900,  990,  1800, 1980, 0),
    (4900000000030, 'Tシャツ 青 L',    'TS-01',   20, 2, 2, 3, 2, 0, 2000, 900,  990,  1800, 1980, 0),
    (4900000000047, 'タオル',          'TW-10',   30, 0, 0, 0, 3, 9, 500,  200,  220,  450,  495,  0),
    (4900000000054, '商品券 1000円',   'GC-1000', 40, 0, 0, 0, 0, 2, 1000, 1000, 1000, 1000, 1000, 0),
    (4900000000061, '廃番 ハンカチ',   'HK-01',   20, 2, 0, 0, 2, 0, 800,  300,  330,  700,  770,  20260101),
    (4900000000078, '部門なし 雑貨',   'XX-01',   99, 0, 0, 0, 0, 9, 300,  100,  110,  250,  275,  0),
    (4900000000085, 'ソックス',        'SK-01',   20, 2, 0, 1, 2, 0, 600,  250,  275,  540,  594,  0)
) AS p(cd, nm, hinban, bumon, maker, colono, sizeno, class, uritax, teika, dkin, dkins, ukin, ukins, deldate), tenpo t;

-- store 101: no. 1 in the future, no. 2 in the past, no. 3 today and already executed
INSERT INTO bainm (kaisya, tenpo, cd, nm, strdate, tanto, tnmtno, pgmid) VALUES
    (1, 101, 1, '年末セール', to_char(current_date + 10, 'YYYYMMDD')::int, 1, 5, 'MT0573'),
    (1, 101, 2, '秋の特売',   to_char(current_date - 30, 'YYYYMMDD')::int, 1, 5, 'MT0573'),
    (1, 101, 3, '本日の売変', to_char(current_date, 'YYYYMMDD')::int, 1, 5, 'MT0573');
INSERT INTO baihn (kaisya, tenpo, cd, gyo, jan, strdate, dkin, dkins, ukin, ukins, class, chkdelete,
                   befor_dkin, befor_dkins, befor_ukin, befor_ukins, befor_teika, tnmtno, pgmid)
SELECT 1, 101, d.cd, d.gyo, d.jan, n.strdate, d.dkin, d.dkins, d.ukin, d.ukins, d.class, 0, s.dkin, s.dkins, s.ukin, s.ukins, s.teika, 5, 'MT0573'
FROM (VALUES (1, 1, 4900000000016,  80,  86, 120, 129, 1),
             (1, 2, 4900000000023, 900, 990, 1500, 1650, 2),
             (2, 1, 4900000000016,  80,  86, 118, 127, 1),
             (3, 1, 4900000000047, 200, 220, 400, 440, 3)) AS d(cd, gyo, jan, dkin, dkins, ukin, ukins, class)
JOIN bainm n ON n.kaisya = 1 AND n.tenpo = 101 AND n.cd = d.cd
JOIN syohn s ON s.kaisya = 1 AND s.tenpo = 101 AND s.cd = d.jan;
INSERT INTO baihn_hist SELECT * FROM baihn WHERE kaisya = 1 AND tenpo = 101 AND cd = 3;
