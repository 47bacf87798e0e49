''' <summary>
''' Shows the image file csFileName scaled to the window.
''' </summary>
Public Class dRMemoImage
    Public Property csFileName As String = Nothing
    '******************************************************************
    '機能      : 
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '******************************************************************
    Private Sub dRMemoImage_Load(sender As Object, e As EventArgs) Handles Me.Load

        'ファイル名がクリアされてたら終了
        If csFileName = Nothing Then
            ' A blank or missing file name closes the dialog before it shows.
            Me.Close()
            Exit Sub
        End If
        If PF_FILEEXISTS(csFileName) = False Then
            Me.Close()
            Exit Sub
        End If

        ' The file stays locked while this image is in use.
        Dim imgFromFile As Image = Image.FromFile(csFileName)


        Me.BackgroundImageLayout = ImageLayout.Zoom
        Me.BackgroundImage = imgFromFile

    End Sub

End Class
