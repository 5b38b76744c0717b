' Shows one note as a window that paints part of mBmp according to mViewState: the top half when
' normal, the top or bottom half when flashing, or a horizontally wrapped strip when scrolling.
' Mouse handlers let the user drag the note and pull it back inside the desktop rectangle on
' release. Hovering while focused overlays the next timer date. The context menu and a double
' click either delete the note through sModule or hand its text and color back to mainForm for
' editing. The public fields hold per-note state that code outside these handlers sets and reads.
Option Explicit On
Imports System.Drawing.Drawing2D

Public Class mForm

#Region "インスタンス変数"
    ''' <summary>
    ''' Client-area point where the last press landed; mForm_MouseMove measures each move against
    ''' it.
    ''' </summary>
    Private mousePoint As Point
    ''' <summary>
    ''' Two equal halves stacked vertically: mForm_Paint copies one half-height band at a time into
    ''' the form's top-left corner.
    ''' </summary>
    Public mBmp As Bitmap
    Public str As String
    Public mColor As sModule.eColor
    ''' <summary>
    ''' Only read in FLASH state: True paints the bottom half of mBmp, False the top half.
    ''' </summary>
    Public mViewFlash As Boolean = False
    Public mViewState As sModule.viewState
    Public mFIntCnt As Integer = 0
    ''' <summary>
    ''' Scroll offset in pixels for HSCROLL painting; it must stay between 0 and mBmp.Width, or one
    ''' of the two source rectangles gets a negative width.
    ''' </summary>
    Public mHSIntCnt As Integer = 0
    Public mVSIntCnt As Integer = 0
    Public mAutoActionInterval As sModule.eActionTimer = sModule.eActionTimer.LEVEL3
    Public mAutoActionDT As Date = Date.MaxValue
    ''' <summary>
    ''' Date.MaxValue means there is no next timer; hover and paint show the overlay only when the
    ''' value differs from it.
    ''' </summary>
    Public mFlashDT As Date = Date.MaxValue
    Public mtFlashCnt As Integer = 0
    Public mFYear As String = Nothing
    Public mFMonth As String = Nothing
    Public mFDay As String = Nothing
    Public mFHour As String = Nothing
    Public mFMin As String = Nothing
    Public mFWeekDay As String = Nothing
    Public mFLASHToNORMAL As Boolean = False
    Public mIsFlashActivated As Boolean = False
    ''' <summary>
    ''' Set by mForm_MouseHover; while True, mForm_Paint draws the next-timer box over the bitmap.
    ''' </summary>
    Public mIsFlashDateView As Boolean = False
    Public mDateViewCnt As Integer = 0
    Public mFlashDate As String = Nothing
#End Region
    Public mFirstSize As Size

    Public Sub New()
        InitializeComponent()
        ' mForm_MouseDown has no Handles clause, so this AddHandler is its only hookup, and
        ' dragging needs it to set mousePoint.
        AddHandler MouseDown, AddressOf mForm_MouseDown
    End Sub

