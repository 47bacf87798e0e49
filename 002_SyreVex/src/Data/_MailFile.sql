-- _MailFile.mdb in the work folder, without which SyreVex ends at start (PF_SETTING_GET): the postal dictionary
-- (YBNO_ALL, postcode to address; SYANM holds the company of an office postcode), the shipping companies' sorting
-- tables (YBNO_SHIP), the post offices for sorting (YBNO_KESO), the postage (POSTAGE, POSTAGEDATE) and the date of
-- the dictionary (_Date), all empty: the postal update fills them. PPTable, PPPrinter and PPImg00001 are the slip
-- layout a new database copies (Drprogres.DropNew): ImgDataNo of a field item is the item number picked for the imported
-- column (3 = 住所1), renumbered to the new field on copy.

CREATE TABLE YBNO_ALL (YBID INTEGER PRIMARY KEY AUTOINCREMENT, YBNO VARCHAR(7), JISCD VARCHAR(10), ADR1 VARCHAR(10),
 ADR2 VARCHAR(50), ADR3 VARCHAR(255), ADR4 VARCHAR(255), Fadr VARCHAR(255), SYANM VARCHAR(255));
CREATE TABLE YBNO_SHIP (SHIPCOMPANY VARCHAR(50), SHIPTABLE VARCHAR(50), SHIPORDER INTEGER);
CREATE TABLE YBNO_KESO (PostDigit2 VARCHAR(2), Todofuken VARCHAR(10), PostOffice VARCHAR(50));
CREATE TABLE POSTAGE (MailSize VARCHAR(50), MailWeight INTEGER, Quantity INTEGER, UnitPrice DOUBLE, DiscountName VARCHAR(50),
 DiscountTerms1 VARCHAR(255), BarCode VARCHAR(50), DeliveryTimes VARCHAR(50), Submissions VARCHAR(50));
CREATE TABLE POSTAGEDATE (UpdateDate DATETIME);
CREATE TABLE _Date (ID INTEGER PRIMARY KEY AUTOINCREMENT, _Up DateTime);

CREATE TABLE PPTable (ID INTEGER PRIMARY KEY AUTOINCREMENT, FormNo SHORT, FormName VARCHAR(50), FormPcnt INTEGER DEFAULT 0,
 FormUpdate BIT DEFAULT 0, Renban VARCHAR(20), RepNns INTEGER DEFAULT 0, LstKbn INTEGER DEFAULT 0, NextPrintNo INTEGER DEFAULT 0,
 NextPrintCheck BIT DEFAULT 0, UpdateName NVARCHAR(50) NULL, Class VARCHAR(10) DEFAULT '1234567890', Required NVARCHAR(250) NULL,
 Invisible bit Default 0, LinkageSetting Long Default 0, OutputPrinter Bit Default -1);
CREATE TABLE PPPrinter (ID INTEGER PRIMARY KEY AUTOINCREMENT, PFormNo SHORT, PFormName VARCHAR(50), SettingNo INTEGER,
 PrinterName VARCHAR(255), PaperName VARCHAR(255), SourceName VARCHAR(255), MarginTop Single Default 0, MarginLeft SINGLE DEFAULT 0,
 Landscape BYTE DEFAULT 0, PaperHeight SINGLE DEFAULT 0, PaperWidht SINGLE DEFAULT 0, ImpositionVartical INTEGER DEFAULT 1,
 ImpositionHorizontal INTEGER DEFAULT 1, LabelSizeHeight SINGLE DEFAULT 0, LabelSizeWidth SINGLE DEFAULT 0,
 SpacingVartical SINGLE DEFAULT 0, SpacingHorizontal SINGLE DEFAULT 0, Rotation INTEGER DEFAULT 0, DefaultCheck BIT DEFAULT 0,
 GridLine SINGLE DEFAULT 10, ImpositionCourse BYTE DEFAULT 0, Kushizashi BIT DEFAULT 0, Kumisu INTEGER DEFAULT 1,
 DriverData LONGBINARY Null, UserName NVARCHAR(255) NULL);
