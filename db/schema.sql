-- MT0887 買掛管理表: tables and message rows (PostgreSQL in place of the Oracle server).

-- システムマスタ: 期首月 (hajime) と 締日 (sime, 99 = 月末)
CREATE TABLE IF NOT EXISTS systm (
    kaisya      integer NOT NULL PRIMARY KEY,
    hajime      integer NOT NULL,
    sime        integer NOT NULL
);

-- 店舗マスタ
CREATE TABLE IF NOT EXISTS tenpo (
    kaisya      integer NOT NULL,
    tenpo       integer NOT NULL,
    tenpo_name  varchar(40) NOT NULL DEFAULT '',
    PRIMARY KEY (kaisya, tenpo)
);

-- 仕入先マスタ: 帳合先コード (cyouai) と 締日 1-6 (0 = 未使用, 99 = 月末)
CREATE TABLE IF NOT EXISTS siire (
    kaisya      integer NOT NULL,
    siire       integer NOT NULL,
    siire_name  varchar(40) NOT NULL DEFAULT '',
    cyouai      integer NOT NULL,
    sime_date1  integer NOT NULL DEFAULT 0,
    sime_date2  integer NOT NULL DEFAULT 0,
    sime_date3  integer NOT NULL DEFAULT 0,
    sime_date4  integer NOT NULL DEFAULT 0,
    sime_date5  integer NOT NULL DEFAULT 0,
    sime_date6  integer NOT NULL DEFAULT 0,
    PRIMARY KEY (kaisya, siire)
);

-- 仕入伝票 日別合計: 掛仕入, 掛返品 (負), 消費税, 支払, 現金仕入, 現金返品 (負)
CREATE TABLE IF NOT EXISTS sitzt (
    kaisya         integer NOT NULL,
    tenpo          integer NOT NULL,
    siire          integer NOT NULL,
    hiduke         integer NOT NULL,
    kake_siire     numeric(13) NOT NULL DEFAULT 0,
    kake_henpin    numeric(13) NOT NULL DEFAULT 0,
    tax            numeric(13) NOT NULL DEFAULT 0,
    harai          numeric(13) NOT NULL DEFAULT 0,
    genkin_siire   numeric(13) NOT NULL DEFAULT 0,
    genkin_henpin  numeric(13) NOT NULL DEFAULT 0,
    PRIMARY KEY (kaisya, tenpo, siire, hiduke)
);
CREATE INDEX IF NOT EXISTS sitzt_idx_1 ON sitzt (siire, hiduke);

-- メッセージマスタ
CREATE TABLE IF NOT EXISTS msg (
    msg_no      integer NOT NULL PRIMARY KEY,
    msg_text    varchar(200) NOT NULL
);

INSERT INTO msg (msg_no, msg_text) VALUES
    (2,  'プリント店舗（個別店舗・店舗合計）を選択してください。'),
    (15, '該当するデータがありません。'),
    (20, '対象の帳合先がないか、書込みに失敗しました。'),
    (21, '書出しを取り消しました。'),
    (22, 'ＣＳＶファイル（*.csv）を指定してください。'),
    (23, 'ＰＤＦファイル（*.pdf）を指定してください。'),
    (24, '印刷中...'),
    (25, '印刷が終了しました。'),
    (26, 'ＣＳＶ書出し中...'),
    (27, 'ＣＳＶ書出しが終了しました。'),
    (28, 'ＰＤＦ作成中...'),
    (29, 'ＰＤＦ書出しが終了しました。'),
    (37, '問合せ中...'),
    (90, '画面定義ファイルを読み込めませんでした。')
ON CONFLICT (msg_no) DO NOTHING;
