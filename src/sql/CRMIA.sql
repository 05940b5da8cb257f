CREATE TABLE M_10_顧客 (
    顧客CD INT NOT NULL PRIMARY KEY,
    漢字氏名 NVARCHAR(40),
    カナ氏名 NVARCHAR(40),
    生年月日 INT,
    TEL NVARCHAR(20),
    携帯 NVARCHAR(20),
    削除済FLG INT,
    有効FLG INT
);
