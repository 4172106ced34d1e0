-- Demo data for the SQL Server stand-in: company database DEMO_ALFA (ALFA Handel Sp. z o.o., made-up NIP 527-100-20-31).
-- Run after schema.sql. Dates are relative to the current year. Line values, dok_Vat and header totals are computed at the end.
-- No semicolon may appear inside a literal or a comment: the file is split on it.

INSERT INTO fn_listextendedproperty (name, value) VALUES
  ('inspdm', 'true'),
  ('wer', '1.4600'),
  ('nazwa', 'ALFA Handel Sp. z o.o. (demo)');

INSERT INTO pd__podmiot (pd_licEmail, pd_NIPUE, pd_TypKsiegowosci) VALUES
  ('biuro@alfa-handel.example', 'PL5271002031', 1);

-- Printout header. The row for another computer and the other template show that only wzd_Typ 111 with '' is read.
INSERT INTO wy_naglowek (wngl_Id, wngl_TypNaglowka, wngl_Nazwa, wngl_Tresc) VALUES
  (1, 1, 'Nagłówek firmowy', 'ALFA Handel Sp. z o.o.' || char(13,10) || 'ul. Przemysłowa 12' || char(13,10) || '00-950 Warszawa' || char(13,10) || 'NIP: 527-100-20-31' || char(13,10) || 'tel. 22 123 45 67, biuro@alfa-handel.example'),
  (2, 1, 'Nagłówek – stanowisko 2', 'ALFA Handel Sp. z o.o. – Oddział Łódź' || char(13,10) || 'ul. Włókiennicza 5' || char(13,10) || '90-001 Łódź');
INSERT INTO wy_wzorzec (wzw_Id, wzw_NaglowekRaportuId) VALUES (5, 1), (6, 2), (7, NULL);
INSERT INTO wy_wzDomyslny (wzd_Typ, wzd_NazwaKomputera, wzd_WzorzecId) VALUES
  (111, '', 5),
  (111, 'STANOWISKO-2', 6),
  (112, '', 7);

-- Operators: Kowalski has no password, Nowak has the password 'demo' (SHA-256 hex), Wiśniewski is inactive.
INSERT INTO pd_uzytkownik (uz_Id, uz_Imie, uz_Nazwisko, uz_Haslo, uz_Status) VALUES
  (1, 'Jan', 'Kowalski', NULL, 1),
  (2, 'Anna', 'Nowak', '2a97516c354b68848cdbd8f54a226a0a55b21ed138e207ad6c5cbb9c00aa5aea', 1),
  (3, 'Piotr', 'Wiśniewski', NULL, 0);

INSERT INTO sl_magazyn (mag_Id, mag_Nazwa, mag_Symbol, mag_Glowny) VALUES
  (1, 'Magazyn główny', 'MAG', 1),
  (2, 'Magazyn Łódź', 'MAG-LDZ', 0);

INSERT INTO sl_waluta (wl_Symbol, wl_Aktywna) VALUES
  ('PLN', 1), ('EUR', 1), ('USD', 1), ('GBP', 0), ('CHF', 0);

INSERT INTO sl_stawkavat (vat_Id, vat_Nazwa, vat_Symbol, vat_Stawka) VALUES
  (1, '23%', '23', 23.0),
  (2, '8%', '8', 8.0),
  (3, '5%', '5', 5.0),
  (4, '0%', '0', 0.0);

-- Banks and rate tables: one table per bank and day (wtk_ID = day*10 + bank), named 'DDD/A/NBP/YYYY' (bank 1) and
-- 'DDD/B/BPR/YYYY' (bank 2), DDD = day of the year. r.n = days after 1 January, eur/usd = mid rate of bank 1.
INSERT INTO sl_WalutaBank (wbn_ID, wbn_Nazwa, wbn_Podstawowy) VALUES
  (1, 'Narodowy Bank Polski', 1),
  (2, 'Bank Przykładowy S.A.', 0);

