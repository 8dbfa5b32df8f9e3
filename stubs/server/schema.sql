-- Stand-in for the company's database: the schema of out/server/stub.db (start.sh makes the file
-- anew when this one is newer). Rows come from the tests and tries that need them
-- (tests/Helpers/StubServer.vb). Statuses are text: pc_kanri_status 0 registered, 1 unregistered,
-- 2 suspended, 3 cancelled, 4 reset; kokyaku_kanri_status 0 billing registered, 1 not yet,
-- 4 download sale; kokyaku_type_strictly AO, EU or DS.

-- One row a PC licence: the terminal and the customer contract it was issued under.
CREATE TABLE pc_kanri (
  pc_kobetsu_licence_id TEXT PRIMARY KEY,
  hash_id TEXT,
  pc_kanri_status TEXT NOT NULL DEFAULT '1',
  kokyaku_cd TEXT,
  kokyaku_type_strictly TEXT,
  kokyaku_type TEXT,
  group_id TEXT,
  kokyaku_kanri_status TEXT NOT NULL DEFAULT '1',
  os_info TEXT, dotnet_info TEXT, app_info TEXT,
  total_version TEXT,
  regist_daytime TEXT);

-- Customers with their company information; fc_kokyaku_id names the partner company's customer.
CREATE TABLE kokyaku (
  kokyaku_id INTEGER PRIMARY KEY AUTOINCREMENT,
  kokyaku_cd TEXT NOT NULL UNIQUE,
  kokyaku_type_strictly TEXT,
  kokyaku_kanri_status TEXT,
  kaishamei_kanji TEXT, kaishamei_kana TEXT, daihyou_shimei_kanji TEXT, daihyou_shimei_kana TEXT,
  postal_code TEXT, address_1_kanji TEXT, address_2_kanji TEXT, address_1_kana TEXT, address_2_kana TEXT,
  tel_number TEXT, fax_number TEXT, support_mail_address TEXT,
  brand_name TEXT,
  fc_kokyaku_id INTEGER,
  site_address TEXT,
  contents_path TEXT,
  mobile_user_ninzu INTEGER NOT NULL DEFAULT 0,
  riyou_kosuu_limit INTEGER NOT NULL DEFAULT 0);

CREATE TABLE kakin (
  pc_kobetsu_licence_id TEXT PRIMARY KEY, kokyaku_cd TEXT, kokyaku_type_strictly TEXT, kokyaku_kanri_status TEXT,
  kaishamei_kanji TEXT, postal_code TEXT, address_1_kanji TEXT, address_2_kanji TEXT, tel_number TEXT,
  support_mail_address TEXT, regist_daytime TEXT);
CREATE TABLE uketsuke_mail (pc_kobetsu_licence_id TEXT, kokyaku_type_strictly TEXT, kokyaku_cd TEXT);
CREATE TABLE card_kaisha (card_kaisha_id TEXT PRIMARY KEY, card_kaishamei TEXT);
CREATE TABLE card_kanri (pc_kobetsu_licence_id TEXT, card_number TEXT, card_kaisha_id TEXT, card_yuko_kigen TEXT, card_meigi TEXT);
CREATE TABLE mongon (mongon_id TEXT, mongon_kbn TEXT, mongon_naiyou TEXT, PRIMARY KEY (mongon_id, mongon_kbn));
CREATE TABLE kanri_user (
  kanri_user_id TEXT PRIMARY KEY, kokyaku_cd TEXT, user_id TEXT, shimei_kanji TEXT, shimei_kana TEXT,
  password TEXT, system_admin INTEGER NOT NULL DEFAULT 0);
CREATE TABLE kanri_group (kanri_group_id TEXT PRIMARY KEY, kokyaku_cd TEXT);
-- group_kbn: admin (management) or comm (communication).
CREATE TABLE comm_group (comm_group_id TEXT PRIMARY KEY, kokyaku_cd TEXT, group_kbn TEXT, regist_daytime TEXT);
CREATE TABLE comm_group_user (comm_group_id TEXT, kanri_user_id TEXT);
CREATE TABLE ao_kokyaku (kokyaku_cd TEXT, kanri_user_id TEXT);
CREATE TABLE download_queue (pc_kobetsu_licence_id TEXT, regist_daytime TEXT);
CREATE TABLE pc_rireki (pc_kobetsu_licence_id TEXT, hash_id TEXT, regist_daytime TEXT);
-- Mobile users (the mobile site's data).
CREATE TABLE mobile_user (
  mobile_user_id INTEGER PRIMARY KEY AUTOINCREMENT, kokyaku_cd TEXT, root_kokyaku_id TEXT, root_kokyaku_cd TEXT,
  delete_flg TEXT NOT NULL DEFAULT '0', update_user_id TEXT, update_app_id TEXT);
-- Number sequences: kokyaku_cd, kanri_user_id, kanri_group_id, communication_group_id.
CREATE TABLE seq (name TEXT PRIMARY KEY, value INTEGER NOT NULL);
INSERT INTO seq VALUES ('kokyaku_cd', 10000000), ('kanri_user_id', 1000), ('kanri_group_id', 1000), ('communication_group_id', 1000);

-- Application modules (FindRecentModuleList) and program-maintenance modules (FindRecentPgmModuleList);
-- the zip of each is out/server/modules/<file_id>.zip. target_file: the installed file relative to
-- the install folder (".\x.dll", ".\ja\x.dll", "..\help\x.chm"), read by UTL3AR01.
CREATE TABLE module (
  file_id TEXT PRIMARY KEY, get_file_name TEXT, file_version TEXT, file_size INTEGER, local_path TEXT,
  last_update_daytime TEXT, target_file TEXT);
CREATE TABLE pgm_module (
  file_id TEXT PRIMARY KEY, get_file_name TEXT, file_version TEXT, file_size INTEGER, local_path TEXT,
  last_update_daytime TEXT, target_file TEXT);
-- Released total versions; the newest row is the recent one.
CREATE TABLE total_version (total_version TEXT, regist_daytime TEXT);

-- Postal codes (7 digits, no hyphen) for the address search.
CREATE TABLE postal_code (postal_code TEXT, address_kanji TEXT, address_kana TEXT);

-- State of each data centre's life-check page: open, sorry or closed.
CREATE TABLE life_check (centre TEXT PRIMARY KEY, state TEXT NOT NULL);
INSERT INTO life_check VALUES ('primary', 'open'), ('secondary', 'open');
