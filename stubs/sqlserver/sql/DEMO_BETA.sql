-- Demo data for the SQL Server stand-in: company database DEMO_BETA (BETA Trade S.A., made-up NIP 779-200-30-40).
-- Run after schema.sql. Dates are relative to the current year. Line values, dok_Vat and header totals are computed at the end.
-- No semicolon may appear inside a literal or a comment: the file is split on it.

INSERT INTO fn_listextendedproperty (name, value) VALUES
  ('inspdm', 'true'),
  ('wer', '1.4600'),
  ('nazwa', 'BETA Trade S.A. (demo)');

INSERT INTO pd__podmiot (pd_licEmail, pd_NIPUE, pd_TypKsiegowosci) VALUES
  ('ksiegowosc@beta-trade.example', 'PL7792003040', 1);

INSERT INTO wy_naglowek (wngl_Id, wngl_TypNaglowka, wngl_Nazwa, wngl_Tresc) VALUES
  (1, 1, 'Nagłówek firmowy', 'BETA Trade S.A.' || char(13,10) || 'al. Grunwaldzka 101' || char(13,10) || '80-244 Gdańsk' || char(13,10) || 'NIP: 779-200-30-40');
INSERT INTO wy_wzorzec (wzw_Id, wzw_NaglowekRaportuId) VALUES (1, 1);
INSERT INTO wy_wzDomyslny (wzd_Typ, wzd_NazwaKomputera, wzd_WzorzecId) VALUES (111, '', 1);

-- Operators: Zieliński has no password, Wójcik has the password 'demo' (SHA-256 hex).
INSERT INTO pd_uzytkownik (uz_Id, uz_Imie, uz_Nazwisko, uz_Haslo, uz_Status) VALUES
  (1, 'Marek', 'Zieliński', NULL, 1),
  (2, 'Ewa', 'Wójcik', '2a97516c354b68848cdbd8f54a226a0a55b21ed138e207ad6c5cbb9c00aa5aea', 1);

INSERT INTO sl_magazyn (mag_Id, mag_Nazwa, mag_Symbol, mag_Glowny) VALUES
  (1, 'Magazyn centralny', 'MC', 1),
  (2, 'Magazyn portowy', 'MP', 0);

INSERT INTO sl_waluta (wl_Symbol, wl_Aktywna) VALUES
  ('PLN', 1), ('EUR', 1), ('USD', 1), ('GBP', 0);

INSERT INTO sl_stawkavat (vat_Id, vat_Nazwa, vat_Symbol, vat_Stawka) VALUES
  (1, '23%', '23', 23.0),
  (2, '8%', '8', 8.0),
  (3, '5%', '5', 5.0),
  (4, '0%', '0', 0.0);

-- Banks and rate tables as in DEMO_ALFA: wtk_ID = day*10 + bank, 'DDD/A/NBP/YYYY' (bank 1), 'DDD/B/BPR/YYYY' (bank 2).
INSERT INTO sl_WalutaBank (wbn_ID, wbn_Nazwa, wbn_Podstawowy) VALUES
  (1, 'Narodowy Bank Polski', 1),
  (2, 'Bank Przykładowy S.A.', 0);

INSERT INTO sl_WalutaKurs (wk_IdTabeli, wk_Data, wk_Symbol, wk_Sredni, wk_Zakup, wk_Sprzedaz)
WITH r(n, eur, usd) AS (VALUES
  (6, 4.3180, 3.9911), (10, 4.3004, 3.9750), (14, 4.2995, 3.9602), (21, 4.2850, 3.9415), (28, 4.2790, 3.9350)),
m(n, sym, mid) AS (SELECT n, 'EUR', eur FROM r UNION ALL SELECT n, 'USD', usd FROM r)
SELECT n*10 + 1, strftime('%Y-%m-%d 00:00:00', 'now', 'start of year', '+' || n || ' days'), sym,
       mid, round(mid*0.99, 4), round(mid*1.01, 4) FROM m
UNION ALL
SELECT n*10 + 2, strftime('%Y-%m-%d 00:00:00', 'now', 'start of year', '+' || n || ' days'), sym,
       round(mid + 0.0125, 4), round(mid - 0.0350, 4), round(mid + 0.0600, 4) FROM m;

INSERT INTO sl_WalutaTabelaKursow (wtk_ID, wtk_IdBanku, wtk_Symbol)
SELECT DISTINCT wk_IdTabeli, wk_IdTabeli % 10,
       strftime('%j', wk_Data) || CASE wk_IdTabeli % 10 WHEN 1 THEN '/A/NBP/' ELSE '/B/BPR/' END || strftime('%Y', wk_Data)
FROM sl_WalutaKurs;

