-- Stands in for a customer's ERP data: a small sample to try the program on (run the update
-- with year 2019; every row is from 2020). Totals follow the business objects' rules:
-- head total = ROUND(sum(menge*preis*(1+mwst/100)) + sum(abschlag betrag_net*(1+mwst/100))
-- + versand*(1+mwst_proz_versand/100), 2); preis_brut = ROUND(preis_net*(1+artikel.mwst/100), 2).

-- VAT keys: D and K at 19/7/0 %; the D 19 % key is the one active standard key, K 19 % is marked
-- standard too so that the K pair groups.
SET IDENTITY_INSERT allg_mwstkey ON;
INSERT INTO allg_mwstkey (pk_id, kennung, bezeichnung, mwstproz, standard, aktiv, steuersatz, fibukey, fibuexportkey, erst_user, erst_dat) VALUES
 (1, 'D', 'USt 19 %', 19, 1, 1, 2, '3', 'U19', 'admin', '2020-01-02T08:00:00'),
 (2, 'D', 'USt 7 %', 7, 0, 1, 1, '2', 'U7', 'admin', '2020-01-02T08:00:00'),
 (3, 'D', 'USt frei', 0, 0, 1, 0, '1', 'U0', 'admin', '2020-01-02T08:00:00'),
 (4, 'K', 'VSt 19 %', 19, 1, 1, 2, '9', 'V19', 'admin', '2020-01-02T08:00:00'),
 (5, 'K', 'VSt 7 %', 7, 0, 1, 1, '8', 'V7', 'admin', '2020-01-02T08:00:00'),
 (6, 'K', 'VSt frei', 0, 0, 1, 0, '7', 'V0', 'admin', '2020-01-02T08:00:00');
SET IDENTITY_INSERT allg_mwstkey OFF;

SET IDENTITY_INSERT allg_kontenrahmen ON;
INSERT INTO allg_kontenrahmen (pk_konto_id, konto, text, automatik, mwstproz, erst_user, erst_dat) VALUES
 (1, '8400', 'Erlöse 19 % USt', 1, 19, 'admin', '2020-01-02T08:00:00'),
 (2, '8300', 'Erlöse 7 % USt', 1, 7, 'admin', '2020-01-02T08:00:00'),
 (3, '3400', 'Wareneingang 19 % VSt', 1, 19, 'admin', '2020-01-02T08:00:00'),
 (4, '3300', 'Wareneingang 7 % VSt', 1, 7, 'admin', '2020-01-02T08:00:00'),
 (5, '8100', 'Steuerfreie Umsätze', 0, 0, 'admin', '2020-01-02T08:00:00');
SET IDENTITY_INSERT allg_kontenrahmen OFF;

SET IDENTITY_INSERT allg_kontierung ON;
INSERT INTO allg_kontierung (pk_id, debi_kredi, vorgangstyp, fk_allg_mwstkey_id, fk_allg_sonder_id, bezeichnung, konto, kstelle, steuerfreigrund, erst_user, erst_dat) VALUES
 (1, 'D', 0, 1, 0, '', '8400', '', '', 'admin', '2020-01-02T08:00:00'),
 (2, 'D', 0, 2, 0, '', '8300', '', '', 'admin', '2020-01-02T08:00:00'),
 (3, 'K', 0, 4, 0, '', '3400', '', '', 'admin', '2020-01-02T08:00:00'),
 (4, 'K', 0, 5, 0, '', '3300', '', '', 'admin', '2020-01-02T08:00:00');
SET IDENTITY_INSERT allg_kontierung OFF;

INSERT INTO allg_warengruppen_fibu (pk_id, bezeichnung, ekto_v, ekto_e, akto_v, akto_e) VALUES
 (1, 'Hardware', '8400', '8300', '3400', '3300');

-- Articles: 4 sits at 7 % with a net price of 0.50 (0.525 gross at 5 %: a half cent);
-- 3 has rate 0 and so falls back to the default rate.
INSERT INTO artikel (pk_iartnr, artnr, bezeichnung, mwst, erst_dat) VALUES
 (1, 'A-100', 'Monitor', 19, '2020-02-03T09:00:00'),
 (2, 'A-200', 'Fachbuch', 7, '2020-02-03T09:00:00'),
 (3, 'A-300', 'Kabel', 0, '2020-02-03T09:00:00'),
 (4, 'A-400', 'Kaffee', 7, '2020-02-03T09:00:00');

