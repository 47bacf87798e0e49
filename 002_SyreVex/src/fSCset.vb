' Holds one instance's state: a saved point, size and name, bitmaps, a panel with two corner
' points, a picture box, a PowerPacks shape container and rectangle shape, flags and a message-box
' setting, plus a constructor that builds the form's controls.
Partial Public Class fSCset
#Region "変数定義"
    Dim S_ORIGINALPOINT As Point '移動原点
    Dim S_ORIGINALSIZE As Size      '移動原点
    Dim S_ORIGINALNAME As String = ""   '移動原点
    Dim S_BMPLINE As Bitmap = Nothing

    Dim S_MAINPANELSTART As Point       'BOX左上
    Dim S_MAINPANELEND As Point         'BOX右下
    Dim S_MAINPANEL As Panel
    Dim S_CHECK As Boolean = False
    Dim S_CHANGE As Boolean = False
    Dim S_PICT As PictureBox
    Dim S_CONT As Microsoft.VisualBasic.PowerPacks.ShapeContainer

    Dim S_SHAPE As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Dim S_MOUSEDOWN As String = ""
    Dim S_TIME As Double = 0
    Dim S_PICTBMP As Bitmap = Nothing
    Dim S_POINTMARGIN As Single = 0
    ''' <summary>
    ''' Both dash-style constants are Solid, so an outline drawn with either one looks the same.
    ''' </summary>
    Private Const C_OBJ_NONSELECT As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
    Private Const C_OBJ_RETSELECT As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
    Dim S_PANELWIDTH As Integer = 0
    Dim S_PANELHEIGHT As Integer = 0

    Dim sMsg As basXML.PD_XML_MSGBOX_TYPE
#End Region

    ''' <summary>
    ''' InitializeComponent must run first so the form's controls exist before other code touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
