-- Stand-in for the SQL that the company's server keeps for each SQL ID (schema.sql's tables).
-- An entry is a line "-- @<SqlID> [licence] [date:<column>,...]" and the SQL under it. Values are
-- the callers' parameters (@Name, the NamedParams column of that name). "licence": a licence lookup
-- or check; the stand-in issues no licence, so it answers with the columns and no row, whatever the
-- database holds. "date:": columns handed back as Date.

-- Launcher (004), first registration (008), UTL3AR01: the PC licence and its terminal.
-- @UTL2WC020001 licence
SELECT pc_kobetsu_licence_id FROM pc_kanri WHERE hash_id = @HashId
-- @UTL3AR010301 licence
SELECT pc_kobetsu_licence_id FROM pc_kanri WHERE hash_id = @HashId
-- @UTL2WC020003 licence
SELECT COUNT(*) AS pc_kobetsu_licence_id_count FROM pc_kanri WHERE pc_kobetsu_licence_id = @PcLicenceId AND pc_kanri_status IN ('1', '4')
-- @UTL2WC020004 licence
SELECT pc_kobetsu_licence_id FROM pc_kanri WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020101 licence
SELECT pc_kanri_status FROM pc_kanri WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020102A licence
SELECT kokyaku_kanri_status FROM pc_kanri WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020102B
SELECT kokyaku_cd FROM pc_kanri WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020103
SELECT kokyaku_type_strictly, kokyaku_type, group_id FROM pc_kanri WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020002
UPDATE pc_kanri SET hash_id = @HashId, os_info = @OsInfo, dotnet_info = @DotNetInfo, app_info = @DranolixInfo WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL3AR010303
UPDATE pc_kanri SET os_info = @OsInfo, dotnet_info = @DotNetInfo, app_info = @DranolixInfo WHERE pc_kobetsu_licence_id = @PcLicenceId AND hash_id = @HashId
-- @UTL3AR010401
UPDATE pc_kanri SET pc_kanri_status = '4', hash_id = NULL WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL3AR010304
SELECT target_file FROM module WHERE target_file IS NOT NULL UNION ALL SELECT target_file FROM pgm_module WHERE target_file IS NOT NULL
-- @UTL3IG010001
SELECT k.kokyaku_id, p.pc_kobetsu_licence_id FROM pc_kanri p LEFT JOIN kokyaku k ON k.kokyaku_cd = p.kokyaku_cd WHERE p.hash_id = @hash_id
-- @UTL2WC020904
SELECT k.kokyaku_id FROM pc_kanri p JOIN kokyaku k ON k.kokyaku_cd = p.kokyaku_cd WHERE p.pc_kobetsu_licence_id = @pc_licence_id
-- @UTL2WC020806
SELECT p.kokyaku_cd, p.kokyaku_type, p.group_id, k.brand_name FROM pc_kanri p LEFT JOIN kokyaku k ON k.kokyaku_cd = p.kokyaku_cd WHERE p.pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020807
SELECT CAST(k.fc_kokyaku_id AS TEXT) AS FC_KOKYAKU_ID, fc.brand_name AS FC_BRAND_NAME, k.brand_name AS AO_BRAND_NAME FROM kokyaku k LEFT JOIN kokyaku fc ON fc.kokyaku_id = k.fc_kokyaku_id WHERE k.kokyaku_cd = @KokyakuCd
-- @UTL2WC020808
SELECT fc.brand_name AS FC_BRAND_NAME FROM kokyaku k LEFT JOIN kokyaku fc ON fc.kokyaku_id = k.fc_kokyaku_id WHERE k.kokyaku_cd = @KokyakuCd

-- First registration (008): screen data.
-- @UTL2WC020201
SELECT mongon_naiyou FROM mongon WHERE mongon_id = @MongonId AND mongon_kbn = @MongonKbn
-- @UTL2WC020301
SELECT COUNT(*) AS kokyaku_cd_count FROM kokyaku WHERE kokyaku_cd = @InKokyakuCd
-- @UTL2WC020301A
SELECT k.kaishamei_kanji, k.kaishamei_kana, k.daihyou_shimei_kanji, k.daihyou_shimei_kana, k.postal_code, k.address_1_kanji, k.address_2_kanji, k.address_1_kana, k.address_2_kana, k.tel_number, k.fax_number, k.support_mail_address, k.kokyaku_cd FROM pc_kanri p JOIN kokyaku k ON k.kokyaku_cd = p.kokyaku_cd WHERE p.pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020401
SELECT card_kaisha_id, card_kaishamei FROM card_kaisha ORDER BY card_kaisha_id
-- @UTL2WC020601
SELECT COUNT(*) AS system_admin_count FROM kanri_user u JOIN pc_kanri p ON p.kokyaku_cd = u.kokyaku_cd WHERE p.pc_kobetsu_licence_id = @PcLicenceId AND u.system_admin = 1
-- @UTL2WC020603
SELECT COUNT(*) AS user_id_count FROM kanri_user WHERE user_id = @UserId
-- @UTL2WC021101
SELECT address_kanji, address_kana FROM postal_code WHERE postal_code = replace(@PostalCode, '-', '')