INSERT INTO adr__Ewid (adr_Id, adr_IdObiektu, adr_TypAdresu, adr_Nazwa, adr_NazwaPelna, adr_Adres, adr_Kod, adr_Miejscowosc, adr_NIP) VALUES
  (1, 1, 8, 'BETA Trade', 'BETA Trade Spółka Akcyjna', 'al. Grunwaldzka 101', '80-244', 'Gdańsk', '779-200-30-40'),
  (2, 201, 1, 'Hansen Fisk', 'Hansen Fisk A/S', 'Havnegade 14', '9850', 'Hirtshals', 'DK31245678'),
  (3, 202, 1, 'Stockholm Tools', 'Stockholm Tools AB', 'Sveavägen 44', '111 34', 'Stockholm', 'SE556677889901'),
  (4, 203, 1, 'Kovács Kft.', 'Kovács és Társa Kereskedelmi Kft.', 'Váci út 23', '1134', 'Budapest', 'HU12345678');

INSERT INTO adr_historia (adrh_Id, adrh_NazwaPelna, adrh_Adres, adrh_Kod, adrh_Miejscowosc, adrh_NIP) VALUES
  (21, 'Hansen Fisk A/S', 'Havnegade 14', '9850', 'Hirtshals', 'DK31245678'),
  (22, 'Stockholm Tools AB', 'Sveavägen 44', '111 34', 'Stockholm', 'SE556677889901'),
  (23, 'Kovács és Társa Kereskedelmi Kft.', 'Váci út 23', '1134', 'Budapest', 'HU12345678');

INSERT INTO tw__towar (tw_Id, tw_Symbol, tw_Nazwa, tw_PKWiU, tw_SWW) VALUES
  (1, 'DK-LOS-1KG', 'Łosoś wędzony plastry 1 kg', '10.20.23.0', ''),
  (2, 'DK-DOR-5KG', 'Dorsz filet mrożony 5 kg', '10.20.14.0', ''),
  (3, 'DK-PUD-40', 'Pudło styropianowe 40 l', '', '2923'),
  (4, 'DK-LOD-25', 'Lód płatkowy 25 kg', NULL, NULL),
  (5, 'SE-KLU-12', 'Klucz dynamometryczny 1/2" 40–200 Nm', '25.73.30.0', ''),
  (6, 'SE-BIT-32', 'Zestaw bitów 32 szt.', '', ''),
  (7, 'HU-PAP-100', 'Papryka mielona słodka 100 g', '10.84.22.0', ''),
  (8, 'HU-SAL-1KG', 'Salami węgierskie 1 kg', '', ''),
  (9, 'HU-TOK-05', 'Wino Tokaji 0,5 l', '11.02.12.0', '');

-- Invoices (n = days after 1 January of the current year):
--  1 FZ 1  EUR 4.3180          VAT 23/8/5/0, rabat, line without product (CR/LF in ob_Opis), zero line
--  2 FZ 2  USD 4.0350 bank 2   (sale rate of bank 2), warehouse 2
--  3 FZ 3  PLN 1      Podtyp 2 (read through vwDokPozycjaFinalna)
--  4 FZ 4  EUR 4.2850          3 plain lines: extra costs (by value or by quantity)
--  5 KFZ 1 EUR 4.2790 dok_Typ 5 correction of FZ 1 with lines ob_Znak -1 / 1
INSERT INTO dok__dokument (dok_Id, dok_Typ, dok_Podtyp, dok_NrPelny, dok_NrPelnyOryg, dok_DataWyst, dok_DataMag, dok_DataOtrzym,
  dok_PlatnikId, dok_PlatnikAdreshId, dok_MagId, dok_RodzajOperacjiVat, dok_Waluta, dok_WalutaKurs, dok_WalutaIdBanku,
  dok_WartNetto, dok_WartVat, dok_WartBrutto, dok_Uwagi, dok_Tytul, dok_Podtytul)
WITH h(id, typ, podtyp, nr, oryg, n, platnik, adrh, mag, wal, kurs, bank, tytul, podtytul) AS (VALUES
  (1, 1, 0, 'FZ 1',  'HF-1187',      6, 201, 21, 1, 'EUR', 4.3180, 1,    'Faktura', ''),
  (2, 1, 0, 'FZ 2',  'ST-20931',     10, 202, 22, 2, 'USD', 4.0350, 2,    'Faktura', ''),
  (3, 1, 2, 'FZ 3',  'KT-0042',      14, 203, 23, 1, 'PLN', 1.0,    NULL, 'Faktura', ''),
  (4, 1, 0, 'FZ 4',  'HF-1240',      21, 201, 21, 1, 'EUR', 4.2850, NULL, 'Faktura', ''),
  (5, 5, 0, 'KFZ 1', 'HF-K-0007',    28, 201, 21, 1, 'EUR', 4.2790, 1,    'Faktura korygująca',
     'Korekta do dokumentu FZ 1/' || strftime('%Y', 'now')))
