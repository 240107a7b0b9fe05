-- The tables that CustomerList reads and writes, with the columns that its SQL names.
-- Dates and times are numbers (yyyyMMdd, HHmmss).
CREATE TABLE wk_RCS集計 (
    会社CD INT, 月区分 INT, 商品分類CD INT, 来店区分 INT,
    顧客CD INT, 顧客名称 NVARCHAR(50), 来店日 INT
);
CREATE TABLE WK_デシル集計 (
    顧客CD INT, RANK INT
);
CREATE TABLE D_11_予約売上 (
    会社CD INT, 売上年度 INT, 伝票No INT,
    顧客CD INT, 顧客名 NVARCHAR(50), 合計金額 DECIMAL(12, 0), 削除済FLG INT
);
CREATE TABLE D_12_予約売上明細 (
    会社CD INT, 売上年度 INT, 伝票No INT, 商品分類CD INT, 削除済FLG INT
);
CREATE TABLE wk_RFM集計 (
    会社CD INT, 顧客CD INT, 顧客名称 NVARCHAR(50), 来店日 INT, R INT, F INT, M INT
);
CREATE TABLE D_95_送信 (
    会社CD INT, 送信予約No INT, 送信区分 INT, 件名 NVARCHAR(100), 本文 NVARCHAR(4000),
    送信開始日付 INT, 送信開始時間 INT, 送信終了日付 INT, 送信終了時間 INT,
    削除済FLG INT, 登録日 INT, 更新日 INT, 更新時間 INT
);
CREATE TABLE D_96_送信明細 (
    会社CD INT, 送信予約No INT, 顧客CD INT, 顧客名 NVARCHAR(50), EMail NVARCHAR(100),
    郵便番号 NVARCHAR(8), 住所1 NVARCHAR(100), 住所2 NVARCHAR(100), 住所3 NVARCHAR(100),
    送信完了日付 INT, 送信完了時間 INT, 削除済FLG INT, 登録日 INT, 更新日 INT, 更新時間 INT
);
CREATE TABLE M_10_顧客 (
    顧客CD INT, 漢字氏名 NVARCHAR(50), 郵便番号 NVARCHAR(8), 住所1 NVARCHAR(100), 住所2 NVARCHAR(100),
    住所3 NVARCHAR(100), EMail NVARCHAR(100), 削除済FLG INT
);