SET IDENTITY_INSERT artikel_konten ON;
INSERT INTO artikel_konten (pk_id, fk_iartnr, fk_allg_mwstkey_id, ausland, konto, kstelle, erst_user, erst_dat) VALUES
 (1, 1, 1, 0, '8400', '', 'admin', '2020-02-03T09:00:00'),
 (2, 2, 2, 0, '8300', '', 'admin', '2020-02-03T09:00:00'),
 (3, 1, 4, 0, '3400', '', 'admin', '2020-02-03T09:00:00');
SET IDENTITY_INSERT artikel_konten OFF;

INSERT INTO allg_preislisten (pk_id, bezeichnung, aktiv) VALUES (1, 'Verkauf', 1), (2, 'Verkauf alt', 0);
INSERT INTO artikel_preise (pk_id, fk_iartnr, fk_pliste_id, aktiv_prs, preis_net, preis_brut, erst_dat) VALUES
 (1, 1, 1, 1, 100, 119.00, '2020-02-03T09:00:00'),
 (2, 2, 1, 1, 20, 21.40, '2020-02-03T09:00:00'),
 (3, 3, 1, 1, 10, 11.90, '2020-02-03T09:00:00'),
 (4, 4, 1, 1, 0.50, 0.54, '2020-02-03T09:00:00'),
 (5, 1, 2, 1, 90, 107.10, '2020-02-03T09:00:00'),
 (6, 1, 1, 0, 95, 113.05, '2020-02-03T09:00:00');

INSERT INTO bbay_manufacturer (pk_id, name, manufacturer_mwst) VALUES (1, 'Acme GmbH', 19);
INSERT INTO kontakte_knd_mwst_translate (pk_id, fk_kontakt_id, mwst2) VALUES (1, 1001, 19), (2, 1002, 7);
INSERT INTO kontakte_vt_master (pk_id, name, mwst_proz) VALUES (1, 'Vertreter Nord', 19), (2, 'Vertreter Süd', 7);

-- Open order 1: 238.00 + 64.20 + 5.35 (done) + shipping 5.95 = 313.50
INSERT INTO bestell_proj (pk_proj, bezeichnung, erst_dat) VALUES (1, 'Bestellung Acme', '2020-03-02T09:00:00');
INSERT INTO bestell_proj_details (pk_id, fk_be_proj, erledigt) VALUES (1, 1, 0);
INSERT INTO bestell_kopf (pk_bestnr, fk_be_proj, erledigt, versand, mwst_proz_versand, rech_betrag, erst_dat) VALUES
 (1, 1, 0, 5, 19, 313.50, '2020-03-02T09:00:00');
INSERT INTO bestell_pos (pk_id, fk_bestnr, fk_iartnr, menge, preis, mwst, erledigt, erst_dat) VALUES
 (1, 1, 1, 2, 100, 19, 0, '2020-03-02T09:00:00'),
 (2, 1, 2, 3, 20, 7, 0, '2020-03-02T09:00:00'),
 (3, 1, 4, 10, 0.50, 7, 1, '2020-03-02T09:00:00');

-- Goods receipt 1 (not from order 1, which stays open): 119.00 + 21.40 = 140.40; position 2 is
-- booked already (fk_kopf_op_detail_id > 0)
INSERT INTO wareneingangs_proj (pk_proj, erst_dat) VALUES (1, '2020-03-05T10:00:00');
INSERT INTO wareneingangs_proj_details (pk_id, fk_wae_proj, erledigt) VALUES (1, 1, 0);
INSERT INTO wareneingangs_kopf (pk_wae_nr, fk_wae_proj, erledigt, versand, mwst_proz_versand, rechnungsbetrag, erst_dat) VALUES
 (1, 1, 0, 0, 19, 140.40, '2020-03-05T10:00:00');
INSERT INTO wareneingangs_pos (pk_id, fk_wae_nr, fk_bestell_pos_id, fk_iartnr, fk_kopf_op_detail_id, menge, preis, mwst, erst_dat) VALUES
 (1, 1, 0, 1, 0, 1, 100, 19, '2020-03-05T10:00:00'),
 (2, 1, 0, 2, 5, 1, 20, 7, '2020-03-05T10:00:00');