-- First registration (008): numbers drawn from the sequences, and their checks.
-- @UTL2WC020303A
UPDATE seq SET value = value + 1 WHERE name = 'kokyaku_cd' RETURNING CAST(value AS TEXT) AS seq_kokyaku_cd
-- @UTL2WC020303B
SELECT (SELECT COUNT(*) FROM kokyaku WHERE kokyaku_cd = @SeqKokyakuCd) + (SELECT COUNT(*) FROM pc_kanri WHERE kokyaku_cd = @SeqKokyakuCd AND pc_kobetsu_licence_id <> @PcLicenceId) AS kokyaku_cd_count
-- @UTL2WC020602A
UPDATE seq SET value = value + 1 WHERE name = 'kanri_user_id' RETURNING CAST(value AS TEXT) AS seq_kanri_user_id
-- @UTL2WC020602B
SELECT COUNT(*) AS user_id_count FROM kanri_user WHERE kanri_user_id = @SeqKanriUserId
-- @UTL2WC020605
UPDATE seq SET value = value + 1 WHERE name = 'kanri_group_id' RETURNING CAST(value AS TEXT) AS seq_kanri_group_id
-- @UTL2WC020608
UPDATE seq SET value = value + 2 WHERE name = 'communication_group_id' RETURNING CAST(value - 1 AS TEXT) AS seq_communication_group_id1, CAST(value AS TEXT) AS seq_communication_group_id2

-- First registration (008): the batch, in the order the wizard sends it.
-- @UTL2WC020302
INSERT INTO kakin (pc_kobetsu_licence_id, kokyaku_cd, kokyaku_type_strictly, kokyaku_kanri_status, kaishamei_kanji, postal_code, address_1_kanji, address_2_kanji, tel_number, support_mail_address, regist_daytime) VALUES (@PcLicenceId, @KokyakuCd, @KokyakuTypeStrictly, @KokyakuKanriStatus, @KaishameiKanji, @PostalCode, @Address1Kanji, @Address2Kanji, @TelNumber, @SupportMailAddress, datetime('now', 'localtime'))
-- @UTL2WC020304
INSERT INTO kokyaku (kokyaku_cd, kokyaku_type_strictly, kokyaku_kanri_status, kaishamei_kanji, kaishamei_kana, daihyou_shimei_kanji, daihyou_shimei_kana, postal_code, address_1_kanji, address_2_kanji, address_1_kana, address_2_kana, tel_number, fax_number, support_mail_address) VALUES (@KokyakuCd, @KokyakuTypeStrictly, @KokyakuKanriStatus, @KaishameiKanji, @KaishameiKana, @DaihyouShimeiKanji, @DaihyouShimeiKana, @PostalCode, @Address1Kanji, @Address2Kanji, @Address1Kana, @Address2Kana, @TelNumber, @FaxNumber, @SupportMailAddress)
-- @UTL2WC020305
INSERT INTO kokyaku (kokyaku_cd, kokyaku_type_strictly, kokyaku_kanri_status, kaishamei_kanji, kaishamei_kana, daihyou_shimei_kanji, daihyou_shimei_kana, postal_code, address_1_kanji, address_2_kanji, address_1_kana, address_2_kana, tel_number, fax_number, support_mail_address) VALUES (@KokyakuCd, @KokyakuTypeStrictly, @KokyakuKanriStatus, @KaishameiKanji, @KaishameiKana, @DaihyouShimeiKanji, @DaihyouShimeiKana, @PostalCode, @Address1Kanji, @Address2Kanji, @Address1Kana, @Address2Kana, @TelNumber, @FaxNumber, @SupportMailAddress) ON CONFLICT (kokyaku_cd) DO UPDATE SET kaishamei_kanji = excluded.kaishamei_kanji, kaishamei_kana = excluded.kaishamei_kana, daihyou_shimei_kanji = excluded.daihyou_shimei_kanji, daihyou_shimei_kana = excluded.daihyou_shimei_kana, postal_code = excluded.postal_code, address_1_kanji = excluded.address_1_kanji, address_2_kanji = excluded.address_2_kanji, address_1_kana = excluded.address_1_kana, address_2_kana = excluded.address_2_kana, tel_number = excluded.tel_number, fax_number = excluded.fax_number, support_mail_address = excluded.support_mail_address
-- @UTL2WC020306
UPDATE pc_kanri SET kokyaku_cd = @KokyakuCd, kokyaku_kanri_status = '0' WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020307
INSERT INTO uketsuke_mail (pc_kobetsu_licence_id, kokyaku_type_strictly, kokyaku_cd) VALUES (@PcLicenceId, @KokyakuTypeStrictly, @KokyakuCd)
-- @UTL2WC020501
INSERT INTO card_kanri (pc_kobetsu_licence_id, card_number, card_kaisha_id, card_yuko_kigen, card_meigi) VALUES (@PcLicenceId, @CardNumber, @CardKaishaId, @CardYukoKigen, @CardMeigi)
-- @UTL2WC020502
UPDATE kokyaku SET contents_path = 'contents/' || kokyaku_cd WHERE kokyaku_cd = (SELECT kokyaku_cd FROM pc_kanri WHERE pc_kobetsu_licence_id = @PcLicenceId)
-- @UTL2WC020604
INSERT INTO kanri_user (kanri_user_id, kokyaku_cd, user_id, shimei_kanji, shimei_kana, password, system_admin) VALUES (@SeqKanriUserId, @KokyakuCd, @UserId, @ShimeiKanji, @ShimeiKana, @Password, 1)
-- @UTL2WC020606
INSERT INTO kanri_group (kanri_group_id, kokyaku_cd) VALUES (@SeqKanriGroupId, @KokyakuCd)
-- @UTL2WC020609
INSERT INTO comm_group (comm_group_id, kokyaku_cd, group_kbn) VALUES (@SeqCommGroupId, @KokyakuCd, 'admin')
-- @UTL2WC020610
INSERT INTO comm_group (comm_group_id, kokyaku_cd, group_kbn) VALUES (@SeqCommGroupId, @KokyakuCd, 'comm')
-- @UTL2WC020801
INSERT INTO comm_group_user (comm_group_id, kanri_user_id) SELECT comm_group_id, @SeqKanriUserId FROM comm_group WHERE kokyaku_cd = @KokyakuCd AND group_kbn = 'admin'
-- @UTL2WC020802
UPDATE comm_group SET regist_daytime = datetime('now', 'localtime') WHERE kokyaku_cd = @KokyakuCd AND group_kbn = 'comm'
-- @UTL2WC020803
INSERT INTO comm_group_user (comm_group_id, kanri_user_id) SELECT comm_group_id, @SeqKanriUserId FROM comm_group WHERE kokyaku_cd = @KokyakuCd AND group_kbn = 'comm'
-- @UTL2WC020804
INSERT INTO ao_kokyaku (kokyaku_cd, kanri_user_id) VALUES (@KokyakuCd, @SeqKanriUserId)
-- @UTL2WC020701
INSERT INTO download_queue (pc_kobetsu_licence_id, regist_daytime) VALUES (@PcLicenceId, datetime('now', 'localtime'))
-- @UTL2WC020702A
UPDATE pc_kanri SET pc_kanri_status = '0', regist_daytime = datetime('now', 'localtime') WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @UTL2WC020702B
INSERT INTO pc_rireki (pc_kobetsu_licence_id, hash_id, regist_daytime) SELECT pc_kobetsu_licence_id, hash_id, regist_daytime FROM pc_kanri WHERE pc_kobetsu_licence_id = @PcLicenceId