INSERT INTO sl_WalutaKurs (wk_IdTabeli, wk_Data, wk_Symbol, wk_Sredni, wk_Zakup, wk_Sprzedaz)
WITH r(n, eur, usd) AS (VALUES
  (5, 4.3125, 3.9870), (9, 4.2987, 3.9712), (12, 4.3050, 3.9655), (15, 4.2980, 3.9580), (20, 4.2871, 3.9433),
  (26, 4.2765, 3.9320), (30, 4.2890, 3.9401), (34, 4.3012, 3.9555), (37, 4.2950, 3.9490)),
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

-- The company itself (adr_Id 1, type 8) and the suppliers (type 1, adr_IdObiektu = dok_PlatnikId).
-- adr_Id 3 is a second address (type 2) of supplier 101 that the invoice list must not pick up.
INSERT INTO adr__Ewid (adr_Id, adr_IdObiektu, adr_TypAdresu, adr_Nazwa, adr_NazwaPelna, adr_Adres, adr_Kod, adr_Miejscowosc, adr_NIP) VALUES
  (1, 1, 8, 'ALFA Handel', 'ALFA Handel Spółka z ograniczoną odpowiedzialnością', 'ul. Przemysłowa 12', '00-950', 'Warszawa', '527-100-20-31'),
  (2, 101, 1, 'Müller Maschinenbau', 'Müller Maschinenbau GmbH', 'Industriestraße 45', '80339', 'München', 'DE287456120'),
  (3, 101, 2, 'Müller Maschinenbau – magazyn', 'Müller Maschinenbau GmbH – Lager Garching', 'Lagerweg 3', '85748', 'Garching', 'DE287456120'),
  (4, 102, 1, 'Van Dijk Electronics', 'Van Dijk Electronics B.V.', 'Keizersgracht 210', '1016 DZ', 'Amsterdam', 'NL812345678B01'),
  (5, 103, 1, 'Sklárna Bohemia', 'Sklárna Bohemia s.r.o.', 'Náměstí Míru 8', '466 01', 'Jablonec nad Nisou', 'CZ25412345'),
  (6, 104, 1, 'Alimentari Rossi', 'Alimentari Rossi S.r.l.', 'Via Roma 17', '40121', 'Bologna', 'IT01234560371'),
  (7, 105, 1, 'Baltijos Mediena', 'UAB Baltijos Mediena', 'Savanorių pr. 120', 'LT-03150', 'Vilnius', 'LT100004567812'),
  (8, 106, 1, 'Kowalczyk Hurtownia', 'Hurtownia Techniczna Kowalczyk sp.j.', 'ul. Składowa 3', '05-800', 'Pruszków', '534-210-33-07');

-- Supplier addresses as printed on the invoices. Müller moved: 11 is the old address, 16 the current one.
INSERT INTO adr_historia (adrh_Id, adrh_NazwaPelna, adrh_Adres, adrh_Kod, adrh_Miejscowosc, adrh_NIP) VALUES
  (11, 'Müller Maschinenbau GmbH', 'Dachauer Straße 112', '80335', 'München', 'DE287456120'),
  (12, 'Van Dijk Electronics B.V.', 'Keizersgracht 210', '1016 DZ', 'Amsterdam', 'NL812345678B01'),
  (13, 'Sklárna Bohemia s.r.o.', 'Náměstí Míru 8', '466 01', 'Jablonec nad Nisou', 'CZ25412345'),
  (14, 'Alimentari Rossi S.r.l.', 'Via Roma 17', '40121', 'Bologna', 'IT01234560371'),
  (15, 'UAB Baltijos Mediena', 'Savanorių pr. 120', 'LT-03150', 'Vilnius', 'LT100004567812'),
  (16, 'Müller Maschinenbau GmbH', 'Industriestraße 45', '80339', 'München', 'DE287456120'),
  (17, 'Hurtownia Techniczna Kowalczyk sp.j.', 'ul. Składowa 3', '05-800', 'Pruszków', '534-210-33-07');