-- Project 1: order head 1 (119.00 + 42.80 + shipping 11.90 = 173.70), unprinted invoice head 2
-- (119.00 + 2.14 = 121.14), partial invoice head 3 (59.50 + 32.10 = 91.60, no debitor OP)
INSERT INTO projekte_av (pk_proj, bezeichnung, erst_dat) VALUES (1, 'Projekt Müller', '2020-04-01T09:00:00');
INSERT INTO projekte_av_details (pk_id, fk_proj, erledigt) VALUES (1, 1, 0);
INSERT INTO projekte_kopf (pk_kopf_id, fk_proj, kopf_typ, ende, is_printed, versand, mwst_proz_versand, rechnungsbetrag, erst_dat) VALUES
 (1, 1, 1, 0, 0, 10, 19, 173.70, '2020-04-01T09:00:00'),
 (2, 1, 3, 0, 0, 0, 19, 121.14, '2020-04-02T09:00:00'),
 (3, 1, 11, 0, 0, 0, 19, 91.60, '2020-04-03T09:00:00');
INSERT INTO projekte_position (pk_id, fk_kopf_id, fk_iartnr, vt_pos_art, pos_art, pos_typ, rec_id, menge, preis, mwst, erst_dat) VALUES
 (1, 1, 1, 0, 0, 1, 'R1', 1, 100, 19, '2020-04-01T09:00:00'),
 (2, 1, 2, 0, 0, 1, 'R2', 2, 20, 7, '2020-04-01T09:00:00'),
 (3, 2, 1, 0, 0, 3, 'R3', 1, 100, 19, '2020-04-02T09:00:00'),
 (4, 2, 4, 0, 0, 3, 'R4', 4, 0.50, 7, '2020-04-02T09:00:00');
INSERT INTO projekte_position_abschlag (pk_id, fk_kopf_id, schlussrechnung, pos_typ, betrag_net, betrag_brut, mwst, erst_dat) VALUES
 (1, 3, 0, 11, 50, 59.50, 19, '2020-04-03T09:00:00'),
 (2, 3, 0, 11, 30, 32.10, 7, '2020-04-03T09:00:00');

-- Service order 1: 95.20 + 21.40 = 116.60
INSERT INTO techniker_proj (pk_proj, erst_dat) VALUES (1, '2020-05-04T08:00:00');
INSERT INTO techniker_proj_details (pk_id, fk_techniker_proj, erledigt) VALUES (1, 1, 0);
INSERT INTO techniker_kopf (pk_kopf_id, fk_techniker_proj, ende, rechnungsbetrag, erst_dat) VALUES
 (1, 1, 0, 116.60, '2020-05-04T08:00:00');
INSERT INTO techniker_pos (pk_id, fk_techniker_kopf_id, fk_iartnr, fk_projekte_position_id, pos_gewandelt, menge, preis, mwst, erst_dat) VALUES
 (1, 1, 1, 0, 0, 1, 80, 19, '2020-05-04T08:00:00'),
 (2, 1, 2, 0, 0, 1, 20, 7, '2020-05-04T08:00:00');

INSERT INTO vertraege_pos (pk_id, fk_vertrag_id, fk_iartnr, menge, preis, mwst, erst_dat) VALUES
 (1, 1, 1, 1, 50, 19, '2020-06-01T08:00:00'), (2, 1, 2, 1, 10, 7, '2020-06-01T08:00:00');
INSERT INTO vertraegecm_pos (pk_id, fk_vertrag_id, fk_iartnr, menge, preis, mwst, erst_dat) VALUES
 (1, 1, 1, 1, 30, 19, '2020-06-01T08:00:00'), (2, 1, 4, 10, 0.50, 7, '2020-06-01T08:00:00');

-- Settings (ERPSYSTEM); no netmemory MWSTUPDATE rows.
INSERT INTO ERPSYSTEM.dbo.mkseinstellungen (einst_key, einst_xml) VALUES
 ('BUSINESSDEFAULTS', '<businessdefaults><pmks_waehrung>EUR</pmks_waehrung><pmks_artikelnr_mwst>19.0000</pmks_artikelnr_mwst><pmks_rundung>2</pmks_rundung></businessdefaults>'),
 ('AVOPTION', '<avoption><pmks_av_autonr>1</pmks_av_autonr><pmks_mwst_counter>1</pmks_mwst_counter></avoption>');
