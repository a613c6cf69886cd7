-- Stand-in for the host application's database B_db\B6ProDB.mdb (a Jet database there), as
-- SQLite: the two tables of the area information with the columns that Localinfo names.
CREATE TABLE ランクマスタ (
    切替フラグ INTEGER,
    番号 INTEGER,
    表示順位 INTEGER,
    ランク名称 TEXT
);
CREATE TABLE 緯度経度マスタ (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    物件ID INTEGER,
    緯度 DOUBLE,
    経度 DOUBLE,
    GoogleMap公開 INTEGER,
    名称 TEXT,
    コメント TEXT,
    分類ID INTEGER,
    会員公開 INTEGER
);
