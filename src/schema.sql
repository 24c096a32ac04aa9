-- DORVAVEX: the SQL Server tables that the library reads and writes, with only the columns it names.
-- CF000 (eras) is read through ConnectionStringCom, KF02 and KF03 through ConnectionStringKei,
-- JF000 through ConnectionStringJuk; all three may point at the one database this script fills.

-- CF000, eras: slot n holds an era's name, the Western year of its year 0, and its date range (yyyymmdd).
CREATE TABLE CF000 (
    ID int NOT NULL PRIMARY KEY,
    年号1年号名称 nvarchar(10), 年号1西暦変換数値 int, 年号1西暦日付範囲開始年月日 int, 年号1西暦日付範囲終了年月日 int,
    年号2年号名称 nvarchar(10), 年号2西暦変換数値 int, 年号2西暦日付範囲開始年月日 int, 年号2西暦日付範囲終了年月日 int,
    年号3年号名称 nvarchar(10), 年号3西暦変換数値 int, 年号3西暦日付範囲開始年月日 int, 年号3西暦日付範囲終了年月日 int,
    年号4年号名称 nvarchar(10), 年号4西暦変換数値 int, 年号4西暦日付範囲開始年月日 int, 年号4西暦日付範囲終了年月日 int,
    年号5年号名称 nvarchar(10), 年号5西暦変換数値 int, 年号5西暦日付範囲開始年月日 int, 年号5西暦日付範囲終了年月日 int
);

-- KF02: the processing month (1 to 12) of each system, the planned-cost month, and the fiscal year's first month (yyyymm).
CREATE TABLE KF02 (
    ID int NOT NULL PRIMARY KEY,
    現在月数システム1 int, 現在月数システム2 int, 現在月数システム3 int,
    現在月数システム4 int, 現在月数システム5 int, 現在月数システム6 int,
    現在月数システム7 int, 現在月数システム8 int, 現在月数システム9 int,
    予定原価月数 int,
    期首年月 int
);

-- KF03: the unpaid-expense subjects.
CREATE TABLE KF03 (
    科目番号 int NOT NULL PRIMARY KEY,
    科目名称 nvarchar(40)
);

-- JF000: the processing month (1 to 12) and the fiscal year's first month (yyyymm).
CREATE TABLE JF000 (
    ID int NOT NULL PRIMARY KEY,
    現在月数 int,
    期首年月 int
);

INSERT INTO CF000 VALUES (1,
    N'明治', 1867, 18681023, 19120729,
    N'大正', 1911, 19120730, 19261224,
    N'昭和', 1925, 19261225, 19890107,
    N'平成', 1988, 19890108, 20190430,
    N'令和', 2018, 20190501, 20991231);

INSERT INTO KF02 VALUES (1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 202404);

INSERT INTO KF03 VALUES (1, N'未払金'), (2, N'未払費用');

INSERT INTO JF000 VALUES (1, 1, 202404);
