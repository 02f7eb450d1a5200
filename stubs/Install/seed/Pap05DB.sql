-- Seed of the on-premises e-PAP DB (stand-in data).
DELETE FROM M_FwkUser;
DELETE FROM M_CmmJimushoInfo;
DELETE FROM M_CmmKomonsakiInfo;
DELETE FROM M_CmmKomonsakiShoriKbn;
DELETE FROM M_NenShainInfo2024;
DELETE FROM M_NenShainInfo2025;

INSERT INTO M_FwkUser (JimushoID, UserID, KomonsakiUserFlg) VALUES
 ('Jalnorex00', 'tanaka', 'False'),
 ('Jalnorex00', 'suzuki', 'False'),
 ('Jalnorex00', 'kmnuser', 'True'),
 ('Jalnorex01', 'other01', 'False');

INSERT INTO M_CmmJimushoInfo (JimushoID, ExportFolderPath) VALUES ('Jalnorex00', NULL);

-- 0001: two fiscal years, the newest (NaibuID 1) is used. 0003: its newest row (NaibuID 13) was registered
-- under another office, so its employees stand under the older NaibuID 3. 0005: old DataVersion; 0006: Nen not used.
INSERT INTO M_CmmKomonsakiInfo (JimushoID, NaibuID, KomonsakiID, KomonsakiName, FromJigyoNendo, ToJigyoNendo) VALUES
 ('Jalnorex00', 11, '0001', '青空商事株式会社', '2023-04-01', '2024-03-31'),
 ('Jalnorex00', 1, '0001', '青空商事株式会社', '2024-04-01', '2025-03-31'),
 ('Jalnorex00', 2, '0002', '有限会社みどり工業', '2025-01-01', '2025-12-31'),
 ('Jalnorex00', 3, '0003', '山田製作所', '2023-04-01', '2024-03-31'),
 ('Jalnorex01', 13, '0003', '山田製作所', '2024-04-01', '2025-03-31'),
 ('Jalnorex00', 4, '0004', '佐藤税務相談', '2024-01-01', '2024-12-31'),
 ('Jalnorex00', 5, '0005', '旧版商店', '2024-04-01', '2025-03-31'),
 ('Jalnorex00', 6, '0006', '停止物産', '2024-04-01', '2025-03-31');

INSERT INTO M_CmmKomonsakiShoriKbn (JimushoID, NaibuID, SubSystemID, SubSystemUseFlg, FromJigyoNendo, ToJigyoNendo, DataVersion) VALUES
 ('Jalnorex00', 11, 'Nen', 'True', '2023-01-01', '2023-12-31', '2024'),
 ('Jalnorex00', 1, 'Nen', 'True', '2024-01-01', '2024-12-31', '2024'),
 ('Jalnorex00', 1, 'Kkt', 'True', '2024-01-01', '2024-12-31', '2024'),
 ('Jalnorex00', 2, 'Nen', 'True', '2025-01-01', '2025-12-31', '2025'),
 ('Jalnorex00', 3, 'Nen', 'True', '2024-01-01', '2024-12-31', '2024'),
 ('Jalnorex01', 13, 'Nen', 'True', '2024-01-01', '2024-12-31', '2024'),
 ('Jalnorex00', 4, 'Kkt', 'True', '2024-01-01', '2024-12-31', '2024'),
 ('Jalnorex00', 5, 'Nen', 'True', '2023-01-01', '2023-12-31', '2023'),
 ('Jalnorex00', 6, 'Nen', 'False', '2024-01-01', '2024-12-31', '2024');

-- KanriID 3 is corrected/withdrawn (TeiseiTaihiKbn 1); KanriID 4's name is longer than a file name may be.
INSERT INTO M_NenShainInfo2024 (JimushoID, NaibuID, KanriID, ShainCode, ShainName, TeiseiTaihiKbn) VALUES
 ('Jalnorex00', 1, 1, '001', '青木一郎', '0'),
 ('Jalnorex00', 1, 2, '002', '石井花子', '0'),
 ('Jalnorex00', 1, 3, '003', '上田退職', '1'),
 ('Jalnorex00', 1, 4, '004', '長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長長', '0'),
 ('Jalnorex00', 3, 1, '101', '山田太郎', '0'),
 ('Jalnorex00', 3, 2, '102', '山田次郎', '0');

INSERT INTO M_NenShainInfo2025 (JimushoID, NaibuID, KanriID, ShainCode, ShainName, TeiseiTaihiKbn) VALUES
 ('Jalnorex00', 2, 1, '201', '緑川三郎', '0'),
 ('Jalnorex00', 2, 2, '202', '緑川四郎', '0');
