-- テスト用の顧客（CRMIA、PETAT のどちらの M_10_顧客 にも入ります）
-- 顧客CD, 氏名, カナ, 生年月日, TEL, 携帯, 削除済FLG, 有効FLG
INSERT INTO M_10_顧客 VALUES (1, '山田太郎', 'ﾔﾏﾀﾞﾀﾛｳ', 19800115, '03-1111-2222', '090-1111-2222', 0, 0);
INSERT INTO M_10_顧客 VALUES (2, '浜田花子', 'ﾊﾏﾀﾞﾊﾅｺ', 0, NULL, NULL, 0, NULL);
INSERT INTO M_10_顧客 VALUES (3, '馬場一郎', 'ﾊﾞﾊﾞｲﾁﾛｳ', NULL, NULL, NULL, NULL, 0);
INSERT INTO M_10_顧客 VALUES (4, '朴次郎', 'ﾊﾟｸｼﾞﾛｳ', 19991399, NULL, NULL, 0, 0);
INSERT INTO M_10_顧客 VALUES (5, '伊藤無効', 'ｲﾄｳﾑｺｳ', NULL, NULL, NULL, 0, 1);
INSERT INTO M_10_顧客 VALUES (6, '佐藤削除', 'ｻﾄｳｻｸｼﾞｮ', NULL, NULL, NULL, 1, 0);
INSERT INTO M_10_顧客 VALUES (7, '阿部', 'ｱﾍﾞ', NULL, NULL, NULL, 0, 0);
INSERT INTO M_10_顧客 VALUES (8, '平田', 'ﾋﾗﾀ', NULL, NULL, NULL, 0, 0);
