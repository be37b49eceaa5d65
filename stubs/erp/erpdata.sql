-- Stands in for the ERP's ERPDATA database on SQL Server: every table and column the program
-- (src/) and the business-object stand-ins touch, in SQL Server's types. Money and rates are
-- decimal(14,4); keys that the program inserts rows for are IDENTITY columns.
CREATE TABLE allg_mwstkey (pk_id int IDENTITY(1,1) PRIMARY KEY, kennung nvarchar(1) DEFAULT '',
  bezeichnung nvarchar(50) DEFAULT '', mwstproz decimal(14,4) DEFAULT 0, standard bit DEFAULT 0,
  aktiv bit DEFAULT 1, steuersatz int DEFAULT 0, fibukey nvarchar(20) DEFAULT '',
  fibuexportkey nvarchar(20) DEFAULT '', erst_user nvarchar(20) DEFAULT '',
  erst_dat datetime DEFAULT GETDATE(), edit_user nvarchar(20) DEFAULT '', edit_dat datetime);
CREATE TABLE allg_kontenrahmen (pk_konto_id int IDENTITY(1,1) PRIMARY KEY, konto nvarchar(20) DEFAULT '',
  text nvarchar(50) DEFAULT '', automatik bit DEFAULT 0, mwstproz decimal(14,4) DEFAULT 0,
  erst_user nvarchar(20) DEFAULT '', erst_dat datetime DEFAULT GETDATE());
CREATE TABLE allg_kontierung (pk_id int IDENTITY(1,1) PRIMARY KEY, debi_kredi nvarchar(1) DEFAULT '',
  vorgangstyp int DEFAULT 0, fk_allg_mwstkey_id int DEFAULT 0, fk_allg_sonder_id int DEFAULT 0,
  bezeichnung nvarchar(50) DEFAULT '', konto nvarchar(20) DEFAULT '', kstelle nvarchar(20) DEFAULT '',
  steuerfreigrund nvarchar(50) DEFAULT '', erst_user nvarchar(20) DEFAULT '', erst_dat datetime DEFAULT GETDATE());
CREATE TABLE allg_warengruppen_fibu (pk_id int PRIMARY KEY, bezeichnung nvarchar(50) DEFAULT '',
  ekto_v nvarchar(20) DEFAULT '', ekto_e nvarchar(20) DEFAULT '', akto_v nvarchar(20) DEFAULT '',
  akto_e nvarchar(20) DEFAULT '');
CREATE TABLE allg_preislisten (pk_id int PRIMARY KEY, bezeichnung nvarchar(50) DEFAULT '', aktiv bit DEFAULT 1);
CREATE TABLE artikel (pk_iartnr int PRIMARY KEY, artnr nvarchar(30) DEFAULT '', bezeichnung nvarchar(100) DEFAULT '',
  mwst decimal(14,4) DEFAULT 0, erst_dat datetime DEFAULT GETDATE());
CREATE TABLE artikel_preise (pk_id int PRIMARY KEY, fk_iartnr int DEFAULT 0, fk_pliste_id int DEFAULT 0,
  aktiv_prs bit DEFAULT 1, preis_net decimal(14,4) DEFAULT 0, preis_brut decimal(14,4) DEFAULT 0,
  erst_dat datetime DEFAULT GETDATE());
CREATE TABLE artikel_konten (pk_id int IDENTITY(1,1) PRIMARY KEY, fk_iartnr int DEFAULT 0,
  fk_allg_mwstkey_id int DEFAULT 0, ausland bit DEFAULT 0, konto nvarchar(20) DEFAULT '',
  kstelle nvarchar(20) DEFAULT '', erst_user nvarchar(20) DEFAULT '', erst_dat datetime DEFAULT GETDATE());
CREATE TABLE bbay_manufacturer (pk_id int PRIMARY KEY, name nvarchar(50) DEFAULT '',
  manufacturer_mwst decimal(14,4) DEFAULT 0);
CREATE TABLE kontakte_knd_mwst_translate (pk_id int PRIMARY KEY, fk_kontakt_id int DEFAULT 0,
  mwst2 decimal(14,4) DEFAULT 0);
CREATE TABLE kontakte_vt_master (pk_id int PRIMARY KEY, name nvarchar(50) DEFAULT '', mwst_proz decimal(14,4) DEFAULT 0);

-- orders
CREATE TABLE bestell_proj (pk_proj int PRIMARY KEY, bezeichnung nvarchar(50) DEFAULT '', erst_dat datetime DEFAULT GETDATE());
CREATE TABLE bestell_proj_details (pk_id int PRIMARY KEY, fk_be_proj int DEFAULT 0, erledigt bit DEFAULT 0);
CREATE TABLE bestell_kopf (pk_bestnr int PRIMARY KEY, fk_be_proj int DEFAULT 0, erledigt bit DEFAULT 0,
  versand decimal(14,4) DEFAULT 0, mwst_proz_versand decimal(14,4) DEFAULT 0, rech_betrag decimal(14,4) DEFAULT 0,
  erst_dat datetime DEFAULT GETDATE());
CREATE TABLE bestell_pos (pk_id int PRIMARY KEY, fk_bestnr int DEFAULT 0, fk_iartnr int DEFAULT 0,
  menge decimal(14,4) DEFAULT 0, preis decimal(14,4) DEFAULT 0, mwst decimal(14,4) DEFAULT 0,
  erledigt bit DEFAULT 0, erst_dat datetime DEFAULT GETDATE());

