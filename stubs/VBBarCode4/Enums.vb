' Stands in for the AdvanceSoftware VBBarCode4 control: the enums its callers use. The callers spell
' many values in several ways (BarcodeApi, FSFormat.PrintPage, FSFormat.BarcodeDrawing, dRSectionWarifuFormat.ImageDrawing); every
' spelling of a value is a member with the same number.
Namespace AdvanceSoftware.VBBarCode4

    Public Enum Unit
        Pixel
        Inch
        Millimeter
        UnitPoint
    End Enum

    ' Types that ZXing.Net cannot encode and that this stand-in does not draw (EAN_Composite and after)
    ' make GetBarCodeImage throw; the callers then draw their placeholder.
    Public Enum BarCodeType
        JAN13
        EAN13 = JAN13
        TypeEAN13 = JAN13
        JAN8
        EAN8 = JAN8
        TypeEAN8 = JAN8
        UPCA
        TypeUPCA = UPCA
        UPCE
        TypeUPCE = UPCE
        ITF
        TypeITF2OF5 = ITF
        ITF6
        ITF14
        ITF16
        CODABAR
        NW7 = CODABAR
        TypeNW7 = CODABAR
        TypeCODABAR = CODABAR
        CODE39
        TypeCODE39 = CODE39
        CODE93
        TypeCODE93 = CODE93
        CODE128
        TypeCODE128 = CODE128
        GS1_128
        GS1_128FIXED
        YUBIN
        JapanPost = YUBIN
        POSTAL_CUSTOMER = YUBIN
        QRCODE
        TypeQRCODE = QRCODE
        PDF417
        DataMatrix
        EAN_Composite
        MicroPDF417
        TypeMICROPDF417 = MicroPDF417
        MicroQRCode
        RSS14
        RSS14_STACKED_OMNI
        GS1_Stacked
        GS1_Expanded
        TypeMATRIX2OF5
        TypeITFPERFORATION
        TypeCODABLOCK_F
        TypeIND_2OF5
    End Enum

    ' Same order as RotateFlipType: clockwise quarter turns.
    Public Enum Rotate
        Rotate0
        Zero = Rotate0
        Rotate90
        clockwise90 = Rotate90
        Rotate180
        clockwise180 = Rotate180
        Rotate270
        clockwise270 = Rotate270
    End Enum

    Public Enum Codeset
        NON
        [Default] = NON
        None = NON
        Auto = NON
        A
        CodeA = A
        B
        CodeB = B
        C
        CodeC = C
    End Enum

    ' NW-7 (Codabar) check character method. The layout code 5 is M16 in BarcodeApi and No /
    ' NoneCheckSum / Zero in the other three files.
    Public Enum CheckPattern
        M16
        No = M16
        NoneCheckSum = M16
        Zero = M16
        M10W2
        Type1 = M10W2
        Pattern1 = M10W2
        One = M10W2
        M10W3
        Type2 = M10W3
        Pattern2 = M10W3
        Two = M10W3
        M11
        Type3 = M11
        Pattern3 = M11
        Three = M11
        M11W
        Type4 = M11W
        Pattern4 = M11W
        Four = M11W
        AMZ7
        Type5 = AMZ7
        Pattern6 = AMZ7
        Five = AMZ7
        AMZA
        Type6 = AMZA
        Pattern7 = AMZA
        Six = AMZA
    End Enum

    Public Enum QRModel
        Model2
        QRModel2 = Model2
        Model1
        QRModel1 = Model1
    End Enum

    Public Enum QRLevel
        M
        LevelM = M
        Middle = M
        L
        LevelL = L
        Low = L
        Q
        LevelQ = Q
        Semi_High = Q
        H
        LevelH = H
        High = H
    End Enum

    ' The number is the mask pattern plus one; 0 lets the encoder choose.
    Public Enum QRMask
        Auto
        No = Auto
        None = Auto
        Unknown = Auto
        MASK000
        Type1 = MASK000
        Pattern1 = MASK000
        Style1 = MASK000
        MASK001
        Type2 = MASK001
        Pattern2 = MASK001
        Style2 = MASK001
        MASK010
        Type3 = MASK010
        Pattern3 = MASK010
        Style3 = MASK010
        MASK011
        Type4 = MASK011
        Pattern4 = MASK011
        Style4 = MASK011
        MASK100
        Type5 = MASK100
        Pattern5 = MASK100
        Style5 = MASK100
        MASK101
        Type6 = MASK101
        Pattern6 = MASK101
        Style6 = MASK101
        MASK110
        Type7 = MASK110
        Pattern7 = MASK110
        Style7 = MASK110
        MASK111
        Type8 = MASK111
        Pattern8 = MASK111
        Style8 = MASK111
    End Enum

    ' The number is the QR version; 0 lets the encoder choose.
    Public Enum QRVersion
        Auto
        QRVersionAUTO = Auto
        Zero = Auto
        Ver1
        Version1 = Ver1
        QRVersion1 = Ver1
        Ver2
        Version2 = Ver2
        QRVersion2 = Ver2
        Ver3
        Version3 = Ver3
        QRVersion3 = Ver3
        Ver4
        Version4 = Ver4
        QRVersion4 = Ver4
        Ver5
        Version5 = Ver5
        QRVersion5 = Ver5
        Ver6
        Version6 = Ver6
        QRVersion6 = Ver6
        Ver7
        Version7 = Ver7
        QRVersion7 = Ver7
        Ver8
        Version8 = Ver8
        QRVersion8 = Ver8
        Ver9
        Version9 = Ver9
        QRVersion9 = Ver9
        Ver10
        Version10 = Ver10
        QRVersion10 = Ver10
        Ver11
        Version11 = Ver11
        QRVersion11 = Ver11
        Ver12
        Version12 = Ver12
        QRVersion12 = Ver12
        Ver13
        Version13 = Ver13
        QRVersion13 = Ver13
        Ver14
        Version14 = Ver14
        QRVersion14 = Ver14
        Ver15
        Version15 = Ver15
        QRVersion15 = Ver15
        Ver16
        Version16 = Ver16
        QRVersion16 = Ver16
        Ver17
        Version17 = Ver17
        QRVersion17 = Ver17
        Ver18
        Version18 = Ver18
        QRVersion18 = Ver18
        Ver19
        Version19 = Ver19
        QRVersion19 = Ver19
        Ver20
        Version20 = Ver20
        QRVersion20 = Ver20
        Ver21
        Version21 = Ver21
        QRVersion21 = Ver21
        Ver22
        Version22 = Ver22
        QRVersion22 = Ver22
        Ver23
        Version23 = Ver23
        QRVersion23 = Ver23
        Ver24
        Version24 = Ver24
        QRVersion24 = Ver24
        Ver25
        Version25 = Ver25
        QRVersion25 = Ver25
        Ver26
        Version26 = Ver26
        QRVersion26 = Ver26
        Ver27
        Version27 = Ver27
        QRVersion27 = Ver27
        Ver28
        Version28 = Ver28
        QRVersion28 = Ver28
        Ver29
        Version29 = Ver29
        QRVersion29 = Ver29
        Ver30
        Version30 = Ver30
        QRVersion30 = Ver30
        Ver31
        Version31 = Ver31
        QRVersion31 = Ver31
        Ver32
        Version32 = Ver32
        QRVersion32 = Ver32
        Ver33
        Version33 = Ver33
        QRVersion33 = Ver33
        Ver34
        Version34 = Ver34
        QRVersion34 = Ver34
        Ver35
        Version35 = Ver35
        QRVersion35 = Ver35
        Ver36
        Version36 = Ver36
        QRVersion36 = Ver36
        Ver37
        Version37 = Ver37
        QRVersion37 = Ver37
        Ver38
        Version38 = Ver38
        QRVersion38 = Ver38
        Ver39
        Version39 = Ver39
        QRVersion39 = Ver39
        Ver40
        Version40 = Ver40
        QRVersion40 = Ver40
    End Enum

End Namespace
