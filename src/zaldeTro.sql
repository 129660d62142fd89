-- zaldeTro.MDB: the tables of the disk-space history. The build makes the database from this file with sqlite3.
CREATE TABLE 調査履歴 (
    コンピュータ名 TEXT,
    日付 DATETIME,
    ドライブ名 TEXT,
    年月 INT,
    タイプ TEXT,
    空き容量 DOUBLE,
    容量 DOUBLE,
    mk_date DATETIME,
    up_date DATETIME,
    mk_computer TEXT,
    up_computer TEXT,
    mk_loginuser TEXT,
    up_loginuser TEXT
);
CREATE TABLE 作業用_調査履歴月別 (
    コンピュータ名 TEXT,
    ドライブ名 TEXT,
    年月 INT,
    空き容量 DOUBLE,
    容量 DOUBLE
);
