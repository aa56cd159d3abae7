-- H1201MT 見本データ (schema.sql の後に流す。何度流してもよい)
-- 会社1のシステムマスタ、担当者2名、郵便番号数件

DELETE FROM systm WHERE kaisya = 1;
INSERT INTO systm (kaisya, nm, zipcd, addr1, addr2, tel, fax, gengonm, hosei, sime, hajime,
    haban, snban, tgban, idban, ukban, seiky, tnban, mcban,
    price1, price2, price3, price4, price5, price6, price7, price8,
    s_time, janaldir, sirlock, urilock, hasu, hadengyo, tokgendo,
    sidengyo, iddengyo, urdengyo, tadengyo, multi_tax, houjinno, tnmtno, pgmid, tanto, upddate)
VALUES (1, '株式会社サンプル商店', '123-4567', '東京都千代田区', '丸の内1-1-1', '03-1234-5678', '03-1234-5679',
    '令和', 18, 20, 4,
    1, 1, 1, 1, 1, 1, 1, 1,
    100, 98, 95, 90, 85, 80, 75, 70,
    2300, 'C:\JANAL', 20240331, 20240331, 0, 10, 50,
    10, 10, 10, 10, 1, 1234567890123, 1, 'H1201MT', 1, now());

DELETE FROM tanto WHERE kaisya = 1 AND cd IN (1, 2);
INSERT INTO tanto (kaisya, cd, nm, level, password) VALUES
    (1, 1, '山田 太郎', 1, 0),
    (1, 2, '佐藤 花子', 5, 1234);

DELETE FROM zipmf WHERE cd IN (1234567, 1000001, 1000005, 5300001, 9999999);
INSERT INTO zipmf (cd, nm1, nm2) VALUES
    (1234567, '東京都千代田区', '丸の内'),
    (1000001, '東京都千代田区', '千代田'),
    (1000005, '東京都千代田区', '丸の内'),
    (5300001, '大阪府大阪市北区', '梅田'),
    (9999999, 'テスト県テスト市', '見本町');