#Region "イベントハンドラー"
    Private Sub mForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ContextMenuStrip = ContextMenuStrip1
        ' Double buffering with all painting done in WM_PAINT keeps full-bitmap repaints from
        ' flickering.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.UpdateStyles()
        Me.ShowIcon = False
        ' As an owned form, the note stays above nvForm and minimizes with it.
        Me.Owner = mainForm.nvForm
        Me.ToolTip1.ShowAlways = True
    End Sub

    Private Sub mForm_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseHover
        If (Me.Focused = True) Then
            mIsFlashDateView = True
            If mFlashDT <> Date.MaxValue Then
                Dim s As String = "次回タイマー" + vbCrLf + mFlashDT.ToString("f")

                Dim g As Graphics = Me.CreateGraphics
                Const emargin As Single = 1.0F
                ' Measured with the same sFont and smFormat as the overlay in mForm_Paint, plus a
                ' 1-pixel margin, so the enlarged form fits the box drawn there.
                Dim w As Integer = g.MeasureString(s, sFont, New Drawing.Point(0, 0), smFormat).Width + emargin
                Dim h As Integer = g.MeasureString(s, sFont, New Drawing.Point(0, 0), smFormat).Height + emargin
                g.Dispose()

                ' The form only grows: a 120x40 note with a 150x30 text becomes 150x40.
                If (Me.Width < w Or Me.Height < h) Then
                    Me.Size = New Size(Math.Max(Me.Width, w), Math.Max(Me.Height, h))
                End If

                Me.Invalidate()
            End If
        End If
    End Sub
    Private Sub mForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' mForm_MouseMove drags the note from this grab point; a press on a flashing note ends the
        ' flash at Timer1_Tick's next toggle.
        mousePoint = e.Location
        If mViewState = sModule.viewState.FLASH Then mFLASHToNORMAL = True
    End Sub
    Private Sub mForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' mousePoint is in client coordinates, and the window moves under the cursor, so e.X -
        ' mousePoint.X is the drift since the last move; the grab offset stays fixed while
        ' dragging.
        If (e.Button And MouseButtons.Left) = MouseButtons.Left Then
            Me.Left += (e.X - mousePoint.X)
            Me.Top += (e.Y - mousePoint.Y)
        End If
    End Sub

    Private Sub mForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The destination is always (0,0) at mBmp.Width by half the bitmap height, and only the
        ' source band changes; any other state paints no bitmap.
        Select Case mViewState
            Case sModule.viewState.NORMAL
                e.Graphics.DrawImage(mBmp, _
                                     New Rectangle(0, 0, mBmp.Width, mBmp.Height \ 2), _
                                     New Rectangle(0, 0, mBmp.Width, mBmp.Height \ 2), _
                                     GraphicsUnit.Pixel)
            Case sModule.viewState.FLASH
                If (mViewFlash = True) Then
                    e.Graphics.DrawImage(mBmp, _
                                         New Rectangle(0, 0, mBmp.Width, mBmp.Height \ 2), _
                                         New Rectangle(0, mBmp.Height \ 2, mBmp.Width, mBmp.Height \ 2), _
                                         GraphicsUnit.Pixel)
                Else
                    e.Graphics.DrawImage(mBmp, _
                                         New Rectangle(0, 0, mBmp.Width, mBmp.Height \ 2), _
                                         New Rectangle(0, 0, mBmp.Width, mBmp.Height \ 2), _
                                         GraphicsUnit.Pixel)
                End If
            Case sModule.viewState.HSCROLL
                ' The strip wraps around: with width 100 and mHSIntCnt 30, source columns 30..99
                ' land at 0..69 and source columns 0..29 fill 70..99.
                e.Graphics.DrawImage(mBmp, _
                                     New Rectangle(0, 0, mBmp.Width - mHSIntCnt, mBmp.Height \ 2), _
                                     New Rectangle(mHSIntCnt, 0, mBmp.Width - mHSIntCnt, mBmp.Height \ 2), _
                                     GraphicsUnit.Pixel)
                e.Graphics.DrawImage(mBmp, _
                                     New Rectangle(mBmp.Width - mHSIntCnt, 0, mHSIntCnt, mBmp.Height \ 2), _
                                     New Rectangle(0, 0, mHSIntCnt, mBmp.Height \ 2), _
                                     GraphicsUnit.Pixel)
        End Select

        If (mIsFlashDateView = True) Then
            If mFlashDT <> Date.MaxValue Then
                Dim s As String = "次回タイマー" + vbCrLf + mFlashDT.ToString("f")
                ' The box starts at (1,1) and is sized from the measured text plus 1; gray text at
                ' (2,2) under black text at (1,1) gives a one-pixel shadow.
                e.Graphics.FillRectangle(Brushes.Wheat, New Rectangle(New Point(1, 1), _
                                                                      New Size(CInt(e.Graphics.MeasureString(s, _
                                                                                                             sFont, _
                                                                                                             New Drawing.Point(0, 0), _
                                                                                                             smFormat).Width + 1), _
                                                                               CInt(e.Graphics.MeasureString(s, _
                                                                                                             sFont, _
                                                                                                             New Drawing.Point(0, 0), _
                                                                                                             smFormat).Height + 1))))
                e.Graphics.DrawString(s, sFont, Brushes.Gray, 2, 2)
                e.Graphics.DrawString(s, sFont, Brushes.Black, 1, 1)
            End If
        End If
    End Sub


#Region "コンテキストメニュー"
    Private Sub 削除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 削除ToolStripMenuItem.Click
        ' Removal of the note is left entirely to sModule.delmForm.
        sModule.delmForm(Me)
    End Sub
    Private Sub 修正ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 修正ToolStripMenuItem.Click
        ' Brings mainForm back to normal state and loads this note's color and text into it; dForm
        ' = Me records which note is being edited.
        mainForm.Visible = True
        mainForm.WindowState = FormWindowState.Normal
        mainForm.Activate()
        mainForm.selColor = mColor
        mainForm.TextBox1.Text = str
        mainForm.dForm = Me
        If (mainForm.IsFormStateWriteON = False) Then mainForm.mainFormStateWritingON()
    End Sub
#End Region

    ''' <summary>
    ''' Same steps as the 修正 menu item, so a change to one should be made to both.
    ''' </summary>
    Private Sub mForm_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        mainForm.Visible = True
        mainForm.WindowState = FormWindowState.Normal
        mainForm.Activate()
        mainForm.selColor = mColor
        mainForm.TextBox1.Text = str
        mainForm.dForm = Me
        If (mainForm.IsFormStateWriteON = False) Then mainForm.mainFormStateWritingON()
    End Sub

    Private Sub mForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Each test keeps at least deskTopMargin pixels of the note inside deskTopRect; e.g. with
        ' rect left 0, margin 10 and width 200, a Left below -190 is set to -190 so Right is 10.
        If Me.Right - mainForm.deskTopMargin < mainForm.deskTopRect.Left Then
            Me.Left = mainForm.deskTopRect.Left - Me.Width + mainForm.deskTopMargin
        End If

        If Me.Bottom - mainForm.deskTopMargin < mainForm.deskTopRect.Top Then
            Me.Top = mainForm.deskTopRect.Top - Me.Height + mainForm.deskTopMargin
        End If

        If Me.Left + mainForm.deskTopMargin > mainForm.deskTopRect.Right Then
            Me.Left = mainForm.deskTopRect.Right - mainForm.deskTopMargin
        End If

        If Me.Top + mainForm.deskTopMargin > mainForm.deskTopRect.Bottom Then
            Me.Top = mainForm.deskTopRect.Bottom - mainForm.deskTopMargin
        End If
    End Sub
#End Region

End Class
