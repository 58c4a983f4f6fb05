-- 出荷検品リストが読み書きする表（PostgreSQL）。すべて KAISYA_CD（会社コード）を持つ。
-- 日付の HAIT_YMD / DEN_YMD は 'yyyyMMdd' の文字列、CHG_YMD は日時。
-- 印刷で CStr に渡す文字列の列は NOT NULL DEFAULT ''。

CREATE TABLE IF NOT EXISTS D11_URI_HD (
    KAISYA_CD   varchar(10) NOT NULL,
    DATA_NO     integer     NOT NULL,
    DEN_NO      integer     NOT NULL DEFAULT 0,
    HAIT_YMD    char(8)     NOT NULL DEFAULT '',
    DEN_YMD     char(8)     NOT NULL DEFAULT '',
    TOKSK_CD    varchar(14) NOT NULL DEFAULT '',
    TOKSK_NM1   varchar(60) NOT NULL DEFAULT '',
    TOKSK_NM2   varchar(60) NOT NULL DEFAULT '',
    NOUNYU_CD   varchar(14) NOT NULL DEFAULT '',
    NOUNYU_NM1  varchar(60) NOT NULL DEFAULT '',
    NOUNYU_NM2  varchar(60) NOT NULL DEFAULT '',
    POST_NO     varchar(10) NOT NULL DEFAULT '',
    ADR1        varchar(60) NOT NULL DEFAULT '',
    ADR2        varchar(60) NOT NULL DEFAULT '',
    TELNO       varchar(20) NOT NULL DEFAULT '',
    FAXNO       varchar(20) NOT NULL DEFAULT '',
    GOTANTOU    varchar(30) NOT NULL DEFAULT '',
    TOKSK_TNO   varchar(20) NOT NULL DEFAULT '',
    JIGYOU_CD   varchar(4)  NOT NULL DEFAULT '',
    BUKA_CD     varchar(4)  NOT NULL DEFAULT '',
    TAN_CD      varchar(4)  NOT NULL DEFAULT '',
    INPMAN      varchar(4)  NOT NULL DEFAULT '',
    TEKI_NM1    varchar(60) NOT NULL DEFAULT '',
    TEKI_NM2    varchar(60) NOT NULL DEFAULT '',
    TAX_PROC_FL integer     NOT NULL DEFAULT 0,
    BUSYO_NM    varchar(60) NOT NULL DEFAULT '',
    KENMEI      varchar(60) NOT NULL DEFAULT '',
    SYU_LIST_FL char(1)     NOT NULL DEFAULT '0',
    CHG_YMD     timestamp   NOT NULL DEFAULT now(),
    CNTER       integer     NOT NULL DEFAULT 0,
    PRIMARY KEY (KAISYA_CD, DATA_NO)
);

CREATE TABLE IF NOT EXISTS D12_URI_BD (
    KAISYA_CD   varchar(10)   NOT NULL,
    DATA_NO     integer       NOT NULL,
    LINE_NO     integer       NOT NULL,
    DENKU_CD    integer       NOT NULL DEFAULT 0,
    JYU_NO      numeric(9)    NOT NULL DEFAULT 0,
    SOUKO_CD    varchar(4)    NOT NULL DEFAULT '',
    HIN_CD      varchar(14)   NOT NULL DEFAULT '',
    HIN_NM1     varchar(60)   NOT NULL DEFAULT '',
    KIKAKU      varchar(60)   NOT NULL DEFAULT '',
    SUR         numeric(13,3) NOT NULL DEFAULT 0,
    IRI_SUR     numeric(11,3) NOT NULL DEFAULT 0,
    CASE_SUR    numeric(11,3) NOT NULL DEFAULT 0,
    TANI_NM     varchar(10)   NOT NULL DEFAULT '',
    BIKOU       varchar(60)   NOT NULL DEFAULT '',
    CHECK_MK    integer       NOT NULL DEFAULT 0,
    PRIMARY KEY (KAISYA_CD, DATA_NO, LINE_NO)
);

