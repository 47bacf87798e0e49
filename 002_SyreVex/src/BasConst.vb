Imports System.Data.OleDb

''' <summary>
''' SyreVex's part of BasConst: its globals, structures, enums and XML name constants. The part it
''' shares with MiteNor (connections, PD_SYSTEM_SETTING's first fields, CL_COMBOCOLUMN) is in
''' 003_MiteNor/src/basConst.vb.
''' </summary>
Partial Module BasConst

    ''' <summary>
    ''' PS_DEFAULTUPDATESQL_LINE reads sMenuRet from this to pick its target table. The menu code
    ''' "MS0601" sends line defaults to DSDataLines, and any other value sends them to DWDataLines,
    ''' so the menu code must be set before that call.
    ''' </summary>
    Public PD_SYORI As T_SYORI
    Public PD_AUTORUN_SETTING As T_AUTORUN_SETTING
    ''' <summary>
    ''' PS_CARDDEFAULT uses the integer Tag of each direct child of the card form as an index into
    ''' PD_CARD_CONTROL, so the array must reach the highest such Tag. An index past its end throws
    ''' inside that loop's Try, and the control is quietly skipped. Each element is a structure, so
    ''' copying PD_CARD_CONTROL(n) into a local makes a separate copy, and edits to that copy do not
    ''' reach the array.
    ''' </summary>
    Public PD_CARD_CONTROL(), PD_ORIG_CONTROL() As PC_FORMCONTROL_CONTEXT
    Public PD_PRINTIMAGE_SET As PC_PRINTIMAGE_CONTEXT

    ''' <summary>
    ''' These are module-level fields, so there is one object of each for the whole program, and
    ''' assigning a new one replaces it for every caller.
    ''' </summary>
    Public PD_adapter_WORK, PDADAPTER_HOJYO, PDADAPTER_POST, PDADAPTER_LINES, PDADAPTER_DATA As OleDbDataAdapter
    Public PDADAPTER_RESERVE, PDADAPTER_LIST, PD_ADAPTER_PRINT As OleDbDataAdapter
    Public PDCONNECTION_PJOB As OleDbConnection
    Public PDCOMMAND_PJOB As OleDbCommand
    ''' <summary>
    ''' An OleDbCommandBuilder generates the insert, update and delete commands of the adapter it is
    ''' bound to from that adapter's select command. Updates and deletes made this way need a key or
    ''' unique column in the selected table.
    ''' </summary>
    Public PDCOMMANDBUILDER_DATA As OleDbCommandBuilder
    ' The prData/No_Mdb codes of basOledb that Drprogres' work-number and section runs pass.
    Public Const giNM As Byte = 0
    Public Const giGR As Byte = 1

    Public PD_DATATABLE_DATA, PD_DATATABLE_WORK, PD_DATATABLE_PRINT, PD_DATATABLE_LINES As DataTable
    ''' <summary>
    ''' PD_DATATABLE_MASKBAS holds one row per header field, with at least the columns F_Def,
    ''' F_Type, F_Section and F_No. PS_CARDDEFAULT and PS_DEFAULTUPDATESQL read rows 0 through
    ''' basMask.Pb_MaskBasRow, so the table must be filled and hold that many rows before either
    ''' runs.
    ''' </summary>
    Public PD_DATATABLE_MASKALL, PD_DATATABLE_MASKBAS, PD_DATATABLE_POST As DataTable
    ''' <summary>
    ''' PD_DATATABLE_MASKDBL is the line-field counterpart, read by the line default updates over
    ''' rows 0 through basMask.Pb_MaskLinRow with the same four columns.
    ''' </summary>
    Public PD_DATATABLE_MASKDBL, PD_DATATABLE_SECTIONSET, PD_DATATABLE_COPY As DataTable
    Public PD_DATATABLE_OUTSIDE, PD_DATATABLE_OUTLINK, PD_DATATABLE_PRINTMENU As DataTable
    Public PD_DATATABLE_HOJYO, PD_DATATABLE_LIST, PD_DATATABLE_RESERVE As DataTable
    Public PD_DATALINE_PRINT, PD_DATATABLE_NINUSHI, PD_DATATABLE_POSTBAR As DataTable
    Public PD_DATATABLE_MEMO, PD_DATATABLE_ALLINPUT, PD_DATATABLE_SYSTEM As DataTable
    Public PD_DATATABLE_CALCU, PD_DATATABLE_FORM, PD_DATATABLE_DATACLEAN As DataTable
    Public PD_DATATABLE_OUTSIDETBL As DataTable
    Public PD_DATAROW_PRINT, PD_ROWFORMAT As DataRow
    Public PD_ROWOVERLAP() As DataRow

    ' Column indexes of the layout (PPImg) and print rows, set at run time (PS_PRINTFORMATFIELDID,
    ' PS_PRINTFIELDID and the print menus).
    Public PD_IMAGEDATA_GRAPHICSLOPE, PD_IMAGEDATA_HEIGHT, PD_IMAGEDATA_WIDTH As Integer
    Public PD_IMAGEDATAwFont, PD_IMAGEDATAwDigit, PD_IMAGEDATAwCtlObj, PD_IMAGEDATA_TYPE As Integer
    Public PD_IMAGEDATA_TOP, PD_IMAGEDATA_LEFT, PD_IMAGEDATA_GRAPHICLINE As Integer
    Public PD_IMAGEDATA_KAKUDO, PD_IMAGEDATA_TEXT, PD_IMAGEDATA_PICH, PD_IMAGEDATA_ALIGN As Integer
    Public PD_IMAGEDATA_GRAPHICTYPE, PD_IMAGEDATA_SIKI, PD_IMAGEDATA_DATANO As Integer
    Public PD_IMAGEDATAwCtlTop, PD_IMAGEDATA_AUTOWIDTH, PD_IMAGEDATAwCtlLeft As Integer
    Public PD_IMAGEDATAwStringBegin, PD_IMAGEDATAwStringEnd, PD_IMAGEDATA_AUTOSET As Integer
    Public PD_IMAGEDATAwCtlHeight, PD_IMAGEDATAwCtlWidth, PD_IMAGEDATAwFontColor As Integer
    Public PD_IMAGEDATA_SECTION, PD_IMAGEDATA_BITMAPFILE, PD_IMAGEDATA_SCALING As Integer
    Public PD_IMAGEDATA_LINENO, PD_IMAGEDATA_BITMAPHEIGHT, PD_IMAGEDATA_BITMAPWIDTH As Integer
    Public PD_IMAGEDATA_AUTOLINES, PD_IMAGEDATAwCtlTag, PD_IMAGEDATAwCtlSelect As Integer
    Public PD_IMAGEDATA_BARTYPE, PD_IMAGEDATAwFieldDigit, PD_IMAGEDATA_HUKA As Integer
    Public PD_IMAGEDATA_BARHEIGHT, PD_IMAGEDATA_BARWIDTH, PD_IMAGEDATA_FONTSIZE As Integer
    Public PD_IMAGEDATA_BARCHARHEIGHT, PD_IMAGEDATA_BARELEMENTWIDTH, PD_IMAGEDATA_COLOR As Integer
    Public PD_DATAFIELD_WNO, PD_IMAGEDATA_BARMESSAGESET, PD_IMAGEDATAwCtlName As Integer
    Public PD_DATAFIELD_DNO, PD_IMAGEDATA_BARROTATET, PD_IMAGEDATA_BARCHECKSET As Integer
    Public PD_IMAGEDATA_BARFLATHEIGHT, PD_IMAGEDATA_BARCODE128START As Integer
    Public PD_IMAGEDATA_BARITFSHOWBEARER, PD_IMAGEDATA_BARNW7CHECKSUM As Integer
    Public PD_IMAGEDATA_BARQRMODEL, PD_IMAGEDATA_BARQRLEVEL, PD_IMAGEDATA_BARQRVERSION As Integer
    Public PD_IMAGEDATA_BARQRMASK, PD_IMAGEDATA_BARBLACKRATIO, PD_IMAGEDATA_BARBARRATIO As Integer
    Public PD_IMAGEDATA_BARSTARTSTOP, PD_IMAGEDATA_AUTOBEGIN, PD_IMAGEDATA_FONTBOLD As Integer
    Public PD_IMAGEDATA_FONTITALIC, PD_IMAGEDATA_FONTUNDERLINE, PD_IMAGEDATA_FONTSTRIKE As Integer
    Public PD_IMAGEDATA_FONTNAME, PD_IMAGEDATA_BARYUBINPOINT, PD_IMAGEDATA_LOCK As Integer
    Public PD_IMAGEDATA_TRANSPARENT, PD_DATAFIELD_LNO, PD_IMAGEDATA_GRAPHICCOLOR As Integer
    Public PD_IMAGEDATA_GRAPHICFILL, PD_IMAGEDATA_FORMAT, PD_IMAGEDATA_BARCHARGAP As Integer
    Public PD_IMAGEDATA_BARCHARWIDTH, PD_IMAGEDATA_ZORDER, PD_IMAGEDATAwWorkDigit As Integer
    Public PD_IMAGEDATAwCtlDelete, PD_IMAGEDATA_DUMMYCOUNT, PD_IMAGEDATA_DUMMYSET As Integer
    Public PD_DATAFIELD_NSDNO As Integer
    Public PD_FNO(), PD_NSFNO() As Integer

    Public PD_FONT_LIST, PD_FONT_CARD, PD_FONT_PRINT, PD_FONT_MENUSTRIP, PD_FONT_PMENU As Font
    Public PD_FONT_REFERENCE, PD_FONT_MENU As Font
    Public PD_FONTNOTHING As String
    Public PD_FONTARRAY As ArrayList

    ' The selection mark of the layout editors: a frame of another colour is not selected.
    Public PD_TARGETCOLOR As Color = Color.Red
    Public PD_TARGETBORDERWIDTH As Single = 2
    Public PD_PANELMARGIN As Integer = 4
    ' Frame colours of the layout item types (ImgType 0 to 5, 21-29); Black and Transparent are taken.
    Public PD_PRINTIMAGE_COLOR_LABEL As Color = Color.Purple
    ''' <summary>
    ''' The seven frame colours differ from one another, and none of them is Red, the PD_TARGETCOLOR
    ''' used for the selection frame. Reusing Red here would make an unselected item look selected.
    ''' </summary>
    Public PD_PRINTIMAGE_COLOR_KIHON As Color = Color.Blue
    Public PD_PRINTIMAGE_COLOR_LINES As Color = Color.Green
    Public PD_PRINTIMAGE_COLOR_DA As Color = Color.DarkCyan
    Public PD_PRINTIMAGE_COLOR_MEMO As Color = Color.Brown
    Public PD_PRINTIMAGE_COLOR_CONST As Color = Color.Gray
    Public PD_PRINTIMAGE_COLOR_OUTSIDE As Color = Color.Olive
    ' The sheet behind the layout: area outside the margins, paper, section bands, label positions.
    Public PD_PRINTIMAGE_COLOR_NOPRINT As Color = Color.LightPink
    Public PD_PRINTIMAGE_COLOR_PAPER As Color = Color.White
    Public PD_PRINTIMAGE_COLOR_GRID As Color = Color.LightGray
    Public PD_PRINTIMAGE_COLOR_SECTION As Color = Color.Pink
    Public PD_PRINTIMAGE_COLOR_POSITION As Color = Color.MistyRose
    ''' <summary>
    ''' This guide colour is the same Gray as PD_PRINTIMAGE_COLOR_CONST, so the two cannot be told
    ''' apart by colour alone.
    ''' </summary>
    Public PD_PRINTIMAGE_COLOR_POSITIONGAID As Color = Color.Gray

    Public PD_PIXELSMM_X, PD_PIXELSMM_Y, PD_SIZE_DPIX, PD_SIZE_DPIY As Single
    ''' <summary>
    ''' Shift_JIS counts a half-width character as one byte and a full-width one as two, so byte
    ''' counts taken with it give 1 for "A" and 3 for "A楽". As a module field initializer, this
    ''' lookup runs when BasConst is first used, and a runtime without this code page fails at that
    ''' point with a type initialization error.
    ''' </summary>
    Public P_SJis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
    Public PD_CONTROLCOUNT, PSetId, P_i, P_iEnd_i, P_iEnd_ii, PintSubCol As Integer
    ' Half-width sample text: its measured width over its length is one column (one byte of F_Leng).
    Public Const CN_CONTROLSIZE_CHECKSTRING As String = "0123456789ABCDEFGHIJ"
    Public Const CN_CARDGRID As String = "gridCard"
    ' The joined printer row (PPPrinter or PLPrinter, aliased Prn) of the print-menu queries.
    Public Const PC_FIELDLIST_PRNTERTBL As String = "Prn.*"
    ' IMM32's IME_CMODE_ROMAN (&H10); BasForm.DefaultCardLayout uses it as the caption width in characters.
    Public Const IME_CMODE_ROMAN As Integer = &H10
    Public PD_PRINTIMAGE_COPY, P_PPIMG_FIELD, PD_LicenseXML, PD_MASKLIST_LINE, PD_MASKLIST_CARD As String
    Public PD_MASKLIST_ALL, PD_MSGTITLE, PD_FILENAME_DATAMDB, PD_PRINTAdd1, PD_WINDOWS_VER As String
    Public PD_INPUT_TYPE As String
    Public PD_SYSTEMTABLE_CHECK, PD_DATAFOLDER_CHECK, PD_APSET, PD_TESTPRINT_RUN, PD_PREPARATION As Boolean
    Public PD_SIZE_MAINFORM As Size
    Public PD_BMPDOT As Bitmap

    Partial Structure T_SYSTEM_SETTING
        Dim sAppEnd, sBlankLine, sCustomerBar, sGridLayout, sKushizashi, sldbChck As Boolean
        ''' <summary>
        ''' When sLinesCheck is True, PS_DEFAULTUPDATESQL also applies the line-field defaults to
        ''' DWDataLines after the header update; when it is False, only DWData is touched.
        ''' </summary>
        Dim sLinesCheck, sOriginalForm, sOriginalLine, sPrnJob, sPsetNocheck, sPsetNoCopy As Boolean
        Dim sReadDef, sReferenceFind, sSaveComplet, sTextBoxClick, sUpdateCheck As Boolean
        Dim sWindowMax, sYbcodeCheck, sYBDICNEW As Boolean
        Dim sAppFolder, sBackDir, sDspMessageXML, sErrMessageXML, sMenuListXML As String
        Dim sNinusiCDField, sNinusiNoField, sPrintDateField, sPrintLayoutName As String
        Dim sPrintPagesField, sPrintTimesField, sRunMessageXML, sWorkFolder, sYbCdCk As String
        Dim sYbAdCk As String
        Dim sBackup, sBackupCount, sDMProcess, sFindMethod, sFocusField, sLinesCount As Integer
        Dim sLinesLocationX, sLinesLocationY, sListCount, sMainMenu, sMenuHeight As Integer
        Dim sMenuWidth, sPreviewMenu, sPreviewSize, sPrintMenuLocation, sReserveCount As Integer
        ''' <summary>
        ''' PS_DSPFONTSIZE writes sTxtFldW and sTxtFldH from a form's font. They stay 0 until it
        ''' runs, and each later run overwrites them with the latest form's values.
        ''' </summary>
        Dim sSyskbn, sTxtFldH, sTxtFldW As Integer
        Dim sUpdateNext, sYbcodeNext As Date
        Dim sVersion As FileVersionInfo
    End Structure

    Structure T_SYORI
        ''' <summary>
        ''' This sAppEnd is separate from T_SYSTEM_SETTING.sAppEnd, so setting one does not change
        ''' the other.
        ''' </summary>
        Dim sAppEnd, sDblFrm, sReferenceOpen, sReserve As Boolean
        Dim sCurrentRow, sGridRow As Integer
        Dim sDispMenu, sMenuRet, sPreviousMenu, sSelectOperator, sSelectString, sSort As String
    End Structure

    Structure T_AUTORUN_SETTING
        Dim sAutoMode, sAutoRun, sMdbName, sPrint, sReadFile, sReadSet, sShutdown As String
    End Structure

    ''' <summary>
    ''' There is one entry per card control, found through the control's Tag. sDATANO is matched
    ''' against a mask row's F_No to decide which control receives that field's default.
    ''' </summary>
    Structure PC_FORMCONTROL_CONTEXT
        Dim sALIGN, sDATANO, sDATATYPE, sFURIKANASET, sGRIDROWHEIGHT, sINPUTMASK As Integer
        Dim sMAXDIGIT, sMULTILINEDIGIT, sMULTILINELINE, sPRINTSET, sTABINDEX, sTYPE As Integer
        Dim sBACKCOLOR, sBORDERCOLOR, sFORECOLOR As Color
        Dim sBORDERWIDTH, sCTLHEIGHT, sCTLLEFT, sCTLTOP, sCTLWIDTH, sGRIDWINDOWLEFT As Single
        Dim sGRIDWINDOWTOP, sREFERENCEHEIGHT, sREFERENCELEFT, sREFERENCETOP As Single
        Dim sREFERENCEWIDTH As Single
        Dim sCONTROLNAME, sDATANAME, sFORMATSTRING, sGRIDCOLUMNWIDTH, sIMEMODE As String
        Dim sINPUTSUPPORT, sTEXT, sYUBINSET As String
        Dim sFONT, sGRIDFONT, sREFERENCEFONT As Font
        Dim sIntIMEMODE As ImeMode
        Dim sUSE As Boolean
    End Structure

    ''' <summary>
    ''' As a Structure, PD_PRINTIMAGE_SET is a value, so copying it into another variable copies
    ''' every field. The Font member is the exception in effect: the copy still refers to the same
    ''' Font object.
    ''' </summary>
    Structure PC_PRINTIMAGE_CONTEXT
        Dim sALIGNMENT, sANGLE, sAUTOSET, sBARBLACKRATIO, sBARCHARGAP, sBARCHECKSET As Integer
        Dim sBARCODE128START, sBARELEMENTWIDTH, sBARFlATHEIGHT, sBARITFSHOWBEARER As Integer
        Dim sBARMESSAGESET, sBARNW7CHECKSUM, sBARQRLEVEL, sBARQRMASK, sBARQRMODEL As Integer
        Dim sBARQRVERSION, sBARROTATE, sBARTYPE, sDATATYPE, sFILDSNO, sGRAPHICFILL As Integer
        Dim sGRAPHICSLOPE, sGRAPHICTYPE, sIMAGEHEIGHT, sIMAGEWIDTH, sLENG, sLinesCountE As Integer
        Dim sSCALING As Integer
        Dim sAUTOBEGIN, sBARSTARTSTOP, sCALCULATION, sIMAGEFILE, sSTRINGBEGIN, sSTRINGEND As String
        Dim sSTRINGFORMAT, sTEXT As String
        Dim sAUTOLINES, sAUTOWIDTH, sBARCHARHEIGHT, sBARCHARWIDTH, sBARHEIGHT, sBARWIDTH As Single
        Dim sBARYUBINPOINT, sCHARGAP, sGRAPHICLINE, sRECTHEIGHT, sRECTLEFT, sRECTTOP As Single
        Dim sRECTWIDTH As Single
        Dim sBARBARRATIO As Double
        Dim sFONT As Font
        Dim sFONTCOLOR, sGRAPHICCOLOR As Color
        Dim sLOCK, sTRANSPARENT As Boolean
    End Structure

    ' XML element names passed to PF_XMLMSGBOX.
    Class CONTROLS_TYPE
        ''' <summary>
        ''' Each member is a Const defined from another Const, so it is only another name for that
        ''' value and can appear wherever a constant is required, such as a Case label.
        ''' </summary>
        Public Const DATAGRIDVIEW As String = CN_XML_ELEMENT_DATAGRIDVIEW
        Public Const [FUNCTION] As String = CN_XML_ELEMENT_FUNCTION
        Public Const FORM As String = CN_XML_ELEMENT_FORM
    End Class

    Class CONTROLS_ITEM_TYPE
        Public Const ITEM As String = CN_XML_ELEMENT_ITEM
        Public Const MSGBOX As String = CN_XML_ELEMENT_MSGBOX
        Public Const FIELD As String = CN_XML_ELEMENT_DATAFIELD
    End Class

    Class CS_MESSAGETYPE
        ''' <summary>
        ''' DSPMESSAGE takes the root name constant rather than an element name like the other
        ''' classes' members.
        ''' </summary>
        Public Const DSPMESSAGE As String = CN_XML_DSPMESSAGEROOT
    End Class

    Class XML_ATTRTYPE
        Public Const sSTYLE As String = CN_XML_ELEMENT_CONTROLSTYLE
    End Class

    ' The card's grid control (sTYPE 110).
    Enum USERTYPE
        PYOS = 110
    End Enum

    ' Names for PF_KEYPRESS's first argument, valued as the literal calls use it: 2 whole numbers
    ' (form numbers), 3 decimals (margins in mm), 6 counts (pages, copies).
    Enum Data_Kind
        ''' <summary>
        ''' The code values, not the enum names, choose PF_KEYPRESS's behaviour. NUMERIC_Only,
        ''' CLS_KEYPRESS_ENUM.NUMBER and PD_TYPECHECK.DEC_NO are all 3, the decimals code, so
        ''' changing any one of them moves its callers away from that behaviour while the others
        ''' keep it.
        ''' </summary>
        NUMERIC_Only = 3
    End Enum

    Enum DefKeypress
        ''' <summary>
        ''' 6 is the counts code, and this is its only name among these enums.
        ''' </summary>
        ToNumberCorrection = 6
    End Enum

    Enum CLS_KEYPRESS_ENUM
        NUMBER = 3
    End Enum

    Enum PD_TYPECHECK
        ''' <summary>
        ''' NUM is 2, the whole-number code, and no other enum here names 2.
        ''' </summary>
        NUM = 2
        DEC_NO = 3
    End Enum

    ' ImgType of a layout row (7, LINKTEXT, is a graphic, 21-29 outside-table items).
    Enum IMAGEDATA_TYPE
        TEXT = 0
        IMAGE = 1
        LINETEXT = 2
        NINUSHI = 3
        MEMO = 4
        [DATE] = 5
        DUMMY = 6
        LINKTEXT = 7
        LINKFIELD = 8
        ''' <summary>
        ''' ImgType 9 and 10 have no member here; the numbering jumps from LINKFIELD 8 to BITMAP 11.
        ''' </summary>
        BITMAP = 11
        BITMAPTEXT = 12
    End Enum

    ' ImgAlign 4 to 6 place an image (4 and 6 stretch it, 5 fits it centred).
    Enum IMAGEALIGN_TYPE
        ''' <summary>
        ''' Only the image placements 4 to 6 are named; lower ImgAlign values have no member here.
        ''' </summary>
        IMAGE_CENTER = 4
        IMAGE_CENTER_MIDDLE = 5
        IMAGE_MIDDLE = 6
    End Enum

    ' ImgType groups of the tally layout editor's handles: 0-5 and 21-29 text or barcode,
    ' 7 graphics, 11 and 12 images (dRSectionWarifuFormat.MarkerPlacement).
    Enum PRCD_ITM_TYPE
        T_TEXT = 0
        DT_YYYYMMDD = 1
        DT_YYMMDD = 2
        DT_YYYYMM = 3
        CNT_GETSTR = 4
        CSV_GETSTR = 5
        IMAGEV2 = 7
        ''' <summary>
        ''' These numbers are the same ImgType codes that IMAGEDATA_TYPE names BITMAP (11) and
        ''' BITMAPTEXT (12), and 0 to 5 match TEXT through DATE. One stored value is therefore read
        ''' under either enum's names.
        ''' </summary>
        BARCODE = 11
        QRCODE = 12
        C_PDFCONV = 21
        C_AIOCR_PROPERTY = 29
    End Enum

    ' ImgGraphicType 0, the ruled line, which has the PtLn handles.
    Enum ImageTypeIndex
        BoxType = 0
    End Enum

    ' The image types and the section that FSFormat places without the paper margin.
    Enum ConstItemNo
        ''' <summary>
        ''' 11 and 12 equal IMAGEDATA_TYPE.BITMAP and BITMAPTEXT and also PRCD_ITM_TYPE.BARCODE and
        ''' QRCODE. The stored number is what matters, not which enum names it.
        ''' </summary>
        cnsLine = 11
        cnsSquare = 12
    End Enum

    Enum ConstPage
        Wkb = 1
    End Enum

End Module
