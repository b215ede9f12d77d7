-- SK5011 database: masters, daily figures per store and department, condition items, messages.
CREATE TABLE M_TENPO (TENPO integer PRIMARY KEY, TENPO_NM varchar(40) NOT NULL);
CREATE TABLE M_BUMON (BUMON integer PRIMARY KEY, BUMON_NM varchar(40) NOT NULL);
-- One row a day, store and department: sales, markdown, net sales and the day's closing stock.
CREATE TABLE T_BUMON_URIAGE (
    YMD date NOT NULL, TENPO integer NOT NULL, BUMON integer NOT NULL,
    URIAGE numeric(12) NOT NULL, NEBIK numeric(12) NOT NULL, ZITU_URIAGE numeric(12) NOT NULL,
    ZAIKO numeric(12) NOT NULL, PRIMARY KEY (YMD, TENPO, BUMON));
-- Condition items of a program: 0 the title, 1 the store condition.
CREATE TABLE M_KOUMOKU (
    PGMID varchar(10) NOT NULL, KOUMOKU_NO integer NOT NULL, MEMO1 varchar(60) NOT NULL DEFAULT '',
    FLAG integer NOT NULL DEFAULT 0, TOTXT_FLAG integer NOT NULL DEFAULT 0, PRIMARY KEY (PGMID, KOUMOKU_NO));
CREATE TABLE M_MSG (MSG_NO integer PRIMARY KEY, MSG varchar(80) NOT NULL);

INSERT INTO M_TENPO VALUES (101, '本店'), (102, '駅前店'), (103, '郊外店'), (104, '新店');
INSERT INTO M_BUMON VALUES (10, '食品'), (20, '衣料'), (30, '住居'), (40, '雑貨');

-- Store 103 has no rows for department 40; store 104 has none at all.
INSERT INTO T_BUMON_URIAGE VALUES
('2026-12-01', 101, 10, 50000, 2000, 48000, 400000), ('2026-12-02', 101, 10, 60000, 3000, 57000, 380000),
('2026-12-03', 101, 10, 40000, 1000, 39000, 360000),
('2026-12-01', 101, 20, 30000, 1000, 29000, 600000), ('2026-12-02', 101, 20, 20000, 0, 20000, 590000),
('2026-12-03', 101, 20, 10000, 500, 9500, 585000),
('2026-12-01', 101, 30, 15000, 0, 15000, 250000), ('2026-12-02', 101, 30, 25000, 1000, 24000, 240000),
('2026-12-03', 101, 30, 20000, 0, 20000, 230000),
('2026-12-01', 101, 40, 5000, 0, 5000, 90000), ('2026-12-02', 101, 40, 8000, 500, 7500, 85000),
('2026-12-03', 101, 40, 7000, 0, 7000, 80000),
('2026-12-01', 102, 10, 30000, 1000, 29000, 200000), ('2026-12-02', 102, 10, 35000, 1500, 33500, 190000),
('2026-12-03', 102, 10, 25000, 500, 24500, 180000),
('2026-12-01', 102, 20, 12000, 0, 12000, 300000), ('2026-12-02', 102, 20, 18000, 2000, 16000, 290000),
('2026-12-03', 102, 20, 10000, 0, 10000, 280000),
('2026-12-01', 102, 30, 9000, 0, 9000, 120000), ('2026-12-02', 102, 30, 11000, 1000, 10000, 115000),
('2026-12-03', 102, 30, 10000, 0, 10000, 110000),
('2026-12-01', 102, 40, 4000, 0, 4000, 50000), ('2026-12-02', 102, 40, 6000, 0, 6000, 48000),
('2026-12-03', 102, 40, 5000, 500, 4500, 46000),
('2026-12-01', 103, 10, 20000, 500, 19500, 150000), ('2026-12-02', 103, 10, 22000, 1000, 21000, 145000),
('2026-12-03', 103, 10, 18000, 0, 18000, 140000),
('2026-12-01', 103, 20, 8000, 0, 8000, 200000), ('2026-12-02', 103, 20, 7000, 1000, 6000, 195000),
('2026-12-03', 103, 20, 5000, 0, 5000, 190000),
('2026-12-01', 103, 30, 6000, 0, 6000, 90000), ('2026-12-02', 103, 30, 4000, 0, 4000, 88000),
('2026-12-03', 103, 30, 5000, 1000, 4000, 86000);

-- Store condition (item 1): FLAG 0 none, 10/11 stores ticked in the selection, other values From
-- (and To when TOTXT_FLAG = 1).
INSERT INTO M_KOUMOKU VALUES
('SK5011', 0, 'アイテム別店別売上在庫構成比', 0, 0),
('SK5011', 1, '', 10, 1);

INSERT INTO M_MSG VALUES
(1, '日付の入力に誤りがあります'),
(20, '該当するデータがありません'),
(21, 'ファイルを開けません（メモリー不足）'),
(22, 'ＣＳＶファイルは他で使用中です'),
(23, 'ＰＤＦファイルは他で使用中です'),
(26, 'ＣＳＶ書出し中です'),
(27, 'ＣＳＶ書出しが完了しました'),
(28, 'ＰＤＦ作成中です'),
(29, 'ＰＤＦ書出し先を確定しました'),
(37, '処理中です');
