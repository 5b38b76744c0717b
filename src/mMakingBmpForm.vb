''' <summary>
''' Renders Str in mFont on this form and turns the capture into a two-state bitmap of the kind
''' mForm paints. Paint resizes the form to fit the measured text, so getFormSize and getStringBmp
''' call Refresh first to get a size that matches the current Str. getStringBmp enlarges each
''' captured pixel into a 3x3 cell and drops rows that have no dark pixel. It then returns a normal
''' top half stacked over a recolored bottom half.
''' </summary>
Public Class mMakingBmpForm
#Region "インスタンス変数"
    Public fSize As Integer = 9
    ''' <summary>
    ''' Built once from fSize's initial value; assigning fSize later does not change mFont.
    ''' </summary>
    Public mFont As New Font("ＭＳ　ゴシック", fSize, FontStyle.Regular)
    Public Str As String
    ''' <summary>
    ''' Gray level used for the background part of every cell.
    ''' </summary>
    Public borderGray As Integer = 40
    ''' <summary>
    ''' A captured pixel whose average RGB is below this counts as text.
    ''' </summary>
    Public gLimit As Integer = 150
#End Region
    Public sFormat As StringFormat = New StringFormat()

#Region "イベントハンドラー"
    Private Sub mMakingBmpForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Sizing happens inside Paint, so any Refresh first fits the form to Str before drawing
        ' it.
        Me.Size = New Size(CInt(e.Graphics.MeasureString(Str, mFont, New Drawing.Point(0, 0), sFormat).Width + 1), _
                           CInt(e.Graphics.MeasureString(Str, mFont, New Drawing.Point(0, 0), sFormat).Height + 1))
        e.Graphics.DrawString(Str, mFont, Brushes.Black, 0, 0, sFormat)
    End Sub
#End Region

#Region "デリゲートメソッド"
    '! @attention 外から呼ぶとコントロールサイズを作ってしまい、一瞬見えるので注意が必要
    Public Function getFormSize() As Size
        ' Refresh paints synchronously, and Paint sets Size, so the returned size matches Str.
        Me.Refresh()
        Return Me.Size
    End Function
    Public Function getStringBmp(ByVal c As sModule.eColor) As Bitmap
        Dim org As Bitmap
        Dim stringBmp, gStringBmp As Bitmap
        Dim lineList As List(Of Integer)
        Dim py As Integer
        Dim px As Integer
        Dim pr, pg, pb, pl As Integer
        Dim y, x, vMargin, cY As Integer
        Dim isWhite As Boolean

        Me.Refresh()
        ' Captured after Refresh, so the client area already fits the text.
        org = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)
        Me.DrawToBitmap(org, Me.ClientRectangle)
        ' Every source pixel maps to a 3x3 cell at (px*3, py*3).
        stringBmp = New Bitmap(org.Width * 3, org.Height * 3)
        lineList = New List(Of Integer)()

        ' A row is kept only if at least one of its pixels is dark; rows with no dark pixel,
        ' including blank rows between lines, are dropped.
        For py = 0 To org.Height - 1
            '! @brief 白のみ対策（白か否かで使用するbrushが異なる）
            isWhite = True

            For px = 0 To org.Width - 1
                '! @brief 文字色のつまり防止
                '! @details 常時ある周囲1ピクセル(-1:不透明，*:透明，#:文字色)
                '! $++
                '! +#+ => Center
                '! ++$ => Butt
                For sy = 0 To 2
                    For sx = 0 To 2
                        ' The right column and bottom row of each cell are black, so cells are
                        ' separated by black grid lines.
                        If sy = 2 OrElse sx = 2 Then
                            stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Black)
                        Else
                            stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.FromArgb(borderGray, borderGray, borderGray))
                        End If
                    Next
                Next

                pr = org.GetPixel(px, py).R
                pg = org.GetPixel(px, py).G
                pb = org.GetPixel(px, py).B
                ' Average brightness: (90,120,150) gives 120, which is below 150, so it is text;
                ' white gives 255 and is not.
                pl = CInt((pr + pg + pb) / 3)

                If (pl < gLimit) Then
                    isWhite = False

                    ' A dark pixel recolors only the 2x2 gray part of its cell with the chosen
                    ' color; Case Else falls back to red.
                    For sy = 0 To 1
                        For sx = 0 To 1
                            Select Case c
                                Case eColor.RED
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Red)
                                Case eColor.GREEN
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Green)
                                Case eColor.BLUE
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Blue)
                                Case eColor.CYAN
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Cyan)
                                Case eColor.YELLOW
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Yellow)
                                Case eColor.MAZENDA
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Magenta)
                                Case eColor.ORENGE
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Orange)
                                Case eColor.WHITE
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.FromArgb(&HFE, &HFE, &HFF))
                                Case Else
                                    stringBmp.SetPixel(px * 3 + sx, py * 3 + sy, Color.Red)
                            End Select
                        Next
                    Next
                End If
            Next

            If isWhite = False Then
                ' Stores the row index in org, which the copy loop multiplies by 3 to find the
                ' row's cells.
                lineList.Add(py)
            End If
        Next

        org.Dispose()
        vMargin = 1
        ' With 8 kept rows: 8*3*2 + 2 = 50 pixels high, so each half is 25 rows, one black top
        ' line plus 24 copied rows.
        gStringBmp = New Bitmap(stringBmp.Width, (lineList.Count * 3) * 2 + vMargin * 2)

        '! @details @a vMargin 分の上に黒
        For x = 0 To gStringBmp.Width - 1
            gStringBmp.SetPixel(x, 0, Color.Black)
        Next

        cY = 0
        For Each y In lineList
            For sy = 0 To 2
                For sx = 0 To stringBmp.Width - 1
                    ' Kept rows are packed one after another by cY, so blank rows leave no gap,
                    ' and they sit vMargin rows below the black top line.
                    gStringBmp.SetPixel(sx, cY * 3 + sy + vMargin, stringBmp.GetPixel(sx, y * 3 + sy))
                Next
            Next

            cY += 1
        Next

        stringBmp.Dispose()
        '! ボーダー色下全面をボーダー色に塗る処理（ボーダー色指定）
        Dim borderGrayColor As Color = Color.FromArgb(borderGray, borderGray, borderGray)
        ' Each top-half pixel is mirrored to the same x in the bottom half: gray becomes the
        ' chosen color, black stays black, and anything else becomes gray, so text and background
        ' swap colors.
        For py = 0 To gStringBmp.Height \ 2 - 1
            For px = 0 To gStringBmp.Width - 1
                If (gStringBmp.GetPixel(px, py) = borderGrayColor) Then
                    Select Case c
                        Case eColor.RED
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Red)
                        Case eColor.GREEN
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Green)
                        Case eColor.BLUE
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Blue)
                        Case eColor.CYAN
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Cyan)
                        Case eColor.YELLOW
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Yellow)
                        Case eColor.MAZENDA
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Magenta)
                        Case eColor.ORENGE
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Orange)
                        Case eColor.WHITE
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.FromArgb(&HFE, &HFE, &HFF))
                        Case Else
                            gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Red)
                    End Select

                ElseIf (gStringBmp.GetPixel(px, py) = Color.FromArgb(0, 0, 0)) Then
                    gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, Color.Black)
                Else
                    gStringBmp.SetPixel(px, py + gStringBmp.Height \ 2, borderGrayColor)
                End If
            Next
        Next

        Return gStringBmp
    End Function
#End Region

End Class
