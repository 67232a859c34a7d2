-- SK5999 database schema (PostgreSQL stand-in for the Oracle schema); run once on an empty database.
CREATE TABLE systm (kaisya int PRIMARY KEY, hajime int, sime int);
CREATE TABLE msgmf (msgno int PRIMARY KEY, msg varchar(100));
CREATE TABLE tenpo (kaisya int, tenpo int, name varchar(40), grp int, PRIMARY KEY (kaisya, tenpo));
CREATE TABLE bumon (kaisya int, code int, name varchar(40), PRIMARY KEY (kaisya, code));
CREATE TABLE siire (kaisya int, code int, name varchar(40), PRIMARY KEY (kaisya, code));
CREATE TABLE maker (kaisya int, code int, name varchar(40), PRIMARY KEY (kaisya, code));
CREATE TABLE tanto (kaisya int, tanto int, name varchar(40), PRIMARY KEY (kaisya, tanto));
CREATE TABLE sname (kaisya int, main int, sub int, name varchar(40), PRIMARY KEY (kaisya, main, sub));
CREATE TABLE syohn (kaisya int, tenpo int, jan varchar(13), bumon int, maker int, hinban varchar(13),
  name varchar(40), kisetu int, bunrui int, baika numeric, gedai numeric, ssdate int, PRIMARY KEY (kaisya, tenpo, jan));
CREATE TABLE zaitz (kaisya int, tenpo int, jan varchar(13), zkbn int, kosu numeric, ukei numeric,
  PRIMARY KEY (kaisya, tenpo, jan, zkbn));
CREATE TABLE sitzm (kaisya int, tenpo int, jan varchar(13), sdate int, kosu numeric, dkei numeric);
CREATE TABLE idotz (kaisya int, tenpo int, jan varchar(13), idate int, kosu numeric);
CREATE TABLE urtzm (kaisya int, tenpo int, jan varchar(13), udate int, kosu numeric, dkei numeric, ukei numeric, urkei numeric);
CREATE TABLE tanakan (kaisya int, tenpo int, tnmtno int, jtenpo int, jan varchar(13), PRIMARY KEY (kaisya, tenpo, tnmtno, jtenpo, jan));
CREATE INDEX syohn_idx_4 ON syohn (kaisya, tenpo, jan);
CREATE INDEX zaitz_idx_4 ON zaitz (kaisya, tenpo, jan);
CREATE INDEX sitzm_idx_4 ON sitzm (kaisya, tenpo, jan, sdate);
CREATE INDEX idotz_idx_4 ON idotz (kaisya, tenpo, jan, idate);
CREATE INDEX urtzm_idx_4 ON urtzm (kaisya, tenpo, jan, udate);
CREATE VIEW dual AS SELECT 'X'::varchar AS dummy;
INSERT INTO msgmf VALUES
(15, '対象データーがありません。'),
(17, 'エラーによりFunction処理禁止です。'),
(20, 'CSV書き込み処理を中止しました。'),
(21, 'CSV書込みファイルが読込み用と同一です。'),
(22, 'CSV出力データレコードは０件です。'),
(24, '印刷中です。'),
(25, '印刷が終了しました。'),
(26, '現在データーをＣＳＶ書出でよろしいですか？'),
(27, 'ＣＳＶ書込みが終了しました。'),
(28, 'ＰＤＦ出力中です。'),
(29, 'ＰＤＦ書出し準備ができました。'),
(90, '画面定義ファイルが読み込めません。');