-- Products: some with PKWiU, some with SWW, some with neither ('' or NULL). Product 1 has a name longer than 40 characters.
INSERT INTO tw__towar (tw_Id, tw_Symbol, tw_Nazwa, tw_PKWiU, tw_SWW) VALUES
  (1, 'MM-PRZ-075', 'Przekładnia ślimakowa z silnikiem 0,75 kW, 400 V', '28.15.24.0', ''),
  (2, 'MM-LOZ-6205', 'Łożysko kulkowe 6205-2RS', '28.15.10.0', ''),
  (3, 'MM-PAS-A50', 'Pasek klinowy A50', '', '2219'),
  (4, 'MM-OLJ-5L', 'Olej przekładniowy syntetyczny 5 l', NULL, NULL),
  (5, 'MM-POR-01', 'Poradnik konserwacji maszyn (książka)', '58.11.1', ''),
  (6, 'MM-KAT', 'Katalog produktów (gratis)', '', ''),
  (7, 'NL-MOD-USBC', 'Moduł sterujący USB-C', '26.12.20.0', ''),
  (8, 'NL-KAB-10', 'Kabel zasilający 10 m', '', ''),
  (9, 'CZ-WAZ-30', 'Wazon szklany kryształowy 30 cm', '23.13.13.0', ''),
  (10, 'CZ-PAL-EUR', 'Paleta EUR (zwrotna)', NULL, NULL),
  (11, 'CZ-KIE-6', 'Kieliszki do wina, kpl. 6 szt.', '23.13.12.0', ''),
  (12, 'IT-MAK-500', 'Makaron durum spaghetti 500 g', '10.73.11.0', ''),
  (13, 'IT-OLI-1L', 'Oliwa z oliwek extra vergine 1 l', '10.41.54.0', ''),
  (14, 'IT-WIN-075', 'Wino czerwone wytrawne 0,75 l', '11.02.12.0', ''),
  (15, 'IT-KAW-1KG', 'Kawa ziarnista 1 kg', '', ''),
  (16, 'IT-POM-400', 'Pomidory krojone w puszce 400 g', '', ''),
  (17, 'DE-FRZ-10', 'Frez palcowy HSS 10 mm', '', ''),
  (18, 'DE-WIE-8', 'Wiertło do metalu 8 mm', '25.73.40.0', ''),
  (19, 'DE-IMA-200', 'Imadło ślusarskie 200 mm', '', '2851'),
  (20, 'DE-KLU-SET', 'Zestaw kluczy płaskich 6–32 mm', '', '');

-- 70 products for the long invoice FZ 5.
INSERT INTO tw__towar (tw_Id, tw_Symbol, tw_Nazwa, tw_PKWiU, tw_SWW)
WITH RECURSIVE i(k) AS (SELECT 1 UNION ALL SELECT k + 1 FROM i WHERE k < 70)
SELECT 100 + k, 'LT-LIS-' || printf('%03d', k),
       'Listwa sosnowa ' || (20 + (k % 4)*10) || 'x40 mm, dł. ' || (100 + k*5) || ' cm',
       CASE WHEN k % 3 = 0 THEN '16.10.10.0' ELSE '' END,
       CASE WHEN k % 5 = 0 THEN '2421' ELSE '' END
FROM i;

-- Invoices. n = days after 1 January of the current year (issue date), dok_DataMag one day earlier, dok_DataOtrzym = issue date.
--  1 FZ 1  EUR 4.3125 bank 1   VAT 23/8/5/0, rabat, line without product (CR/LF in ob_Opis), zero line, old supplier address
--  2 FZ 2  USD 4.0312 bank 2   (sale rate of bank 2), rabat, line without product
--  3 FZ 3  PLN 1               warehouse 2, a line with ob_Znak -1 (returned pallets), a plain note in dok_Uwagi
--  4 FZ 4  EUR 4.2980 Podtyp 2 (read through vwDokPozycjaFinalna), VAT 5/23, note left by an earlier internal invoice
--  5 FZ 5  EUR 4.2871          70 lines (more than one printed page), VAT 23/8, some rabat
--  6 FZ 6  EUR 4.2765          4 plain lines: extra costs spread by value
--  7 FZ 7  EUR 4.2890          warehouse 2, 4 plain lines with different quantities: extra costs spread by quantity
--  8 KFZ 1 EUR 4.3012 dok_Typ 5 correction of FZ 1: lines before (ob_Znak -1) and after (ob_Znak 1), negative totals
--  9 FZ 8  PLN domestic purchase (dok_RodzajOperacjiVat 0): must NOT appear in the list
INSERT INTO dok__dokument (dok_Id, dok_Typ, dok_Podtyp, dok_NrPelny, dok_NrPelnyOryg, dok_DataWyst, dok_DataMag, dok_DataOtrzym,
  dok_PlatnikId, dok_PlatnikAdreshId, dok_MagId, dok_RodzajOperacjiVat, dok_Waluta, dok_WalutaKurs, dok_WalutaIdBanku,
  dok_WartNetto, dok_WartVat, dok_WartBrutto, dok_Uwagi, dok_Tytul, dok_Podtytul)
