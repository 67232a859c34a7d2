-- SK5999 sample data for running and testing (company 1, base date 2026-12-15).
INSERT INTO systm VALUES (1, 4, 20);
INSERT INTO tenpo VALUES (1,1,'本店',1),(1,2,'駅前店',1),(1,3,'北町店',2),(1,4,'南町店',2);
INSERT INTO bumon VALUES (1,10,'トップス'),(1,20,'ボトムス'),(1,30,'小物');
INSERT INTO maker VALUES (1,101,'山田衣料'),(1,102,'東洋ニット'),(1,103,'北星レザー');
INSERT INTO siire VALUES (1,201,'中央商事'),(1,202,'西日本繊維'),(1,203,'丸正物産');
INSERT INTO tanto VALUES (1,1,'管理者'),(1,42,'佐藤 花子');
INSERT INTO sname VALUES (1,1303,1,'春'),(1,1303,2,'夏'),(1,1303,3,'秋'),(1,1303,4,'冬'),
(1,1301,1,'白'),(1,1301,2,'黒'),(1,1301,3,'紺'),(1,1302,1,'S'),(1,1302,2,'M'),(1,1302,3,'L');
-- 12 products in every store; the last 2 digits of jan number them (p).
INSERT INTO syohn SELECT 1, t, j, b, m, h, n, k, u, ba, ge, sd FROM generate_series(1,4) t, (VALUES
('4901234500001',10,101,'A-1001','ウールセーター',4,1,5900,2950,20260305),
('4901234500002',10,102,'A-1002','カシミヤマフラー',4,2,4800,2160,20260412),
('4901234500003',10,103,'A-1003','ダウンジャケット',3,3,19800,9900,20260520),
('4901234500004',10,101,'A-1004','フリースベスト',3,1,3900,1560,20260618),
('4901234500005',20,102,'A-2001','デニムパンツ',1,4,6900,3450,20260110),
('4901234500006',20,103,'A-2002','チノパンツ',1,4,5500,2475,20260215),
('4901234500007',20,101,'A-2003','コーデュロイスカート',3,5,4900,2205,20260722),
('4901234500008',20,102,'A-2004','リネンシャツ',2,6,3900,1755,20260801),
('4901234500009',30,103,'A-3001','レザーベルト',1,7,2900,1160,20260908),
('4901234500010',30,101,'A-3002','ニット帽',4,8,1900,760,20261005),
('4901234500011',30,102,'A-3003','手袋',4,8,2500,1000,20261103),
('4901234500012',30,103,'A-3004','キャンバストート',2,9,3500,1400,20261120)
) v(j, b, m, h, n, k, u, ba, ge, sd);
-- stock on hand (kind 7); store 2 has none of A-3004
INSERT INTO zaitz SELECT 1, tenpo, jan, 7, q, q * baika FROM syohn,
LATERAL (SELECT CASE WHEN tenpo = 2 AND hinban = 'A-3004' THEN 0 ELSE (right(jan,2)::int * 7 + tenpo * 3) % 20 + 5 END q) x;
INSERT INTO zaitz VALUES (1,1,'4901234500001',8,2,11800),(1,1,'4901234500005',9,1,6900),
(1,2,'4901234500003',10,1,19800),(1,1,'4901234500003',11,3,59400),(1,1,'4901234500003',12,1,19800),
(1,3,'4901234500010',8,4,7600);
-- purchases: one in November for every store x product, a second in December for even p; one return
INSERT INTO sitzm SELECT 1, tenpo, jan, 20261100 + p, q, q * gedai FROM syohn,
LATERAL (SELECT right(jan,2)::int p, (right(jan,2)::int + tenpo) % 5 * 2 + 10 q) x;
INSERT INTO sitzm SELECT 1, tenpo, jan, 20261200 + p, 6, 6 * gedai FROM syohn,
LATERAL (SELECT right(jan,2)::int p) x WHERE p % 2 = 0;
INSERT INTO sitzm VALUES (1,1,'4901234500003',20261210,-2,-19800);
INSERT INTO idotz VALUES (1,1,'4901234500001',20261201,-2),(1,2,'4901234500001',20261201,2),
(1,3,'4901234500007',20261208,-1),(1,4,'4901234500007',20261208,1);
-- sales 20261111 (i = 0) .. 20261215 (i = 34): each category sells on every 4th day per store, and
-- stores 1 and 2 sell every product on 20261215. Quantity = weight x (1..3); the weight is 1..4 by
-- position in the category, reversed from 20261214 on; every 11th row is sold at 10% off.
INSERT INTO urtzm SELECT 1, tenpo, jan, d, k, k * gedai, k * baika,
CASE WHEN (i + p + tenpo) % 11 = 0 THEN round(k * baika * 0.9) ELSE k * baika END
FROM syohn, generate_series(0, 34) i, LATERAL (SELECT right(jan,2)::int p) a,
LATERAL (SELECT to_char(date '2026-11-11' + i, 'YYYYMMDD')::int d,
 CASE WHEN i >= 33 THEN 4 - (p - 1) % 4 ELSE (p - 1) % 4 + 1 END * (1 + (i + tenpo) % 3) k) b
WHERE (i + bumon / 10 * 2 + tenpo) % 4 = 0 OR (i = 34 AND tenpo <= 2);
