-- 楽送.mdb beside the exe: the template copied for every new address database (Drprogres.DropNew Sretdropfilewrite,
-- MiteNor's Convert). It holds the tables the code reads without creating; the data tables (DMData, DHData,
-- DRData, DWData, DYData, DigitData and their Lines) are made by the job that copies it. An Access file is a
-- SQLite file behind the Access stand-in (stubs/OleDb): columns are declared with the Jet type names, True is -1.
-- VERSION_INFO 101.0246 is the last step of PS_VERUP, so a new database opens without upgrades.

CREATE TABLE SSSetting (DataName VARCHAR(50), DATANO_COUNT INTEGER, WORKNO_COUNT INTEGER, LAYOUT_FIELD VARCHAR(10),
 PRINT_FIELD VARCHAR(10), DA_NO_FIELD VARCHAR(10), VERSION_INFO DOUBLE, DA_CD_FIELD VARCHAR(10), DBLTABLE_LINE INTEGER,
 DBL_DSPY INTEGER, DBL_DSPX INTEGER, CONNECT_COUNT INTEGER, FIND_SET INTEGER, SORT_SET VARCHAR(255), PrintDateField VARCHAR(10),
 PrintCountField VARCHAR(10), AutoNo INTEGER PRIMARY KEY AUTOINCREMENT);
INSERT INTO SSSetting (DATANO_COUNT, WORKNO_COUNT, VERSION_INFO, DBLTABLE_LINE, DBL_DSPY, DBL_DSPX, CONNECT_COUNT, FIND_SET)
 VALUES (1, 1, 101.0246, 0, 0, 0, 0, 0);

CREATE TABLE SMMask (F_No INTEGER, F_Name VARCHAR(50), F_Type VARCHAR(10), F_Leng SHORT, F_Ime VARCHAR(10), F_Def VARCHAR(255),
 F_InputMask VARCHAR(50), F_Setting VARCHAR(255), F_Section BIT DEFAULT 0, F_Find VARCHAR(10), F_Dnp BIT DEFAULT 0,
 F_Overlap BIT DEFAULT 0, F_Simplicity NVARCHAR(10), F_OldNo INTEGER, F_OldDnp BIT, F_OldType VARCHAR(10));
CREATE TABLE SMKeisan (SumID INTEGER PRIMARY KEY AUTOINCREMENT, Siki VARCHAR(255), Keka VARCHAR(255), RecCk BIT DEFAULT 0);
CREATE TABLE SMCARDFORM (CtlType INTEGER DEFAULT 0, CtlText VARCHAR(255), CtlDataNo INTEGER, CtlLeft SINGLE, CtlTop SINGLE,
 CtlWidth SINGLE, CtlHeight SINGLE, CtlFontName VARCHAR(255), CtlFontSize SINGLE, CtlFontBold BIT, CtlFontItalic BIT,
 CtlFontStrike BIT, CtlFontUnderLine BIT, CtlForeColor INTEGER, CtlBackColor INTEGER, CtlBorderColor INTEGER,
 CtlBorderWidth SINGLE, CtlAlign INTEGER, CtlTabIndex INTEGER, CtlMaxDigit INTEGER, CtlMultiLineDigit INTEGER,
 CtlMultiLineLine INTEGER, CtlGridColumnWidth VARCHAR(255), CtlGridRowHeight SINGLE, CtlGridWindowLeft SINGLE,
 CtlGridWindowTop SINGLE, CtlGridFontName VARCHAR(255), CtlGridFontSize SINGLE, CtlReferenceLeft SINGLE, CtlReferenceTop SINGLE,
 CtlReferenceWidth SINGLE, CtlReferenceHeight SINGLE, CtlReferenceFontName VARCHAR(255), CtlReferenceFontSize SINGLE,
 AutoNo INTEGER PRIMARY KEY AUTOINCREMENT);
CREATE TABLE SMOutsideData (ID INTEGER PRIMARY KEY AUTOINCREMENT, OutsideNo INTEGER, OutsideName VARCHAR(50),
 OutsideFields VARCHAR(255), OutsideSQL VARCHAR(255));
-- The data counters D連番1-10 (print items 301-310).
CREATE TABLE SMDtCnt (DtNo INTEGER PRIMARY KEY, DtCnt INTEGER DEFAULT 1, DtMin INTEGER DEFAULT 1, DtMax INTEGER DEFAULT 0);
INSERT INTO SMDtCnt (DtNo) VALUES (1), (2), (3), (4), (5), (6), (7), (8), (9), (10);

