-- MT2163 日別店舗月間会計表: tables the program reads (PostgreSQL stands in for the Oracle server).
-- Only the message texts are seeded; stores, sales and the other masters are the customer's data.
CREATE TABLE M_MSG (MSGNO integer NOT NULL, MSGSUB integer NOT NULL, MSG1 varchar(80) NOT NULL, PRIMARY KEY (MSGNO, MSGSUB));
CREATE TABLE M_SYSTM (KAISYA integer PRIMARY KEY, HAJIME integer NOT NULL DEFAULT 4, SIME integer NOT NULL DEFAULT 0);
CREATE TABLE M_TENPO (KAISYA integer NOT NULL, TENPO integer NOT NULL, TENPO_NM varchar(40) NOT NULL DEFAULT '', PRIMARY KEY (KAISYA, TENPO));
CREATE TABLE M_SNAME (KAISYA integer NOT NULL, SMAIN integer NOT NULL, SSUB bigint NOT NULL, SNAME varchar(40) NOT NULL DEFAULT '', PRIMARY KEY (KAISYA, SMAIN, SSUB));
CREATE TABLE M_TANTO (KAISYA integer NOT NULL, TANTO bigint NOT NULL, TANTO_NM varchar(40) NOT NULL DEFAULT '', PRIMARY KEY (KAISYA, TANTO));
CREATE TABLE M_KISETU (KAISYA integer NOT NULL, KISETU integer NOT NULL, KISETU_NM varchar(40) NOT NULL DEFAULT '', PRIMARY KEY (KAISYA, KISETU));
-- POS totals: one row per company, store, date (yyyyMMdd), register and figure kind (SYUBETU:
-- 1 sales, 2 returns, 5..14 tenders 1..10, 16 points, 26 cash in, 27 cash out).
CREATE TABLE T_POSTOTAL (KAISYA integer NOT NULL, TENPO integer NOT NULL, HIZUKE integer NOT NULL, REGI integer NOT NULL, SYUBETU integer NOT NULL,
  KSUU numeric(15) NOT NULL DEFAULT 0, URKEI numeric(15) NOT NULL DEFAULT 0, OTAX numeric(15) NOT NULL DEFAULT 0, ITAX numeric(15) NOT NULL DEFAULT 0,
  NEBKM numeric(15) NOT NULL DEFAULT 0, APOINT numeric(15) NOT NULL DEFAULT 0, KPOINT numeric(15) NOT NULL DEFAULT 0, TPOINT numeric(15) NOT NULL DEFAULT 0,
  PRIMARY KEY (KAISYA, TENPO, HIZUKE, REGI, SYUBETU));
CREATE TABLE T_TENKI (KAISYA integer NOT NULL, TENPO integer NOT NULL, HIZUKE integer NOT NULL, TENKI varchar(20) NOT NULL DEFAULT '', PRIMARY KEY (KAISYA, TENPO, HIZUKE));

INSERT INTO M_MSG (MSGNO, MSGSUB, MSG1) VALUES
 (15, 15, '該当するデータがありません。'),
 (17, 17, '入力エラーがあります。訂正してください。'),
 (20, 20, 'ファイルの書き出しでエラーが発生しました。'),
 (21, 21, 'ＣＳＶ書出しを中止しました。'),
 (22, 22, 'ファイルは書き出しませんでした。'),
 (23, 23, 'ファイルの種類が違います。'),
 (24, 24, '印字中です。しばらくお待ちください。'),
 (25, 25, '印字が終了しました。'),
 (26, 26, 'ＣＳＶ書出し中です。'),
 (27, 27, 'ＣＳＶ書出しが終了しました。'),
 (28, 28, 'ＰＤＦ作成の準備中です。'),
 (29, 29, 'ＰＤＦ作成中です。'),
 (37, 37, 'データ集計中です。しばらくお待ちください。'),
 (90, 90, '画面定義ファイルが読み込めません。終了します。');
