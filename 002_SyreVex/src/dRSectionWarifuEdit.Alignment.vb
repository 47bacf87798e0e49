' Repositions the rectangle shapes on the editing canvas that have a solid border, a numeric Tag
' and an unlocked S_PRINTIMAGE entry at that Tag index. The routines align their bottoms, lefts or
' rights, space them evenly vertically or horizontally, or send them to the back. Each move
' updates the RectangleShape in S_SHAPECONTAINER and writes the matching sRECTTOP or sRECTLEFT
' into S_PRINTIMAGE, scaling pixels by PD_PIXELSMM_X or PD_PIXELSMM_Y over S_RATE and subtracting
' the paper margin. It also shifts the PictureBox named "Move" plus the shape name in
' S_MAINPICTUREBOX to one pixel past the new top or left. The two spacing routines stage the
' qualifying shapes in a scratch table, SWLocated, on PD_connection_WORK and query it for extents
' and sort order. Each routine finishes by calling S_RET_PICPRINT and setting S_EDITCHECK unless
' it exits early because no shape qualified.
Imports Microsoft.VisualBasic.PowerPacks
Partial Public Class dRSectionWarifuEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Aligns the bottoms of the qualifying shapes to the lowest bottom among them. Example: shapes
    ''' with Top/Height 10/20 and 50/15 have bottoms 30 and 65, so the point is 65 and their tops
    ''' become 45 and 50.
    ''' </summary>
    Private Sub S_RET_ALIGNBOTTOM()                                    '最下部に整列
        Dim I_BOTTOMPOINT As Integer = 0
        Dim I_BOTTOMMAX As Integer = 0
        Dim I_INDEX As Integer = 0
        Dim S_WORK As String = Nothing
        ' The first pass collects qualifying names into a comma-prefixed list and tracks the
        ' largest Top+Height, so the target is known before any shape is moved.
        For Each item As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf item Is RectangleShape Then
                Dim Recta As RectangleShape = item
                ' Only shapes with a numeric Tag (the S_PRINTIMAGE index), a solid border and an
                ' unlocked entry take part; the numeric check must come before the Tag is
                ' converted to an index.
                If Recta.Tag Is Nothing Then Continue For
                If Not IsNumeric(Recta.Tag.ToString) Then Continue For
                If Recta.BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For
                I_INDEX = Recta.Tag
                If S_PRINTIMAGE(I_INDEX).sLOCK Then Continue For
                S_WORK = S_WORK & "," & Recta.Name.ToString
                I_BOTTOMMAX = Recta.Top + Recta.Height
                If I_BOTTOMPOINT < I_BOTTOMMAX Then I_BOTTOMPOINT = I_BOTTOMMAX
                Recta = Nothing
            End If
        Next
        ' S_WORK is still Nothing when no shape qualified, so nothing is moved or redrawn.
        If S_WORK = Nothing Then Exit Sub
        ' Drops the leading comma left by the first append before splitting.
        S_WORK = S_WORK.Substring(1)
        Dim S_NAMEARR() As String = S_WORK.Split(",")
        For idx As Integer = 0 To S_NAMEARR.Length - 1
            ' The second pass finds each listed shape by name; Exit For stops at the first match.
            For Each item As Shape In S_SHAPECONTAINER.Shapes
                If item.Name Is Nothing Then Continue For
                If item.Name = S_NAMEARR(idx) Then
                    Dim Recta As RectangleShape = item
                    I_INDEX = Recta.Tag
                    I_BOTTOMMAX = I_BOTTOMPOINT - Recta.Height
                    Recta.Top = I_BOTTOMMAX
                    ' Stores the new top in S_PRINTIMAGE units: pixels times PD_PIXELSMM_Y divided
                    ' by S_RATE, minus the top margin.
                    S_PRINTIMAGE(Recta.Tag).sRECTTOP = I_BOTTOMMAX * PD_PIXELSMM_Y / S_RATE - S_PAPERMARGIN_TOP
                    S_NAM = "Move" & Recta.Name.ToString
                    Recta = Nothing
                    ' If no control has this name, the lookup gives Nothing, the property access
                    ' throws, and the empty Catch leaves that shape without a companion move.
                    Try
                        Dim P As PictureBox = S_MAINPICTUREBOX.Controls(S_NAM)
                        P.Top = I_BOTTOMMAX + 1
                        P = Nothing
                    Catch ex As Exception

                    End Try
                    Exit For
                End If
            Next
        Next
        ' Redraws and marks the edit as changed only after every shape has moved.
        Call S_RET_PICPRINT()
        S_EDITCHECK = True
    End Sub
    ''' <summary>
    ''' Spaces the qualifying shapes so the vertical gaps between neighbours are equal, keeping the
    ''' span from the smallest Top to the largest Top+Height. Example: tops 0, 30 and 100 with
    ''' heights 10, 10 and 20 give a span of 120 and a height sum of 40, so the gap is (120-0-40)/2
    ''' = 40. The first shape stays at 0, the second moves to 50, and the last row stays at 100.
    ''' </summary>
    Private Sub S_RET_ALIGNUPDOWN()                                   '等間隔に整列
        Dim I_SHAPEMAXCOUNT As Integer = 0 'シェイプ数
        Dim I_TOPIDX As Integer = 0
        Dim S_WORK As String = Nothing
        ' Drops and recreates SWLocated so each run starts from an empty scratch table.
        If PF_TABLEEXISTS("SWLocated", 1, Nothing, False) Then
            PD_SQLWORK = "DROP TABLE SWLocated"
            PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        End If
        PD_SQLWORK = "CREATE TABLE SWLocated (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,WIndex LONG, WTop LONG, WHeight LONG, WLeft LONG, WWidth LONG,WName Nvarchar(30) NULL)"
        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        ' Filling from the empty table gives S_TBL its schema, and the command builder below
        ' supplies the INSERT that Update uses.
        S_ADP = New OleDb.OleDbDataAdapter("Select * From SWLocated", PD_connection_WORK)
        S_TBL = New DataTable
        S_ADP.Fill(S_TBL)
        For Index As Integer = 0 To S_SHAPECONTAINER.Shapes.Count - 1
            If TypeOf S_SHAPECONTAINER.Shapes(Index) Is RectangleShape Then
                Dim Recta As RectangleShape = S_SHAPECONTAINER.Shapes(Index)
                If Recta.Tag Is Nothing Then Continue For
                If Not IsNumeric(Recta.Tag.ToString) Then Continue For
                If Recta.BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For
                I_TOPIDX = Recta.Tag
                If S_PRINTIMAGE(I_TOPIDX).sLOCK Then Continue For
                S_WORK = S_WORK & "," & Recta.Name.ToString
                I_SHAPEMAXCOUNT = I_SHAPEMAXCOUNT + 1
                S_ROW = S_TBL.NewRow
                ' Records the collection index, geometry and name of each qualifying shape as a
                ' row.
                S_ROW.Item("Windex") = Index
                S_ROW.Item("WTop") = Recta.Top
                S_ROW.Item("WHeight") = Recta.Height
                S_ROW.Item("WLeft") = Recta.Left
                S_ROW.Item("WWidth") = Recta.Width
                S_ROW.Item("WName") = Recta.Name.ToString
                S_TBL.Rows.Add(S_ROW)
                Recta = Nothing
            End If
        Next Index
        S_CMD = New OleDb.OleDbCommandBuilder(S_ADP)
        ' Writes the staged rows to the table so the aggregate and sorted queries below can read
        ' them.
        S_ADP.Update(S_TBL)
        S_CMD.Dispose()
        ' With no qualifying shape the table stays empty and the SQL aggregates would be null, so
        ' the routine stops here.
        If I_SHAPEMAXCOUNT = 0 Then Exit Sub
        Dim F_TOP As Single
        Dim F_BOTTOM As Single
        Dim F_HEIGHT As Single
        Dim F_GAP As Single
        PD_SQLWORK = "SELECT Min([WTop]) AS TopMin, Max([WTop]+[WHeight]) AS BotmMax, Sum([WHeight]) AS HeiSum From SWLocated"
        S_ADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        S_TBL = New DataTable
        S_ADP.Fill(S_TBL)
        ' The aggregates come back as objects and are converted to Single through their string
        ' form.
        F_TOP = S_TBL.Rows(0).Item("TopMin").ToString
        F_BOTTOM = S_TBL.Rows(0).Item("BotmMax").ToString
        F_HEIGHT = S_TBL.Rows(0).Item("HeiSum").ToString
        F_GAP = F_BOTTOM - F_TOP - F_HEIGHT
        ' Divides the total free space among count-1 gaps. For one shape the span equals its
        ' height, the gap stays 0, and the loop below runs no iterations.
        If I_SHAPEMAXCOUNT - 1 <> 0 Then F_GAP = F_GAP / (I_SHAPEMAXCOUNT - 1)
        PD_SQLWORK = "SELECT * FROM SWLocated Order By WTop"
        S_ADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        S_TBL = New DataTable
        S_ADP.Fill(S_TBL)
        ' Rows are ordered by WTop. The loop stops one short of the end so the last row keeps its
        ' position, and the first row is placed at TopMin, which is already its top.
        For idx As Integer = 0 To S_TBL.Rows.Count - 2              '先頭と末尾を除く
            S_WORK = S_TBL.Rows(idx).Item("WName").ToString
            For Each item As Shape In S_SHAPECONTAINER.Shapes
                If item.Name Is Nothing Then Continue For
                If item.Name = S_WORK Then
                    Dim Recta As RectangleShape = item
                    ' The screen position is rounded with CInt, while sRECTTOP uses the unrounded
                    ' running value.
                    Recta.Top = CInt(F_TOP)
                    S_PRINTIMAGE(Recta.Tag).sRECTTOP = F_TOP * PD_PIXELSMM_Y / S_RATE - S_PAPERMARGIN_TOP
                    S_NAM = "Move" & Recta.Name.ToString
                    Recta = Nothing
                    Try
                        Dim P As PictureBox = S_MAINPICTUREBOX.Controls(S_NAM)
                        P.Top = CInt(F_TOP) + 1
                        P = Nothing
                    Catch ex As Exception

                    End Try
                    ' Advances the running top past this shape's height plus one gap for the next
                    ' row.
                    F_TOP = F_TOP + F_GAP + CSng(S_TBL.Rows(idx).Item("WHeight").ToString)
                    Exit For
                End If
            Next
        Next
        Call S_RET_PICPRINT()
        S_EDITCHECK = True
    End Sub
    ''' <summary>
    ''' Moves the left edge of every qualifying shape to the smallest Left among them.
    ''' </summary>
    Private Sub S_RET_ALIGNLEFT()                                      '左端に整列
        Dim I_LEFTIDX As Integer = 0
        ' Starts at a large value so the first qualifying Left replaces it.
        Dim I_LEFTPOINT As Integer = 9999999
        Dim F_LEFTMIN As Single = 0
        Dim S_WORK As String = Nothing
        For Each item As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf item Is RectangleShape Then
                Dim Recta As RectangleShape = item
                If Recta.Tag Is Nothing Then Continue For
                If Not IsNumeric(Recta.Tag.ToString) Then Continue For
                If Recta.BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For
                I_LEFTIDX = Recta.Tag
                If S_PRINTIMAGE(I_LEFTIDX).sLOCK Then Continue For
                S_WORK = S_WORK & "," & Recta.Name.ToString
                If I_LEFTPOINT > Recta.Left Then I_LEFTPOINT = Recta.Left
                Recta = Nothing
            End If
        Next
        If S_WORK = Nothing Then Exit Sub
        S_WORK = S_WORK.Substring(1)
        Dim S_NAMEARR() As String = S_WORK.Split(",")
        ' All shapes share the same left, so the S_PRINTIMAGE value is computed once:
        ' PD_PIXELSMM_X over S_RATE, minus the left margin.
        F_LEFTMIN = I_LEFTPOINT * PD_PIXELSMM_X / S_RATE - S_PAPERMARGIN_LEFT
        For idx As Integer = 0 To S_NAMEARR.Length - 1
            For Each item As Shape In S_SHAPECONTAINER.Shapes
                If item.Name Is Nothing Then Continue For
                If item.Name = S_NAMEARR(idx) Then
                    Dim Recta As RectangleShape = item
                    I_LEFTIDX = Recta.Tag
                    Recta.Left = I_LEFTPOINT
                    S_PRINTIMAGE(I_LEFTIDX).sRECTLEFT = F_LEFTMIN
                    S_NAM = "Move" & Recta.Name.ToString
                    Recta = Nothing
                    Try
                        Dim P As PictureBox = S_MAINPICTUREBOX.Controls(S_NAM)
                        P.Left = I_LEFTPOINT + 1
                        P = Nothing
                    Catch ex As Exception

                    End Try
                    Exit For
                End If
            Next
        Next
        Call S_RET_PICPRINT()
        S_EDITCHECK = True
    End Sub
    ''' <summary>
    ''' Aligns right edges to the largest Left+Width. Example: right edges 80 and 120 give 120, so a
    ''' 30-wide shape moves to Left 90. Both passes apply the same filter, so the shapes moved are
    ''' the shapes measured.
    ''' </summary>
    Private Sub S_RET_ALIGNRIGHT()                                    '右端に整列
        Dim I_RIGHTPOINT As Integer = 0
        Dim I_RIGHTMAX As Integer = 0
        Dim I_INDEX As Integer = 0
        For Each item As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf item Is RectangleShape Then
                Dim Recta As RectangleShape = item
                If Recta.Tag Is Nothing Then Continue For
                If Not IsNumeric(Recta.Tag.ToString) Then Continue For
                If Recta.BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For
                I_INDEX = Recta.Tag
                If S_PRINTIMAGE(I_INDEX).sLOCK Then Continue For
                I_RIGHTMAX = Recta.Left + Recta.Width
                If I_RIGHTPOINT < I_RIGHTMAX Then I_RIGHTPOINT = I_RIGHTMAX
                Recta = Nothing
            End If
        Next
        ' With no qualifying shape, the first pass leaves I_RIGHTPOINT at 0 and this pass moves
        ' nothing, but the redraw and flag below still run.
        For Each item As Shape In S_SHAPECONTAINER.Shapes
            If TypeOf item Is RectangleShape Then
                Dim Recta As RectangleShape = item
                If Recta.Tag Is Nothing Then Continue For
                If Not IsNumeric(Recta.Tag.ToString) Then Continue For
                If Recta.BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For
                I_INDEX = Recta.Tag
                If S_PRINTIMAGE(Recta.Tag).sLOCK Then Continue For
                I_RIGHTMAX = I_RIGHTPOINT - Recta.Width
                Recta.Left = I_RIGHTMAX
                S_PRINTIMAGE(I_INDEX).sRECTLEFT = I_RIGHTMAX * PD_PIXELSMM_X / S_RATE - S_PAPERMARGIN_LEFT
                S_NAM = "Move" & Recta.Name.ToString
                Recta = Nothing
                Try
                    Dim P As PictureBox = S_MAINPICTUREBOX.Controls(S_NAM)
                    P.Left = I_RIGHTMAX + 1
                    P = Nothing
                Catch ex As Exception

                End Try
            End If
        Next
        Call S_RET_PICPRINT()
        S_EDITCHECK = True
    End Sub
    ''' <summary>
    ''' Horizontal counterpart of S_RET_ALIGNUPDOWN: it makes the gaps equal across the span from
    ''' the smallest Left to the largest Left+Width, sorts rows by WLeft, and leaves the last row in
    ''' place.
    ''' </summary>
    Private Sub S_RET_ALIGNLEFTRIGHT()                                '左右間隔に整列
        Dim I_SHAPEMAXCOUNT As Integer = 0 'シェイプ数
        Dim I_RECTIDX As Integer = 0
        If PF_TABLEEXISTS("SWLocated", 1, Nothing, False) Then
            PD_SQLWORK = "DROP TABLE SWLocated"
            PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        End If
        ' This version of the scratch table has no name column; shapes are found again through
        ' WIndex.
        PD_SQLWORK = "CREATE TABLE SWLocated (AutoNo INTEGER IDENTITY(1,1) PRIMARY KEY,WIndex LONG, WTop LONG, WHeight LONG, WLeft LONG, WWidth LONG)"
        PF_EXECUTENONQUERY(PD_SQLWORK, 1, False)
        S_ADP = New OleDb.OleDbDataAdapter("Select * From SWLocated", PD_connection_WORK)
        S_TBL = New DataTable
        S_ADP.Fill(S_TBL)
        For Index As Integer = 0 To S_SHAPECONTAINER.Shapes.Count - 1
            If TypeOf S_SHAPECONTAINER.Shapes(Index) Is RectangleShape Then
                Dim Recta As RectangleShape = S_SHAPECONTAINER.Shapes(Index)
                If Recta.Tag Is Nothing Then Continue For
                If Not IsNumeric(Recta.Tag.ToString) Then Continue For
                If Recta.BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For
                I_RECTIDX = Recta.Tag
                If S_PRINTIMAGE(I_RECTIDX).sLOCK Then Continue For
                I_SHAPEMAXCOUNT = I_SHAPEMAXCOUNT + 1
                S_ROW = S_TBL.NewRow
                S_ROW.Item("Windex") = Index
                S_ROW.Item("WTop") = Recta.Top
                S_ROW.Item("WHeight") = Recta.Height
                S_ROW.Item("WLeft") = Recta.Left
                S_ROW.Item("WWidth") = Recta.Width
                S_TBL.Rows.Add(S_ROW)
                Recta = Nothing
            End If
        Next Index
        S_CMD = New OleDb.OleDbCommandBuilder(S_ADP)
        S_ADP.Update(S_TBL)
        S_CMD.Dispose()
        If I_SHAPEMAXCOUNT = 0 Then Exit Sub
        Dim F_LEFT As Single
        Dim F_RIGHT As Single
        Dim F_WIDTH As Single
        Dim F_GAP As Single
        PD_SQLWORK = "SELECT Min([WLeft]) AS LeftMin, Max([WLeft]+[WWidth]) AS RightMax, Sum([WWidth]) AS WidthSum From SWLocated"
        S_ADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        S_TBL = New DataTable
        S_ADP.Fill(S_TBL)
        F_LEFT = S_TBL.Rows(0).Item("LeftMin").ToString
        F_RIGHT = S_TBL.Rows(0).Item("RightMax").ToString
        F_WIDTH = S_TBL.Rows(0).Item("WidthSum").ToString
        F_GAP = F_RIGHT - F_LEFT - F_WIDTH
        If I_SHAPEMAXCOUNT - 1 <> 0 Then F_GAP = F_GAP / (I_SHAPEMAXCOUNT - 1)
        PD_SQLWORK = "SELECT * FROM SWLocated Order By WLeft"
        S_ADP = New OleDb.OleDbDataAdapter(PD_SQLWORK, PD_connection_WORK)
        S_TBL = New DataTable
        S_ADP.Fill(S_TBL)
        For idx As Integer = 0 To S_TBL.Rows.Count - 2             '左端と右端を除く
            ' Looks the shape up by its recorded position in S_SHAPECONTAINER.Shapes, which relies
            ' on that collection keeping the same order between the staging loop and here.
            Dim B As RectangleShape = S_SHAPECONTAINER.Shapes(CInt(S_TBL.Rows(idx).Item("WIndex").ToString))
            I_RECTIDX = B.Tag
            B.Left = CInt(F_LEFT)
            S_PRINTIMAGE(I_RECTIDX).sRECTLEFT = F_LEFT * PD_PIXELSMM_X / S_RATE - S_PAPERMARGIN_LEFT
            S_NAM = "Move" & B.Name.ToString
            B = Nothing
            Try
                Dim P As PictureBox = S_MAINPICTUREBOX.Controls(S_NAM)
                P.Left = CInt(F_LEFT) + 1
                P = Nothing
            Catch ex As Exception

            End Try
            ' The next left is this one plus its width plus one gap.
            F_LEFT = F_LEFT + F_GAP + CSng(S_TBL.Rows(idx).Item("WWidth").ToString)
        Next
        Call S_RET_PICPRINT()
        S_EDITCHECK = True
    End Sub
    ''' <summary>
    ''' Sends the qualifying shapes behind all other shapes, removing each companion PictureBox
    ''' first; any error is shown in a message box.
    ''' </summary>
    Private Sub S_RET_REAR()                                            '背面に回す
        Try
            Dim S_WORK As String = Nothing
            For Each item As Shape In S_SHAPECONTAINER.Shapes
                If TypeOf item Is RectangleShape Then
                    Dim Recta As RectangleShape = item
                    If Recta.Tag Is Nothing Then Continue For
                    If Not IsNumeric(Recta.Tag.ToString) Then Continue For
                    If Recta.BorderStyle <> Drawing2D.DashStyle.Solid Then Continue For
                    If S_PRINTIMAGE(Recta.Tag).sLOCK Then Continue For
                    S_WORK = S_WORK & "," & Recta.Name.ToString
                    Recta = Nothing
                End If
            Next
            If S_WORK = Nothing Then Exit Sub
            S_WORK = S_WORK.Substring(1)
            Dim S_NAMEARR() As String = S_WORK.Split(",")
            For idx As Integer = 0 To S_NAMEARR.Length - 1
                For Each item As Shape In S_SHAPECONTAINER.Shapes
                    If item.Name Is Nothing Then Continue For
                    If S_NAMEARR(idx) = item.Name.ToString Then
                        S_NAM = "Move" & item.Name.ToString
                        Try
                            Dim P As PictureBox = S_MAINPICTUREBOX.Controls(S_NAM)
                            ' Disposes the companion control rather than moving it.
                            P.Dispose()
                        Catch ex As Exception

                        End Try
                        ' Each SendToBack puts the shape behind every other, so the last name in
                        ' the list ends up backmost.
                        item.SendToBack()
                        Exit For
                    End If
                Next
            Next
            Call S_RET_PICPRINT()
            S_EDITCHECK = True
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
End Class
