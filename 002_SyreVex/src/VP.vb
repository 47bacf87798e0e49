''' <summary>
''' Values of the layout-row columns that the designer's preview (FSFormat.PreviewDrawing) tests by name. They
''' are the numbers stored in PPImg/PLImg rows and tested as literals elsewhere.
''' </summary>
Public Class VP

    ''' <summary>ImgType: 6 is the dummy (a black slit), 7 a graphic, 11 and 12 the background images.</summary>
    Public Enum CtlID
        LineObj = 6
        Graphic = 7
        Image = 11
        Freename = 12
    End Enum

    ''' <summary>ImgBarType: 0 is no barcode.</summary>
    Public Enum BARTYPE
        VolPict = 0
    End Enum

    ''' <summary>ImgAutoSet: 1 shrinks to the auto width, 2 wraps lines.</summary>
    Public Enum OPSET
        Nomal = 0
        Scaling = 1
        LineFeed = 2
    End Enum

    ''' <summary>ImgAlign: 0 to 3 place text (3 spreads it), 4 to 6 place an image or barcode.</summary>
    Public Enum ALIGN
        Left = 0
        Right = 1
        Center = 2
        Barcode = 4
        MaxCode = 6
    End Enum

End Class