SELECT id, typ, podtyp, nr || '/' || strftime('%Y', 'now'), oryg || '/' || substr(strftime('%Y', 'now'), 3),
       strftime('%Y-%m-%d 00:00:00', 'now', 'start of year', '+' || n || ' days'),
       strftime('%Y-%m-%d 00:00:00', 'now', 'start of year', '+' || (n - 1) || ' days'),
       strftime('%Y-%m-%d 00:00:00', 'now', 'start of year', '+' || n || ' days'),
       platnik, adrh, mag, 2, wal, kurs, bank, 0, 0, 0, '', tytul, podtytul
FROM h;

-- Lines: ob_Id = document*100 + position. VAT ids: 1 = 23%, 2 = 8%, 3 = 5%, 4 = 0%.
INSERT INTO dok_pozycja (ob_Id, ob_DokHanId, ob_TowId, ob_Znak, ob_Ilosc, ob_Jm, ob_CenaWaluta, ob_Rabat, ob_VatId, ob_Opis) VALUES
  (101, 1, 1,    1,  50, 'kg',   18.40,  0, 3, ''),
  (102, 1, 2,    1,  30, 'opak.', 41.25,  4, 3, ''),
  (103, 1, 3,    1, 100, 'szt.',  2.35,  0, 1, ''),
  (104, 1, 4,    1,  12, 'szt.',  6.80,  0, 2, ''),
  (105, 1, NULL, 1,   1, 'usł.', 140.00, 0, 1, 'Transport chłodniczy' || char(13,10) || 'Hirtshals – Gdańsk'),
  (106, 1, 3,    1,   0, 'szt.',  0.00,  0, 4, 'Pudła zwrotne – bez opłat'),

  (201, 2, 5,    1,   6, 'szt.', 129.00, 0, 1, ''),
  (202, 2, 6,    1,  15, 'kpl.',  22.40, 5, 1, ''),

  (301, 3, 7,    1, 200, 'szt.',   4.90, 0, 3, ''),
  (302, 3, 8,    1,  25, 'kg',    62.00, 0, 3, ''),
  (303, 3, 9,    1,  48, 'szt.',  38.50, 2, 1, ''),

  (401, 4, 1,    1,  80, 'kg',    18.10, 0, 3, ''),
  (402, 4, 2,    1,  20, 'opak.', 40.90, 0, 3, ''),
  (403, 4, 3,    1, 150, 'szt.',   2.30, 0, 1, ''),

  (501, 5, 2,   -1,  30, 'opak.', 41.25, 4, 3, ''),
  (502, 5, 2,    1,  28, 'opak.', 41.25, 4, 3, ''),
  (503, 5, 1,   -1,  50, 'kg',    18.40, 0, 3, ''),
  (504, 5, 1,    1,  50, 'kg',    17.90, 0, 3, '');

-- Computed values (the same block ends every company script). Amounts in PLN:
-- ob_CenaNetto = round((ob_CenaWaluta - round(ob_CenaWaluta*ob_Rabat/100,2)) * dok_WalutaKurs, 2), ob_WartNetto likewise times ob_Ilosc,
-- ob_WartVat = round(ob_WartNetto*ob_VatProc/100,2), dok_Vat = sums of ob_Znak*value per rate, header totals = sums of dok_Vat.
UPDATE dok_pozycja SET
  ob_IloscMag = ob_Ilosc,
  ob_VatProc = (SELECT vat_Stawka FROM sl_stawkavat WHERE vat_Id = ob_VatId),
  ob_CenaNetto = round((ob_CenaWaluta - round(ob_CenaWaluta*ob_Rabat/100.0, 2))
                       * (SELECT dok_WalutaKurs FROM dok__dokument WHERE dok_Id = ob_DokHanId), 2),
  ob_WartNetto = round(ob_Ilosc * (ob_CenaWaluta - round(ob_CenaWaluta*ob_Rabat/100.0, 2))
                       * (SELECT dok_WalutaKurs FROM dok__dokument WHERE dok_Id = ob_DokHanId), 2);
UPDATE dok_pozycja SET ob_WartVat = round(ob_WartNetto*ob_VatProc/100.0, 2);
UPDATE dok_pozycja SET ob_WartBrutto = round(ob_WartNetto + ob_WartVat, 2);
INSERT INTO dok_Vat (vt_DokId, vt_VatId, vt_WartNetto, vt_WartVat)
SELECT ob_DokHanId, ob_VatId, round(sum(ob_Znak*ob_WartNetto), 2), round(sum(ob_Znak*ob_WartVat), 2)
FROM dok_pozycja GROUP BY ob_DokHanId, ob_VatId;
UPDATE dok__dokument SET
  dok_WartNetto = (SELECT round(sum(vt_WartNetto), 2) FROM dok_Vat WHERE vt_DokId = dok_Id),
  dok_WartVat = (SELECT round(sum(vt_WartVat), 2) FROM dok_Vat WHERE vt_DokId = dok_Id);
UPDATE dok__dokument SET dok_WartBrutto = round(dok_WartNetto + dok_WartVat, 2);
