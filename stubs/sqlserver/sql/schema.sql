-- Demo data for the SQL Server stand-in: tables and the view of a Subiekt GT company database (only what the program reads).
-- SQL Server type names (the server maps them to SQLite affinity). Ids int, flags bit, dates datetime 'YYYY-MM-DD HH:MM:SS'.
-- No semicolon may appear inside a literal or a comment: the file is split on it.

-- Extended properties of the database (the server turns ::fn_listextendedproperty(NULL,...) into this table).
CREATE TABLE fn_listextendedproperty (
  name  nvarchar(128) NOT NULL,
  value nvarchar(255)
);

-- Company data (one row) and the warehouse / currency / bank / VAT dictionaries.
CREATE TABLE pd__podmiot (
  pd_licEmail        nvarchar(100),
  pd_NIPUE           varchar(20),
  pd_TypKsiegowosci  int
);

CREATE TABLE sl_magazyn (
  mag_Id      int NOT NULL PRIMARY KEY,
  mag_Nazwa   nvarchar(50),
  mag_Symbol  varchar(10),
  mag_Glowny  bit
);

CREATE TABLE sl_waluta (
  wl_Symbol   varchar(3) NOT NULL PRIMARY KEY,
  wl_Aktywna  bit
);

CREATE TABLE sl_WalutaBank (
  wbn_ID          int NOT NULL PRIMARY KEY,
  wbn_Nazwa       nvarchar(50),
  wbn_Podstawowy  bit
);

CREATE TABLE sl_WalutaTabelaKursow (
  wtk_ID       int NOT NULL PRIMARY KEY,
  wtk_IdBanku  int,
  wtk_Symbol   varchar(30)
);

CREATE TABLE sl_WalutaKurs (
  wk_IdTabeli  int NOT NULL,
  wk_Data      datetime,
  wk_Symbol    varchar(3) NOT NULL,
  wk_Sredni    money,
  wk_Zakup     money,
  wk_Sprzedaz  money
);

CREATE TABLE sl_stawkavat (
  vat_Id      int NOT NULL PRIMARY KEY,
  vat_Nazwa   nvarchar(20),
  vat_Symbol  varchar(5),
  vat_Stawka  money
);

-- Operators: uz_Haslo is the lowercase hex SHA-256 of the password (NULL = no password).
CREATE TABLE pd_uzytkownik (
  uz_Id        int NOT NULL PRIMARY KEY,
  uz_Imie      nvarchar(30),
  uz_Nazwisko  nvarchar(50),
  uz_Haslo     varchar(64),
  uz_Status    int
);

-- Products.
CREATE TABLE tw__towar (
  tw_Id      int NOT NULL PRIMARY KEY,
  tw_Symbol  varchar(20),
  tw_Nazwa   nvarchar(50),
  tw_PKWiU   varchar(20),
  tw_SWW     varchar(20)
);

-- Addresses: adr_TypAdresu 8 = the company itself (adr_Id 1), 1 = main address of a contractor (adr_IdObiektu = contractor id).
CREATE TABLE adr__Ewid (
  adr_Id           int NOT NULL PRIMARY KEY,
  adr_IdObiektu    int,
  adr_TypAdresu    int,
  adr_Nazwa        nvarchar(50),
  adr_NazwaPelna   nvarchar(255),
  adr_Adres        nvarchar(60),
  adr_Kod          varchar(10),
  adr_Miejscowosc  nvarchar(40),
  adr_NIP          varchar(20)
);

-- Contractor address as it was on a document (dok_PlatnikAdreshId).
CREATE TABLE adr_historia (
  adrh_Id           int NOT NULL PRIMARY KEY,
  adrh_NazwaPelna   nvarchar(255),
  adrh_Adres        nvarchar(60),
  adrh_Kod          varchar(10),
  adrh_Miejscowosc  nvarchar(40),
  adrh_NIP          varchar(20)
);

-- Documents. dok_WalutaKurs = PLN for 1 unit of dok_Waluta, totals in PLN.
CREATE TABLE dok__dokument (
  dok_Id                 int NOT NULL PRIMARY KEY,
  dok_Typ                int,
  dok_Podtyp             int,
  dok_NrPelny            varchar(30),
  dok_NrPelnyOryg        varchar(30),
  dok_DataWyst           datetime,
  dok_DataMag            datetime,
  dok_DataOtrzym         datetime,
  dok_PlatnikId          int,
  dok_PlatnikAdreshId    int,
  dok_MagId              int,
  dok_RodzajOperacjiVat  int,
  dok_Waluta             varchar(3),
  dok_WalutaKurs         decimal(10,4),
  dok_WalutaIdBanku      int,
  dok_WartNetto          money,
  dok_WartVat            money,
  dok_WartBrutto         money,
  dok_Uwagi              nvarchar(500),
  dok_Tytul              nvarchar(50),
  dok_Podtytul           nvarchar(100)
);

-- Document lines. ob_CenaWaluta: unit net price in the document currency before discount, ob_Rabat in %,
-- ob_CenaNetto / ob_Wart*: PLN after discount, ob_Znak 1 or -1 (a line that reduces the document).
CREATE TABLE dok_pozycja (
  ob_Id          int NOT NULL PRIMARY KEY,
  ob_DokHanId    int NOT NULL,
  ob_TowId       int,
  ob_Znak        smallint,
  ob_Ilosc       decimal(12,4),
  ob_IloscMag    decimal(12,4),
  ob_Jm          nvarchar(10),
  ob_CenaWaluta  money,
  ob_CenaNetto   money,
  ob_Rabat       decimal(6,2),
  ob_VatId       int,
  ob_VatProc     money,
  ob_WartNetto   money,
  ob_WartVat     money,
  ob_WartBrutto  money,
  ob_Opis        nvarchar(255)
);

-- VAT summary of a document, one row per rate.
CREATE TABLE dok_Vat (
  vt_DokId     int NOT NULL,
  vt_VatId     int NOT NULL,
  vt_WartNetto money,
  vt_WartVat   money
);

-- Printout header: wy_wzDomyslny (wzd_Typ 111) -> wy_wzorzec -> wy_naglowek (wngl_TypNaglowka 1).
CREATE TABLE wy_wzDomyslny (
  wzd_Typ             int,
  wzd_NazwaKomputera  nvarchar(50),
  wzd_WzorzecId       int
);

CREATE TABLE wy_wzorzec (
  wzw_Id                 int NOT NULL PRIMARY KEY,
  wzw_NaglowekRaportuId  int
);

CREATE TABLE wy_naglowek (
  wngl_Id           int NOT NULL PRIMARY KEY,
  wngl_TypNaglowka  int,
  wngl_Nazwa        nvarchar(50),
  wngl_Tresc        nvarchar(1000)
);

-- Final state of the lines. Deliberately without ob_Opis and ob_VatId: the program joins this view with
-- dok_pozycja and names those two bare, so they must exist in dok_pozycja only.
CREATE VIEW vwDokPozycjaFinalna AS
SELECT ob_Id, ob_DokHanId, ob_TowId, ob_Znak, ob_IloscMag, ob_Jm, ob_CenaNetto, ob_CenaWaluta, ob_Rabat, ob_VatProc
FROM dok_pozycja;