CREATE TABLE PPImg00001 (ImgSect INTEGER DEFAULT 0, ImgTop SINGLE DEFAULT 0, ImgLeft SINGLE DEFAULT 0, ImgHeight SINGLE DEFAULT 0,
 ImgWidth SINGLE DEFAULT 0, ImgFontName VARCHAR(255), ImgFontSize SINGLE DEFAULT 0, ImgType INTEGER DEFAULT 0,
 ImgDataNo INTEGER DEFAULT 0, ImgLine INTEGER DEFAULT 0, ImgAlign BYTE DEFAULT 0, ImgHenpei INTEGER DEFAULT 0,
 ImgKakudo INTEGER DEFAULT 0, ImgBold BIT DEFAULT 0, ImgText VARCHAR(255), ImgColor INTEGER DEFAULT 0, ImgPich SINGLE DEFAULT 0,
 ImgHuka VARCHAR(255), ImgSiki VARCHAR(255), ImgBarType BYTE DEFAULT 0, ImgBarHeight SINGLE DEFAULT 0,
 ImgBarElementWidth SINGLE DEFAULT 0, ImgBarBlackRatio INTEGER DEFAULT 0, ImgBarWidth SINGLE DEFAULT 0,
 ImgBarBarRatio SINGLE DEFAULT 0, ImgBarCharGap SINGLE DEFAULT 0, ImgBarRotate BYTE DEFAULT 0, ImgBarCheckSet BYTE DEFAULT 0,
 ImgBarMessageSet BYTE DEFAULT 0, ImgBarCharHeight SINGLE DEFAULT 0, ImgBarCharWidth SINGLE DEFAULT 0, ImgBamsft BYTE DEFAULT 0,
 ImgBarCode128Start BYTE DEFAULT 0, ImgBarItfShowBearer BYTE DEFAULT 0, ImgBarNw7Checksum BYTE DEFAULT 0,
 ImgBarFlatHeight BYTE DEFAULT 0, ImgBarStartStop VARCHAR(10), ImgBarYubinPoint INTEGER DEFAULT 0, ImgBarQRModel BYTE DEFAULT 0,
 ImgBarQRVersion BYTE DEFAULT 0, ImgBarQRLevel BYTE DEFAULT 0, ImgBarQRMask BYTE DEFAULT 0, ImgFormat VARCHAR(50),
 ImgItalic BIT DEFAULT 0, ImgUnderL BIT DEFAULT 0, ImgStrike BIT DEFAULT 0, ImgBmpFile VARCHAR(255), ImgBmpHeight SINGLE DEFAULT 0,
 ImgBmpWidth SINGLE DEFAULT 0, ImgAutoSet BYTE DEFAULT 0, ImgAutoWidth SINGLE DEFAULT 0, ImgAutoLines SINGLE DEFAULT 0,
 ImgAutoBegin VARCHAR(50), ImgGraphicType BYTE DEFAULT 0, ImgGraphicFill BYTE DEFAULT 0, ImgGraphicLine SINGLE DEFAULT 0,
 ImgGraphicColor INTEGER DEFAULT 0, ImgGraphicSlope BYTE DEFAULT 0, ImgZOrder INTEGER DEFAULT 0, ImgLock BIT DEFAULT 0,
 ImgTransparent BIT DEFAULT 0, AutoNo INTEGER PRIMARY KEY AUTOINCREMENT);

-- Form 1: a fixed text (ImgType 0, copied as it is) over address 1 (ImgType 1, ImgDataNo 3).
INSERT INTO PPTable (FormNo, FormName, FormPcnt) VALUES (1, '伝票', 1);
-- DriverData holds a printer's DEVMODE, which only Windows makes; one byte stands for it, so that the print menu
-- goes on to the printer, paper and size named in the row.
INSERT INTO PPPrinter (PFormNo, PFormName, SettingNo, PrinterName, PaperName, PaperHeight, PaperWidht, DefaultCheck, DriverData)
 VALUES (1, '伝票', 1, 'PDF', 'A4', 297, 210, -1, X'00');
INSERT INTO PPImg00001 (ImgTop, ImgLeft, ImgHeight, ImgWidth, ImgFontName, ImgFontSize, ImgType, ImgDataNo, ImgHenpei, ImgText, ImgColor, ImgZOrder)
 VALUES (20, 20, 8, 60, 'Noto Sans CJK JP', 14, 0, 0, 100, 'お届け先', -16777216, 0),
        (32, 20, 8, 120, 'Noto Sans CJK JP', 12, 1, 3, 100, '住所1', -16777216, 1);