WITH h(id, typ, podtyp, nr, oryg, n, platnik, adrh, mag, rodzaj, wal, kurs, bank, uwagi, tytul, podtytul) AS (VALUES
  (1, 1, 0, 'FZ 1',  'RE-00017',       5, 101, 11, 1, 2, 'EUR', 4.3125, 1,    '', 'Faktura', ''),
  (2, 1, 0, 'FZ 2',  'INV-2041',       9, 102, 12, 1, 2, 'USD', 4.0312, 2,    '', 'Faktura', ''),
  (3, 1, 0, 'FZ 3',  'FV 0031',       12, 103, 13, 2, 2, 'PLN', 1.0,    NULL, 'Dostawa w dwóch partiach', 'Faktura', ''),
  (4, 1, 2, 'FZ 4',  'FT 118',        15, 104, 14, 1, 2, 'EUR', 4.2980, 1,
     'Faktura wewnętrzna: 4/' || strftime('%Y', 'now') || ' | Kurs: 4.2980 | Data: ' || date('now', 'start of year', '+15 days')
     || ' | Bank: Narodowy Bank Polski | Tabela: ' || strftime('%j/A/NBP/%Y', 'now', 'start of year', '+15 days') || ' | ', 'Faktura', ''),
  (5, 1, 0, 'FZ 5',  'BM-0457',       20, 105, 15, 1, 2, 'EUR', 4.2871, 1,    '', 'Faktura', ''),
  (6, 1, 0, 'FZ 6',  'RE-00102',      26, 101, 16, 1, 2, 'EUR', 4.2765, NULL, '', 'Faktura', ''),
  (7, 1, 0, 'FZ 7',  'FT 131',        30, 104, 14, 2, 2, 'EUR', 4.2890, 1,    '', 'Faktura', ''),
  (8, 5, 0, 'KFZ 1', 'RE-K-00003',    34, 101, 11, 1, 2, 'EUR', 4.3012, 1,    '', 'Faktura korygująca',
     'Korekta do dokumentu FZ 1/' || strftime('%Y', 'now')),
  (9, 1, 0, 'FZ 8',  'FV/2231/K',     37, 106, 17, 1, 0, 'PLN', 1.0,    NULL, '', 'Faktura', ''))
SELECT id, typ, podtyp, nr || '/' || strftime('%Y', 'now'), oryg || '/' || substr(strftime('%Y', 'now'), 3),
       strftime('%Y-%m-%d 00:00:00', 'now', 'start of year', '+' || n || ' days'),
       strftime('%Y-%m-%d 00:00:00', 'now', 'start of year', '+' || (n - 1) || ' days'),
       strftime('%Y-%m-%d 00:00:00', 'now', 'start of year', '+' || n || ' days'),
       platnik, adrh, mag, rodzaj, wal, kurs, bank, 0, 0, 0, uwagi, tytul, podtytul
FROM h;

