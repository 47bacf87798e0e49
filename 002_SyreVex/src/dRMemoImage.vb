''' <summary>
''' Shows the image file named by csFileName scaled to fit the form, and closes at once when the
''' name is empty or the file does not exist. The picture is copied into a new bitmap so the file is
''' not kept open, and that copy is disposed together with the form.
''' </summary>
Public Class dRMemoImage
    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown.
    ''' </summary>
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
            Me.Close()
            Exit Sub
        End If
        If PF_FILEEXISTS(csFileName) = False Then
            Me.Close()
            Exit Sub
        End If

        ' The file is released once the image has been copied.
        Dim imgFromFile As Image
        Using imgLoaded As Image = Image.FromFile(csFileName)
            imgFromFile = New Bitmap(imgLoaded)
        End Using


        Me.BackgroundImageLayout = ImageLayout.Zoom
        Me.BackgroundImage = imgFromFile

    End Sub

    Private Sub dRMemoImage_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If Me.BackgroundImage IsNot Nothing Then
            Me.BackgroundImage.Dispose()
            Me.BackgroundImage = Nothing
        End If
    End Sub

End Class
