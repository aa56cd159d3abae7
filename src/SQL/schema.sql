-- H1201MT データベース定義 (PostgreSQL 15)
-- systm: システムマスタ(会社ごとに1行) / tanto: 担当者マスタ / zipmf: 郵便番号マスタ
-- 何度流してもよい(CREATE TABLE IF NOT EXISTS)

CREATE TABLE IF NOT EXISTS systm (
    kaisya    int PRIMARY KEY,      -- 会社
    nm        varchar,              -- 会社名
    zipcd     varchar,              -- 郵便番号(999-9999)
    addr1     varchar,              -- 住所1
    addr2     varchar,              -- 住所2
    tel       varchar,              -- 電話番号
    fax       varchar,              -- FAX
    gengonm   varchar,              -- 元号名
    hosei     int,                  -- 暦差
    sime      int,                  -- 締日(99:月末)
    hajime    int,                  -- 期首月
    haban     int,                  -- 発注連番
    snban     int,                  -- 仕入連番
    tgban     int,                  -- タグ連番
    idban     int,                  -- 移動連番
    ukban     int,                  -- 売上連番
    seiky     int,                  -- 請求連番
    tnban     int,                  -- 棚卸連番
    mcban     int,                  -- ロス破棄連番
    price1    numeric(9,0),         -- 価格設定1
    price2    numeric(9,0),         -- 価格設定2
    price3    numeric(9,0),         -- 価格設定3
    price4    numeric(9,0),         -- 価格設定4
    price5    numeric(9,0),         -- 価格設定5
    price6    numeric(9,0),         -- 価格設定6
    price7    numeric(9,0),         -- 価格設定7
    price8    numeric(9,0),         -- 価格設定8
    s_time    int,                  -- 自動更新開始時間(hhmm)
    janaldir  varchar,              -- ジャーナル場所
    sirlock   int,                  -- 入力禁止日 仕入(yyyymmdd)
    urilock   int,                  -- 入力禁止日 売上(yyyymmdd)
    hasu      int,                  -- 総額表示端数処理(0:切捨 1:四捨五入 2:切上)
    hadengyo  int,                  -- 発注伝票行数
    tokgendo  int,                  -- 特売売価限度
    sidengyo  int,                  -- 仕入伝票行数
    iddengyo  int,                  -- 移動伝票行数
    urdengyo  int,                  -- 売上伝票行数
    tadengyo  int,                  -- 棚卸伝票行数
    multi_tax int,                  -- 複数税率対応(0/1)
    houjinno  bigint,               -- 法人番号(13桁)
    tnmtno    int,                  -- 更新端末
    pgmid     varchar,              -- 更新プログラムID
    tanto     bigint,               -- 更新担当者
    upddate   timestamp             -- 更新日時
);

CREATE TABLE IF NOT EXISTS tanto (
    kaisya    int,                  -- 会社
    cd        bigint,               -- 担当者コード
    nm        varchar,              -- 担当者名
    level     int,                  -- 担当者レベル
    password  int,                  -- パスワード(0:なし)
    PRIMARY KEY (kaisya, cd)
);

CREATE TABLE IF NOT EXISTS zipmf (
    cd        int PRIMARY KEY,      -- 郵便番号(1234567)
    nm1       varchar,              -- 住所1
    nm2       varchar               -- 住所2
);