-- goods receipts
CREATE TABLE wareneingangs_proj (pk_proj int PRIMARY KEY, erst_dat datetime DEFAULT GETDATE());
CREATE TABLE wareneingangs_proj_details (pk_id int PRIMARY KEY, fk_wae_proj int DEFAULT 0, erledigt bit DEFAULT 0);
CREATE TABLE wareneingangs_kopf (pk_wae_nr int PRIMARY KEY, fk_wae_proj int DEFAULT 0, erledigt bit DEFAULT 0,
  versand decimal(14,4) DEFAULT 0, mwst_proz_versand decimal(14,4) DEFAULT 0,
  rechnungsbetrag decimal(14,4) DEFAULT 0, erst_dat datetime DEFAULT GETDATE());
CREATE TABLE wareneingangs_pos (pk_id int PRIMARY KEY, fk_wae_nr int DEFAULT 0, fk_bestell_pos_id int DEFAULT 0,
  fk_iartnr int DEFAULT 0, fk_kopf_op_detail_id int DEFAULT 0, menge decimal(14,4) DEFAULT 0,
  preis decimal(14,4) DEFAULT 0, mwst decimal(14,4) DEFAULT 0, erst_dat datetime DEFAULT GETDATE());

-- projects
CREATE TABLE projekte_av (pk_proj int PRIMARY KEY, bezeichnung nvarchar(50) DEFAULT '', erst_dat datetime DEFAULT GETDATE());
CREATE TABLE projekte_av_details (pk_id int PRIMARY KEY, fk_proj int DEFAULT 0, erledigt bit DEFAULT 0);
CREATE TABLE projekte_kopf (pk_kopf_id int PRIMARY KEY, fk_proj int DEFAULT 0, kopf_typ int DEFAULT 0,
  ende bit DEFAULT 0, is_printed bit DEFAULT 0, versand decimal(14,4) DEFAULT 0,
  mwst_proz_versand decimal(14,4) DEFAULT 0, rechnungsbetrag decimal(14,4) DEFAULT 0,
  erst_dat datetime DEFAULT GETDATE());
CREATE TABLE projekte_position (pk_id int PRIMARY KEY, fk_kopf_id int DEFAULT 0, fk_iartnr int DEFAULT 0,
  vt_pos_art int DEFAULT 0, pos_art int DEFAULT 0, pos_typ int DEFAULT 0, rec_id nvarchar(50) DEFAULT '',
  menge decimal(14,4) DEFAULT 0, preis decimal(14,4) DEFAULT 0, mwst decimal(14,4) DEFAULT 0,
  erst_dat datetime DEFAULT GETDATE());
CREATE TABLE projekte_position_abschlag (pk_id int PRIMARY KEY, fk_kopf_id int DEFAULT 0,
  schlussrechnung bit DEFAULT 0, pos_typ int DEFAULT 0, betrag_net decimal(14,4) DEFAULT 0,
  betrag_brut decimal(14,4) DEFAULT 0, mwst decimal(14,4) DEFAULT 0, erst_dat datetime DEFAULT GETDATE());
CREATE TABLE op_master (pk_belegnr int PRIMARY KEY, fk_kopf_id int DEFAULT 0, kennung nvarchar(1) DEFAULT '',
  betrag decimal(14,4) DEFAULT 0, erst_dat datetime DEFAULT GETDATE());

-- service orders
CREATE TABLE techniker_proj (pk_proj int PRIMARY KEY, erst_dat datetime DEFAULT GETDATE());
CREATE TABLE techniker_proj_details (pk_id int PRIMARY KEY, fk_techniker_proj int DEFAULT 0, erledigt bit DEFAULT 0);
CREATE TABLE techniker_kopf (pk_kopf_id int PRIMARY KEY, fk_techniker_proj int DEFAULT 0, ende bit DEFAULT 0,
  rechnungsbetrag decimal(14,4) DEFAULT 0, erst_dat datetime DEFAULT GETDATE());
CREATE TABLE techniker_pos (pk_id int PRIMARY KEY, fk_techniker_kopf_id int DEFAULT 0, fk_iartnr int DEFAULT 0,
  fk_projekte_position_id int DEFAULT 0, pos_gewandelt bit DEFAULT 0, menge decimal(14,4) DEFAULT 0,
  preis decimal(14,4) DEFAULT 0, mwst decimal(14,4) DEFAULT 0, erst_dat datetime DEFAULT GETDATE());

-- contracts
CREATE TABLE vertraege_pos (pk_id int PRIMARY KEY, fk_vertrag_id int DEFAULT 0, fk_iartnr int DEFAULT 0,
  menge decimal(14,4) DEFAULT 0, preis decimal(14,4) DEFAULT 0, mwst decimal(14,4) DEFAULT 0,
  erst_dat datetime DEFAULT GETDATE());
CREATE TABLE vertraegecm_pos (pk_id int PRIMARY KEY, fk_vertrag_id int DEFAULT 0, fk_iartnr int DEFAULT 0,
  menge decimal(14,4) DEFAULT 0, preis decimal(14,4) DEFAULT 0, mwst decimal(14,4) DEFAULT 0,
  erst_dat datetime DEFAULT GETDATE());
