-- Seed of the e-PAP cloud group G001's DB (stand-in data).
DELETE FROM M_FwkUser;
DELETE FROM M_CmmKomonsakiInfo;
DELETE FROM M_CmmKomonsakiShoriKbn;
DELETE FROM M_NenShainInfo2024;

INSERT INTO M_FwkUser (JimushoID, UserID, KomonsakiUserFlg) VALUES
 ('Jalnorex00', 'cloud01', 'False'),
 ('Jalnorex00', 'cloud02', 'False'),
 ('Jalnorex00', 'cloudkmn', 'True');

INSERT INTO M_CmmKomonsakiInfo (JimushoID, NaibuID, KomonsakiID, KomonsakiName, FromJigyoNendo, ToJigyoNendo) VALUES
 ('Jalnorex00', 1, '1001', 'クラウド第一商事', '2024-04-01', '2025-03-31');

INSERT INTO M_CmmKomonsakiShoriKbn (JimushoID, NaibuID, SubSystemID, SubSystemUseFlg, FromJigyoNendo, ToJigyoNendo, DataVersion) VALUES
 ('Jalnorex00', 1, 'Nen', 'True', '2024-01-01', '2024-12-31', '2024'),
 ('Jalnorex00', 1, 'Kkt', 'True', '2024-01-01', '2024-12-31', '2024');

INSERT INTO M_NenShainInfo2024 (JimushoID, NaibuID, KanriID, ShainCode, ShainName, TeiseiTaihiKbn) VALUES
 ('Jalnorex00', 1, 1, 'C01', '雲野一子', '0'), ('Jalnorex00', 1, 2, 'C02', '雲野二郎', '0');