CREATE TABLE SWInOut (ID INTEGER PRIMARY KEY AUTOINCREMENT, MenuRet VARCHAR(20), InOutNo INTEGER, InOutName VARCHAR(50),
 InOutType VARCHAR(10), DefaultCheck BIT DEFAULT 0, InOutFile VARCHAR(255), InOutSheet VARCHAR(255), InOutHeader BIT DEFAULT 0,
 InOutDNoAdd BIT DEFAULT 0, InOutFileDelete BIT DEFAULT 0, InOutFieldset VARCHAR(10), InOutMatch VARCHAR(50),
 InOutBlankLine BIT DEFAULT 0, InOutSpaceCut BIT DEFAULT 0, InOutDigitCut BIT DEFAULT 0, InOutFieldCut BIT DEFAULT 0,
 InOutNotQuotation BIT DEFAULT 0, InOutPrintNoZeroPad NVARCHAR(2) DEFAULT '', InOutFileType NVARCHAR(5) DEFAULT '',
 InOutKugiriMoji NVARCHAR(5) DEFAULT '', InOutQuotation NVARCHAR(10) DEFAULT '', InOutEncode NVARCHAR(10) DEFAULT '');
CREATE TABLE SWInOutList (ID INTEGER PRIMARY KEY AUTOINCREMENT, MenuRet VARCHAR(20), InOutNo INTEGER, InOutOrder INTEGER,
 InOutDsp VARCHAR(50), InOutName VARCHAR(50), InOutType VARCHAR(10), InOutLines LONG, InOutLeng INTEGER);
CREATE TABLE SWControlLocation (CtlName VARCHAR(50), CtlTop INTEGER, CtlHeight INTEGER, CtlBottom INTEGER, CtlLeft INTEGER,
 CtlWidth INTEGER, CtlRight INTEGER);
CREATE TABLE SWDataLinkage (ID INTEGER PRIMARY KEY AUTOINCREMENT, LinkageNo Long Null Default 0, LinkageName NvarChar(255) Null,
 LinkagePath NvarChar(255) Null, LinkageTimeStamp Byte Null Default 0, LinkageType Byte Null Default 0,
 LinkageFieldDelimiter Byte Null Default 0, LinkageTextDelimiter Byte Null Default 0, LinkageHeader Byte Null Default 0,
 LinkageWriting Byte Null Default 0, LinkageComment NvarChar(255) Null, LinkageCode Byte Null Default 0,
 LinkageAlertTime Single DEFAULT 0, LinkageTimeStampField Long DEFAULT -1);
CREATE TABLE SWDataLinkageField (ID INTEGER PRIMARY KEY AUTOINCREMENT, LinkageNo Long Null Default 0, LinkageOrder Long Null Default 0,
 LinkageField NvarChar(255) Null, LinkageCharacter Byte Null Default 1, LinkageFullHalf Byte Null Default 0,
 LinkageDigit Long Null Default 0, LinkageType Byte Null Default 0, LinkageValue NvarChar(255) Null);
CREATE TABLE UserCondition (ID INTEGER PRIMARY KEY AUTOINCREMENT, MenuRet NVARCHAR(20) NULL, SelectNo Integer Null,
 SelectTitle Nvarchar(50) Null, DefaultCheck BIT DEFAULT 0, Conditions Nvarchar(30) Null,
 ItemNo1 Integer Null, SelectWord1 Nvarchar(255) Null, Operator1 Nvarchar(30) Null,
 ItemNo2 Integer Null, SelectWord2 Nvarchar(255) Null, Operator2 Nvarchar(30) Null,
 ItemNo3 Integer Null, SelectWord3 Nvarchar(255) Null, Operator3 Nvarchar(30) Null,
 ItemNo4 Integer Null, SelectWord4 Nvarchar(255) Null, Operator4 Nvarchar(30) Null,
 ItemNo5 Integer Null, SelectWord5 Nvarchar(255) Null, Operator5 Nvarchar(30) Null,
 ItemNo6 Integer Null, SelectWord6 Nvarchar(255) Null, Operator6 Nvarchar(30) Null,
 ItemNo7 Integer Null, SelectWord7 Nvarchar(255) Null, Operator7 Nvarchar(30) Null,
 ItemNo8 Integer Null, SelectWord8 Nvarchar(255) Null, Operator8 Nvarchar(30) Null,
 ItemNo9 Integer Null, SelectWord9 Nvarchar(255) Null, Operator9 Nvarchar(30) Null,
 ItemNo10 Integer Null, SelectWord10 Nvarchar(255) Null, Operator10 Nvarchar(30) Null,
 UserName Nvarchar(255) Null, OrderBy Nvarchar(255) Null);

-- Slip layouts: PPTable (one row a form), PPPrinter (its printer settings), PPImg (the empty item table a new form
-- copies, AutoNo last as DsPrintFormNew adds it) and PPImg<FormNo 00000> (the items of a form). The list layouts are the
-- same in PLTable, PLPrinter and PLImg, with the section heights, groups and totals. Printer "PDF" is the CUPS
-- PDF queue, paper A4 in millimetres; sections 1 and 7 of a list are the page head and the details.
CREATE TABLE PPTable (ID INTEGER PRIMARY KEY AUTOINCREMENT, FormNo SHORT, FormName VARCHAR(50), FormPcnt INTEGER DEFAULT 0,
 FormUpdate BIT DEFAULT 0, Renban VARCHAR(20), RepNns INTEGER DEFAULT 0, LstKbn INTEGER DEFAULT 0, NextPrintNo INTEGER DEFAULT 0,
 NextPrintCheck BIT DEFAULT 0, UpdateName NVARCHAR(50) NULL, Class VARCHAR(10) DEFAULT '1234567890', Required NVARCHAR(250) NULL,
 Invisible bit Default 0, LinkageSetting Long Default 0, OutputPrinter Bit Default -1);
