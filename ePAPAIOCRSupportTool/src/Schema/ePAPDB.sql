-- e-PAP DB schema: only the tables and columns that the tool and the framework read.
-- Plain SQL that both SQL Server and the SQL Server stand-in (stubs/SqlServer) take.

CREATE TABLE M_FwkUser (
    JimushoID nvarchar(10) NOT NULL,
    UserID nvarchar(20) NOT NULL,
    KomonsakiUserFlg bit NOT NULL,
    PRIMARY KEY (JimushoID, UserID)
);

CREATE TABLE M_CmmJimushoInfo (
    JimushoID nvarchar(10) NOT NULL PRIMARY KEY,
    ExportFolderPath nvarchar(260) NULL
);

CREATE TABLE M_CmmKomonsakiInfo (
    JimushoID nvarchar(10) NOT NULL,
    NaibuID int NOT NULL,
    KomonsakiID nvarchar(20) NOT NULL,
    KomonsakiName nvarchar(300) NOT NULL,
    FromJigyoNendo datetime NOT NULL,
    ToJigyoNendo datetime NOT NULL,
    PRIMARY KEY (JimushoID, NaibuID)
);

CREATE TABLE M_CmmKomonsakiShoriKbn (
    JimushoID nvarchar(10) NOT NULL,
    NaibuID int NOT NULL,
    SubSystemID nvarchar(10) NOT NULL,
    SubSystemUseFlg bit NOT NULL,
    FromJigyoNendo datetime NOT NULL,
    ToJigyoNendo datetime NOT NULL,
    DataVersion nvarchar(10) NOT NULL,
    PRIMARY KEY (JimushoID, NaibuID, SubSystemID, DataVersion)
);

CREATE TABLE M_NenShainInfo2024 (
    JimushoID nvarchar(10) NOT NULL,
    NaibuID int NOT NULL,
    KanriID int NOT NULL,
    ShainCode nvarchar(20) NOT NULL,
    ShainName nvarchar(300) NOT NULL,
    TeiseiTaihiKbn nvarchar(1) NOT NULL,
    PRIMARY KEY (JimushoID, NaibuID, KanriID)
);

CREATE TABLE M_NenShainInfo2025 (
    JimushoID nvarchar(10) NOT NULL,
    NaibuID int NOT NULL,
    KanriID int NOT NULL,
    ShainCode nvarchar(20) NOT NULL,
    ShainName nvarchar(300) NOT NULL,
    TeiseiTaihiKbn nvarchar(1) NOT NULL,
    PRIMARY KEY (JimushoID, NaibuID, KanriID)
);