-- First registration (008): mobile users, on the mobile site and the company's site.
-- @UTL2WC020901M
SELECT mobile_user_ninzu AS user_count FROM kokyaku WHERE kokyaku_cd = @kokyaku_cd
-- @UTL2WC020902M
SELECT COUNT(*) AS user_count_all FROM mobile_user WHERE root_kokyaku_id = @kokyaku_id AND delete_flg = '0'
-- @UTL2WC020903 licence
SELECT riyou_kosuu_limit FROM kokyaku WHERE kokyaku_id = @kokyaku_id
-- @UTL2WC021001M
UPDATE mobile_user SET root_kokyaku_id = @root_kokyaku_id, root_kokyaku_cd = @root_kokyaku_cd, update_user_id = @user_id, update_app_id = @app_id WHERE kokyaku_cd = @kokyaku_cd
-- @UTL2WC021002M
UPDATE mobile_user SET delete_flg = '1' WHERE kokyaku_cd = @kokyaku_cd
-- @UTL2WC021003
UPDATE kokyaku SET mobile_user_ninzu = 0 WHERE kokyaku_cd = @kokyaku_cd

-- Base forms (008 SuperForm, 009 DBFuncs).
-- @UTL2BF010107
SELECT site_address FROM kokyaku WHERE kokyaku_cd = @kokyaku_cd
-- @UTL2WC0101S1 date:sysdate
SELECT date('now', 'localtime') AS sysdate

-- The stand-in's own: ProgramMaintenance.vb and LifeCheck.vb.
-- @PM_ModuleList date:last_update_daytime
SELECT file_id, get_file_name, file_version, file_size, local_path, last_update_daytime FROM module ORDER BY file_id
-- @PM_PgmModuleList date:last_update_daytime
SELECT file_id, get_file_name, file_version, file_size, local_path, last_update_daytime FROM pgm_module ORDER BY file_id
-- @PM_TotalVersion
SELECT total_version FROM total_version ORDER BY regist_daytime DESC, rowid DESC LIMIT 1
-- @PM_UpdateTotalVersion
UPDATE pc_kanri SET total_version = @TotalVersion WHERE pc_kobetsu_licence_id = @PcLicenceId
-- @LifeCheckState
SELECT state FROM life_check WHERE centre = @Centre
