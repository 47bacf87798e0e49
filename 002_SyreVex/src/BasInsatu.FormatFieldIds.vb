' Reads the column layout of the PPImg table and publishes it through shared BasConst fields: a
' comma-joined list of the stored column names, plus the ordinal position of each stored column
' and of sixteen extra columns appended in memory for on-screen controls. The work runs on a
' thread-pool thread through Task.Run, so callers must await PS_PRINTFORMATFIELDID before any code
' reads those BasConst indices. A stored column name absent from PPImg leaves its index at -1,
' which later indexed row access would reject. RECTL, SIZEL and SMoveSize are small coordinate and
' size holders declared in the same module.
Option Explicit On

Imports System.Runtime.InteropServices

Partial Module BasInsatu

    ''' <summary>
    ''' 改修
    ''' </summary>
    Structure RECTL
        ''' <summary>
        ''' Four 32-bit edge coordinates whose order and width match the Win32 RECTL layout, so a
        ''' value can be marshalled where that structure is expected.
        ''' </summary>
        Dim left As Integer
        Dim top As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure

    ''' <summary>
    ''' Width (cx) and height (cy) as 32-bit integers, matching the Win32 SIZEL layout.
    ''' </summary>
    Structure SIZEL
        Dim cx As Integer
        Dim cy As Integer
    End Structure

    ''' <summary>
    ''' Width and height held as Single, so fractional sizes survive where integer pixel sizes would
    ''' round.
    ''' </summary>
    Structure SMoveSize
        Dim SngWidth As Single
        Dim SngHeight As Single
    End Structure

    '-----------------------------------------------------------------
    ''' <summary>
    ''' 出力フォームFIELDフィールドIDの取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Function PS_PRINTFORMATFIELDID() As Task
        ' Every BasConst assignment below happens on the pool thread, so the awaited task
        ' finishing is the point after which the indices are ready.
        Await Task.Run(
            Sub()

                Dim AdpList As OleDb.OleDbDataAdapter
                Dim tblList As DataTable

                ' PD_SQLWORK is a shared field that is overwritten here, so any code that later
                ' reads it sees this statement. All rows are loaded, but only the column schema is
                ' used below.
                BasConst.PD_SQLWORK = "Select * From PPImg"
                AdpList = New OleDb.OleDbDataAdapter(BasConst.PD_SQLWORK, BasConst.PD_connection_DATA)
                tblList = New DataTable
                ' Fill opens the connection if it is closed and closes it again afterwards, so no
                ' explicit Open or Close is needed.
                AdpList.Fill(tblList)

                Dim col As DataColumn
                Dim i As Integer

                'SQL文作成
                BasConst.P_PPIMG_FIELD = ""
                ' Each pass prefixes the name with ", ". With columns ImgSect and ImgTop the
                ' string becomes ", ImgSect, ImgTop".
                For i = 0 To tblList.Columns.Count - 1
                    BasConst.P_PPIMG_FIELD = BasConst.P_PPIMG_FIELD & ", " & tblList.Columns.Item(i).ColumnName
                Next
                ' Dropping one character removes only the leading comma, so the example above
                ' yields " ImgSect, ImgTop" with a leading space. With zero columns the string is
                ' empty and Substring(1) throws.
                BasConst.P_PPIMG_FIELD = BasConst.P_PPIMG_FIELD.Substring(1)

                With tblList
                    '追加
                    col = New DataColumn("CtlName", GetType(String))
                    col.DefaultValue = ""
                    .Columns.Add(col)

                    col = New DataColumn("CtlTag", GetType(Integer))
                    col.DefaultValue = 0
                    .Columns.Add(col)

                    ' The default is the shared PD_FONT_PRINT reference, which serves as this
                    ' column's DefaultValue.
                    col = New DataColumn("Font", GetType(System.Drawing.Font))
                    col.DefaultValue = BasConst.PD_FONT_PRINT
                    .Columns.Add(col)

                    col = New DataColumn("Digit", GetType(Integer))
                    col.DefaultValue = 0
                    .Columns.Add(col)

                    col = New DataColumn("WorkDigit", GetType(Integer))
                    col.DefaultValue = 0
                    .Columns.Add(col)

                    col = New DataColumn("FontColor", GetType(System.Drawing.Color))
                    col.DefaultValue = System.Drawing.Color.Black
                    .Columns.Add(col)

                    col = New DataColumn("StringBegin", GetType(String))
                    col.DefaultValue = ""
                    .Columns.Add(col)

                    col = New DataColumn("StringEnd", GetType(String))
                    col.DefaultValue = ""
                    .Columns.Add(col)

                    col = New DataColumn("CtlDelete", GetType(Boolean))
                    col.DefaultValue = False
                    .Columns.Add(col)

                    col = New DataColumn("CtlSelect", GetType(Boolean))
                    col.DefaultValue = False
                    .Columns.Add(col)

                    ' No DefaultValue is set, so rows added to this table hold DBNull in CtlObj
                    ' until a control is assigned.
                    col = New DataColumn("CtlObj", GetType(CSFormatPictureBox))
                    .Columns.Add(col)

                    col = New DataColumn("CtlTop", GetType(Integer))
                    col.DefaultValue = 0
                    .Columns.Add(col)

                    col = New DataColumn("CtlLeft", GetType(Integer))
                    col.DefaultValue = 0
                    .Columns.Add(col)

                    col = New DataColumn("CtlHeight", GetType(Integer))
                    col.DefaultValue = 0
                    .Columns.Add(col)

                    col = New DataColumn("CtlWidth", GetType(Integer))
                    col.DefaultValue = 0
                    .Columns.Add(col)

                    col = New DataColumn("FieldDigit", GetType(Integer))
                    col.DefaultValue = 0
                    .Columns.Add(col)

                End With

                ' IndexOf returns -1 when no column has the given name, so a renamed or absent
                ' database column yields -1 here rather than raising an error.
                BasConst.PD_IMAGEDATA_SECTION = tblList.Columns.IndexOf("ImgSect")
                BasConst.PD_IMAGEDATA_TOP = tblList.Columns.IndexOf("ImgTop")

                BasConst.PD_IMAGEDATA_LEFT = tblList.Columns.IndexOf("ImgLeft")
                BasConst.PD_IMAGEDATA_HEIGHT = tblList.Columns.IndexOf("ImgHeight")
                BasConst.PD_IMAGEDATA_WIDTH = tblList.Columns.IndexOf("ImgWidth")
                BasConst.PD_IMAGEDATA_FONTNAME = tblList.Columns.IndexOf("ImgFontName")
                BasConst.PD_IMAGEDATA_FONTSIZE = tblList.Columns.IndexOf("ImgFontSize")
                BasConst.PD_IMAGEDATA_TYPE = tblList.Columns.IndexOf("ImgType")
                BasConst.PD_IMAGEDATA_DATANO = tblList.Columns.IndexOf("ImgDataNo")
                BasConst.PD_IMAGEDATA_LINENO = tblList.Columns.IndexOf("ImgLine")
                BasConst.PD_IMAGEDATA_ALIGN = tblList.Columns.IndexOf("ImgAlign")
                ' Names such as ImgHenpei, ImgKakudo, ImgPich, ImgHuka and ImgSiki are the PPImg
                ' column names as stored, and the lookups must use them exactly as they stand.
                BasConst.PD_IMAGEDATA_SCALING = tblList.Columns.IndexOf("ImgHenpei")
                BasConst.PD_IMAGEDATA_KAKUDO = tblList.Columns.IndexOf("ImgKakudo")
                BasConst.PD_IMAGEDATA_FONTBOLD = tblList.Columns.IndexOf("ImgBold")
                BasConst.PD_IMAGEDATA_TEXT = tblList.Columns.IndexOf("ImgText")
                BasConst.PD_IMAGEDATA_COLOR = tblList.Columns.IndexOf("ImgColor")
                BasConst.PD_IMAGEDATA_PICH = tblList.Columns.IndexOf("ImgPich")
                BasConst.PD_IMAGEDATA_HUKA = tblList.Columns.IndexOf("ImgHuka")
                BasConst.PD_IMAGEDATA_SIKI = tblList.Columns.IndexOf("ImgSiki")
                ' The bar-code settings that follow are looked up one by one, so each column's
                ' position is found independently of where it sits in the table.
                BasConst.PD_IMAGEDATA_BARTYPE = tblList.Columns.IndexOf("ImgBarType")
                BasConst.PD_IMAGEDATA_BARHEIGHT = tblList.Columns.IndexOf("ImgBarHeight")
                BasConst.PD_IMAGEDATA_BARELEMENTWIDTH = tblList.Columns.IndexOf("ImgBarElementWidth")
                BasConst.PD_IMAGEDATA_BARBLACKRATIO = tblList.Columns.IndexOf("ImgBarBlackRatio")
                BasConst.PD_IMAGEDATA_BARWIDTH = tblList.Columns.IndexOf("ImgBarWidth")
                BasConst.PD_IMAGEDATA_BARBARRATIO = tblList.Columns.IndexOf("ImgBarBarRatio")
                BasConst.PD_IMAGEDATA_BARCHARGAP = tblList.Columns.IndexOf("ImgBarCharGap")
                BasConst.PD_IMAGEDATA_BARROTATET = tblList.Columns.IndexOf("ImgBarRotate")
                BasConst.PD_IMAGEDATA_BARCHECKSET = tblList.Columns.IndexOf("ImgBarCheckSet")
                BasConst.PD_IMAGEDATA_BARMESSAGESET = tblList.Columns.IndexOf("ImgBarMessageSet")
                BasConst.PD_IMAGEDATA_BARCHARHEIGHT = tblList.Columns.IndexOf("ImgBarCharHeight")
                BasConst.PD_IMAGEDATA_BARCHARWIDTH = tblList.Columns.IndexOf("ImgBarCharWidth")
                BasConst.PD_IMAGEDATA_BARCODE128START = tblList.Columns.IndexOf("ImgBarCode128Start")
                BasConst.PD_IMAGEDATA_BARITFSHOWBEARER = tblList.Columns.IndexOf("ImgBarItfShowBearer")
                BasConst.PD_IMAGEDATA_BARNW7CHECKSUM = tblList.Columns.IndexOf("ImgBarNw7Checksum")
                BasConst.PD_IMAGEDATA_BARFLATHEIGHT = tblList.Columns.IndexOf("ImgBarFlatHeight")
                BasConst.PD_IMAGEDATA_BARSTARTSTOP = tblList.Columns.IndexOf("ImgBarStartStop")
                BasConst.PD_IMAGEDATA_BARYUBINPOINT = tblList.Columns.IndexOf("ImgBarYubinPoint")

                ' The QR model, version, level and mask columns are resolved like the others, and
                ' any of them missing from PPImg gets -1.
                BasConst.PD_IMAGEDATA_BARQRMODEL = tblList.Columns.IndexOf("ImgBarQRModel")
                BasConst.PD_IMAGEDATA_BARQRVERSION = tblList.Columns.IndexOf("ImgBarQRVersion")
                BasConst.PD_IMAGEDATA_BARQRLEVEL = tblList.Columns.IndexOf("ImgBarQRLevel")
                BasConst.PD_IMAGEDATA_BARQRMASK = tblList.Columns.IndexOf("ImgBarQRMask")


                ' The format, font style and bitmap columns come next. Their indices depend only
                ' on their names, not on where these lookups appear.
                BasConst.PD_IMAGEDATA_FORMAT = tblList.Columns.IndexOf("ImgFormat")
                BasConst.PD_IMAGEDATA_FONTITALIC = tblList.Columns.IndexOf("ImgItalic")
                BasConst.PD_IMAGEDATA_FONTUNDERLINE = tblList.Columns.IndexOf("ImgUnderL")
                BasConst.PD_IMAGEDATA_FONTSTRIKE = tblList.Columns.IndexOf("ImgStrike")
                BasConst.PD_IMAGEDATA_BITMAPFILE = tblList.Columns.IndexOf("ImgBmpFile")
                BasConst.PD_IMAGEDATA_BITMAPHEIGHT = tblList.Columns.IndexOf("ImgBmpHeight")
                BasConst.PD_IMAGEDATA_BITMAPWIDTH = tblList.Columns.IndexOf("ImgBmpWidth")

                ' ImgAutoSet, ImgAutoWidth, ImgAutoLines and ImgAutoBegin are resolved as a group,
                ' and each missing one becomes -1.
                BasConst.PD_IMAGEDATA_AUTOSET = tblList.Columns.IndexOf("ImgAutoSet")
                BasConst.PD_IMAGEDATA_AUTOWIDTH = tblList.Columns.IndexOf("ImgAutoWidth")
                BasConst.PD_IMAGEDATA_AUTOLINES = tblList.Columns.IndexOf("ImgAutoLines")
                BasConst.PD_IMAGEDATA_AUTOBEGIN = tblList.Columns.IndexOf("ImgAutoBegin")

                ' The graphic, lock, transparency and Z-order columns complete the stored-column
                ' indices.
                BasConst.PD_IMAGEDATA_GRAPHICTYPE = tblList.Columns.IndexOf("ImgGraphicType")
                BasConst.PD_IMAGEDATA_GRAPHICFILL = tblList.Columns.IndexOf("ImgGraphicFill")
                BasConst.PD_IMAGEDATA_GRAPHICLINE = tblList.Columns.IndexOf("ImgGraphicLine")
                BasConst.PD_IMAGEDATA_GRAPHICCOLOR = tblList.Columns.IndexOf("ImgGraphicColor")
                BasConst.PD_IMAGEDATA_GRAPHICSLOPE = tblList.Columns.IndexOf("ImgGraphicSlope")
                BasConst.PD_IMAGEDATA_LOCK = tblList.Columns.IndexOf("ImgLock")
                BasConst.PD_IMAGEDATA_TRANSPARENT = tblList.Columns.IndexOf("ImgTransparent")
                BasConst.PD_IMAGEDATA_ZORDER = tblList.Columns.IndexOf("ImgZOrder")

                '画面のコントロールに追加されるフィールドインデックス
                BasConst.PD_IMAGEDATAwCtlName = tblList.Columns.IndexOf("CtlName")
                ' These lookups always succeed because the columns were added just above. Their
                ' values equal the stored column count plus each column's position in the Add
                ' sequence.
                BasConst.PD_IMAGEDATAwCtlTag = tblList.Columns.IndexOf("CtlTag")
                BasConst.PD_IMAGEDATAwFont = tblList.Columns.IndexOf("Font")
                BasConst.PD_IMAGEDATAwDigit = tblList.Columns.IndexOf("Digit")
                BasConst.PD_IMAGEDATAwWorkDigit = tblList.Columns.IndexOf("WorkDigit")
                BasConst.PD_IMAGEDATAwFontColor = tblList.Columns.IndexOf("FontColor")
                BasConst.PD_IMAGEDATAwStringBegin = tblList.Columns.IndexOf("StringBegin")
                BasConst.PD_IMAGEDATAwStringEnd = tblList.Columns.IndexOf("StringEnd")
                BasConst.PD_IMAGEDATAwCtlDelete = tblList.Columns.IndexOf("CtlDelete")
                BasConst.PD_IMAGEDATAwCtlSelect = tblList.Columns.IndexOf("CtlSelect")
                ' CtlObj's index locates the slot typed as CSFormatPictureBox that holds a control
                ' reference in a row.
                BasConst.PD_IMAGEDATAwCtlObj = tblList.Columns.IndexOf("CtlObj")
                BasConst.PD_IMAGEDATAwCtlTop = tblList.Columns.IndexOf("CtlTop")
                BasConst.PD_IMAGEDATAwCtlLeft = tblList.Columns.IndexOf("CtlLeft")
                BasConst.PD_IMAGEDATAwCtlHeight = tblList.Columns.IndexOf("CtlHeight")
                BasConst.PD_IMAGEDATAwCtlWidth = tblList.Columns.IndexOf("CtlWidth")
                BasConst.PD_IMAGEDATAwFieldDigit = tblList.Columns.IndexOf("FieldDigit")

                ' Only BasConst.P_PPIMG_FIELD and the integer indices outlive the table. Disposing
                ' the table and adapter here leaves all of those values in place.
                tblList.Dispose()
                AdpList.Dispose()
            End Sub)

    End Function

End Module