-- Lines: ob_Id = document*100 + position. VAT ids: 1 = 23%, 2 = 8%, 3 = 5%, 4 = 0%. ob_CenaWaluta in the document currency.
INSERT INTO dok_pozycja (ob_Id, ob_DokHanId, ob_TowId, ob_Znak, ob_Ilosc, ob_Jm, ob_CenaWaluta, ob_Rabat, ob_VatId, ob_Opis) VALUES
  (101, 1, 1,    1,  2, 'szt.', 1250.00,  5, 1, ''),
  (102, 1, 2,    1, 40, 'szt.',    8.35,  0, 1, ''),
  (103, 1, 3,    1, 25, 'szt.',    4.12, 10, 1, ''),
  (104, 1, 4,    1,  6, 'szt.',   18.90,  0, 2, ''),
  (105, 1, 5,    1,  3, 'szt.',   24.50,  0, 3, ''),
  (106, 1, NULL, 1,  1, 'usł.',   95.00,  0, 1, 'Transport i ubezpieczenie' || char(13,10) || 'dostawy (DAP Warszawa)'),
  (107, 1, 6,    1,  0, 'szt.',    0.00,  0, 4, ''),

  (201, 2, 7,    1, 12, 'szt.',   45.80,  0,   1, ''),
  (202, 2, 8,    1, 30, 'szt.',    6.15,  2.5, 1, ''),
  (203, 2, NULL, 1,  1, 'usł.',   25.00,  0,   1, 'Opłata za obsługę zamówienia'),

  (301, 3, 9,    1, 24, 'szt.',   89.90,  0, 1, ''),
  (302, 3, 11,   1, 15, 'kpl.',   64.00,  5, 1, ''),
  (303, 3, 10,   1,  4, 'szt.',   45.00,  0, 1, ''),
  (304, 3, 10,  -1,  2, 'szt.',   45.00,  0, 1, 'Zwrot palet z poprzedniej dostawy'),

  (401, 4, 12,   1, 120, 'szt.',   1.45,  0, 3, ''),
  (402, 4, 13,   1,  48, 'szt.',   7.90,  3, 3, ''),
  (403, 4, 14,   1,  36, 'szt.',   6.20,  0, 1, ''),
  (404, 4, 15,   1,  20, 'szt.',  14.75,  0, 1, ''),
  (405, 4, 16,   1,  96, 'szt.',   0.89,  0, 3, ''),

  (601, 6, 17,   1, 10, 'szt.',   32.40,  0, 1, ''),
  (602, 6, 18,   1, 50, 'szt.',    3.85,  0, 1, ''),
  (603, 6, 19,   1,  4, 'szt.',   96.00,  0, 1, ''),
  (604, 6, 20,   1,  8, 'kpl.',   57.25,  0, 1, ''),

  (701, 7, 12,   1,  20, 'szt.',  14.00,  0, 3, ''),
  (702, 7, 13,   1,   6, 'szt.',  78.00,  0, 3, ''),
  (703, 7, 16,   1,  14, 'szt.',   8.50,  0, 3, ''),
  (704, 7, 14,   1,   3, 'szt.',  48.80,  0, 1, ''),

  (801, 8, 2,   -1, 40, 'szt.',    8.35,  0, 1, ''),
  (802, 8, 2,    1, 36, 'szt.',    8.35,  0, 1, ''),
  (803, 8, 3,   -1, 25, 'szt.',    4.12, 10, 1, ''),
  (804, 8, 3,    1, 25, 'szt.',    3.90, 10, 1, ''),

  (901, 9, 17,   1,  5, 'szt.',  120.00,  0, 1, '');

-- FZ 5: 70 lines.
INSERT INTO dok_pozycja (ob_Id, ob_DokHanId, ob_TowId, ob_Znak, ob_Ilosc, ob_Jm, ob_CenaWaluta, ob_Rabat, ob_VatId, ob_Opis)
WITH RECURSIVE i(k) AS (SELECT 1 UNION ALL SELECT k + 1 FROM i WHERE k < 70)
SELECT 500 + k, 5, 100 + k, 1, (k*7) % 40 + 1, 'szt.', round(1.20 + ((k*37) % 100)/10.0, 2),
       CASE WHEN k % 7 = 0 THEN 3 ELSE 0 END, CASE WHEN k % 10 = 0 THEN 2 ELSE 1 END, ''
FROM i;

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