CREATE TABLE IF NOT EXISTS M02_KAISYA (
    KAISYA_CD   varchar(10) NOT NULL PRIMARY KEY,
    KAISYA_NM   varchar(60) NOT NULL DEFAULT '',
    POST_NO     varchar(10) NOT NULL DEFAULT '',
    ADR1        varchar(60) NOT NULL DEFAULT '',
    ADR2        varchar(60) NOT NULL DEFAULT '',
    TELNO       varchar(20) NOT NULL DEFAULT '',
    FAXNO       varchar(20) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS M09_TOKSK_HIN_INSATU (
    KAISYA_CD   varchar(10) NOT NULL,
    TOKSK_CD    varchar(14) NOT NULL,
    HIN_CD      varchar(14) NOT NULL,
    OUTHIN_CD   varchar(20) NOT NULL DEFAULT '',
    HIN_NM      varchar(60) NOT NULL DEFAULT '',
    HIN_NM2     varchar(60) NOT NULL DEFAULT '',
    PRIMARY KEY (KAISYA_CD, TOKSK_CD, HIN_CD)
);

CREATE TABLE IF NOT EXISTS M20_JIGYOUSYO (
    KAISYA_CD   varchar(10) NOT NULL,
    JIGYOU_CD   varchar(4)  NOT NULL,
    JIGYOU_NM   varchar(60) NOT NULL DEFAULT '',
    PRIMARY KEY (KAISYA_CD, JIGYOU_CD)
);

-- 部課マスタ
CREATE TABLE IF NOT EXISTS M21_BUKA (
    KAISYA_CD   varchar(10) NOT NULL,
    BUKA_CD     varchar(4)  NOT NULL,
    BUKA_NM     varchar(60) NOT NULL DEFAULT '',
    BUKA_RM     varchar(20) NOT NULL DEFAULT '',
    SIYO_FL     integer     NOT NULL DEFAULT 1,
    PRIMARY KEY (KAISYA_CD, BUKA_CD)
);

CREATE TABLE IF NOT EXISTS M29_TANTO (
    KAISYA_CD   varchar(10) NOT NULL,
    TAN_CD      varchar(4)  NOT NULL,
    TAN_NM      varchar(30) NOT NULL DEFAULT '',
    TAN_RM      varchar(20) NOT NULL DEFAULT '',
    SIYO_FL     integer     NOT NULL DEFAULT 1,
    PRIMARY KEY (KAISYA_CD, TAN_CD)
);

CREATE TABLE IF NOT EXISTS M32_TOKSK (
    KAISYA_CD   varchar(10) NOT NULL,
    TOKSK_CD    varchar(14) NOT NULL,
    TOKSK_NM1   varchar(60) NOT NULL DEFAULT '',
    TOKSK_NM2   varchar(60) NOT NULL DEFAULT '',
    TOKSK_RM    varchar(20) NOT NULL DEFAULT '',
    POST_NO     varchar(10) NOT NULL DEFAULT '',
    ADR1        varchar(60) NOT NULL DEFAULT '',
    ADR2        varchar(60) NOT NULL DEFAULT '',
    TELNO       varchar(20) NOT NULL DEFAULT '',
    FAXNO       varchar(20) NOT NULL DEFAULT '',
    KEISYO_NM   varchar(10) NOT NULL DEFAULT '',
    GAIKOKU_FL  integer     NOT NULL DEFAULT 0,
    SIYO_FL     integer     NOT NULL DEFAULT 1,
    PRIMARY KEY (KAISYA_CD, TOKSK_CD)
);

CREATE TABLE IF NOT EXISTS M33_NOUNYUSAKI (
    KAISYA_CD   varchar(10) NOT NULL,
    NOUNYU_CD   varchar(14) NOT NULL,
    NOUNYU_NM1  varchar(60) NOT NULL DEFAULT '',
    NOUNYU_NM2  varchar(60) NOT NULL DEFAULT '',
    NOUNYU_RM   varchar(20) NOT NULL DEFAULT '',
    KEISYO_NM   varchar(10) NOT NULL DEFAULT '',
    BIKOU       varchar(60) NOT NULL DEFAULT '',
    SIYO_FL     integer     NOT NULL DEFAULT 1,
    PRIMARY KEY (KAISYA_CD, NOUNYU_CD)
);

-- 商品マスタ
CREATE TABLE IF NOT EXISTS M40_HIN (
    KAISYA_CD   varchar(10) NOT NULL,
    HIN_CD      varchar(14) NOT NULL,
    HIN_NM1     varchar(60) NOT NULL DEFAULT '',
    HIN_NM2     varchar(60) NOT NULL DEFAULT '',
    HIN_RM      varchar(20) NOT NULL DEFAULT '',
    SIYO_FL     integer     NOT NULL DEFAULT 1,
    PRIMARY KEY (KAISYA_CD, HIN_CD)
);

CREATE TABLE IF NOT EXISTS M50_SOUKO (
    KAISYA_CD   varchar(10) NOT NULL,
    SOUKO_CD    varchar(4)  NOT NULL,
    SOUKO_RM    varchar(20) NOT NULL DEFAULT '',
    PRIMARY KEY (KAISYA_CD, SOUKO_CD)
);

CREATE TABLE IF NOT EXISTS C06_DENKU (
    KAISYA_CD   varchar(10) NOT NULL,
    DENKU_CD    integer     NOT NULL,
    DENKU_RM    varchar(20) NOT NULL DEFAULT '',
    PRIMARY KEY (KAISYA_CD, DENKU_CD)
);

-- 運用設定（共通設定は USER_ID = ''）
CREATE TABLE IF NOT EXISTS S01_UNYO (
    KAISYA_CD   varchar(10) NOT NULL,
    PG_ID       varchar(10) NOT NULL,
    USER_ID     varchar(20) NOT NULL DEFAULT '',
    KEY_NM      varchar(40) NOT NULL,
    DATA        varchar(200) NOT NULL DEFAULT '',
    PRIMARY KEY (KAISYA_CD, PG_ID, USER_ID, KEY_NM)
);