CREATE TABLE PLTable (ID INTEGER PRIMARY KEY AUTOINCREMENT, FormNo SHORT, FormName VARCHAR(50), FormPcnt INTEGER DEFAULT 0,
 FormUpdate BIT DEFAULT 0, Renban VARCHAR(20), RepNns INTEGER DEFAULT 0, LstKbn INTEGER DEFAULT 0, Class VARCHAR(10) DEFAULT '1234567890',
 AllHead Single Default 0, AllFoot Single Default 0, PageHead Single Default 0, PageFoot Single Default 0,
 Group1Head Single Default 0, Group1Foot Single Default 0, Group2Head Single Default 0, Group2Foot Single Default 0,
 Group3Head Single Default 0, Group3Foot Single Default 0, Group4Head Single Default 0, Group4Foot Single Default 0,
 Group5Head Single Default 0, Group5Foot Single Default 0, Details Single Default 0,
 Group1Item INTEGER DEFAULT -1, Group1Page BIT DEFAULT 0, Group2Item INTEGER DEFAULT -1, Group2Page BIT DEFAULT 0,
 Group3Item INTEGER DEFAULT -1, Group3Page BIT DEFAULT 0, Group4Item INTEGER DEFAULT -1, Group4Page BIT DEFAULT 0,
 Group5Item INTEGER DEFAULT -1, Group5Page BIT DEFAULT 0, TotalItem1 INTEGER DEFAULT 0, TotalItem2 INTEGER DEFAULT 0,
 TotalItem3 INTEGER DEFAULT 0, TotalItem4 INTEGER DEFAULT 0, TotalItem5 INTEGER DEFAULT 0, NextPrintNo INTEGER DEFAULT 0,
 NextPrintCheck Bit DEFAULT 0, UpdateName NVARCHAR(50) NULL, Required NVARCHAR(250) NULL, Invisible bit Default 0,
 LinkageSetting Long Default 0, OutputPrinter Bit Default -1);
CREATE TABLE PPPrinter (ID INTEGER PRIMARY KEY AUTOINCREMENT, PFormNo SHORT, PFormName VARCHAR(50), SettingNo INTEGER,
 PrinterName VARCHAR(255), PaperName VARCHAR(255), SourceName VARCHAR(255), MarginTop Single Default 0, MarginLeft SINGLE DEFAULT 0,
 Landscape BYTE DEFAULT 0, PaperHeight SINGLE DEFAULT 0, PaperWidht SINGLE DEFAULT 0, ImpositionVartical INTEGER DEFAULT 1,
 ImpositionHorizontal INTEGER DEFAULT 1, LabelSizeHeight SINGLE DEFAULT 0, LabelSizeWidth SINGLE DEFAULT 0,
 SpacingVartical SINGLE DEFAULT 0, SpacingHorizontal SINGLE DEFAULT 0, Rotation INTEGER DEFAULT 0, DefaultCheck BIT DEFAULT 0,
 GridLine SINGLE DEFAULT 10, ImpositionCourse BYTE DEFAULT 0, Kushizashi BIT DEFAULT 0, Kumisu INTEGER DEFAULT 1,
 DriverData LONGBINARY Null, UserName NVARCHAR(255) NULL);
CREATE TABLE PLPrinter (ID INTEGER PRIMARY KEY AUTOINCREMENT, PFormNo SHORT, PFormName VARCHAR(50), SettingNo INTEGER,
 PrinterName VARCHAR(255), PaperName VARCHAR(255), SourceName VARCHAR(255), MarginTop Single Default 0, MarginLeft SINGLE DEFAULT 0,
 Landscape BYTE DEFAULT 0, PaperHeight SINGLE DEFAULT 0, PaperWidht SINGLE DEFAULT 0, ImpositionVartical INTEGER DEFAULT 1,
 ImpositionHorizontal INTEGER DEFAULT 1, LabelSizeHeight SINGLE DEFAULT 0, LabelSizeWidth SINGLE DEFAULT 0,
 SpacingVartical SINGLE DEFAULT 0, SpacingHorizontal SINGLE DEFAULT 0, Rotation INTEGER DEFAULT 0, DefaultCheck BIT DEFAULT 0,
 GridLine SINGLE DEFAULT 10, ImpositionCourse BYTE DEFAULT 0, Kushizashi BIT DEFAULT 0, Kumisu INTEGER DEFAULT 1,
 DriverData LONGBINARY Null, UserName NVARCHAR(255) NULL);
CREATE TABLE PPImg (ImgSect INTEGER DEFAULT 0, ImgTop SINGLE DEFAULT 0, ImgLeft SINGLE DEFAULT 0, ImgHeight SINGLE DEFAULT 0,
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
CREATE TABLE PLImg (ImgSect INTEGER DEFAULT 0, ImgTop SINGLE DEFAULT 0, ImgLeft SINGLE DEFAULT 0, ImgHeight SINGLE DEFAULT 0,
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

