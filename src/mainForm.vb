' Drives the main window of a desktop note program: it paints its own image buttons, a four-digit
' clock and a color selector, drags the window and keeps it on screen, and turns typed text into
' note windows (mForm) kept in mFormList. Timer1 ticks every 100 ms and drives the clock, the
' selector blink and each note's FLASH and HSCROLL states, with setNextFDT choosing when a note
' flashes next. Notes are read from Dmemo.xml in the user data folder at startup through
' getInitData and createmForm, and dataSave writes them back when the window closes. mFdata is the
' serialized form of one note.
Option Strict On

Imports System
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class mainForm
    ''' <summary>
    ''' Every note window made by createmForm is added here; Timer1_Tick, dataSave and the tray
    ''' restore all walk this list.
    ''' </summary>
    Public mFormList As List(Of mForm)
    ''' <summary>
    ''' Note being edited, if any; writeMemo puts the new note at its location and removes it, and
    ''' the cancel button clears it.
    ''' </summary>
    Public dForm As Form
    Public nvForm As Form
    ''' <summary>
    ''' Timer1 interval in milliseconds; the tick counts below (blink, flash toggle, date view) are
    ''' multiples of it.
    ''' </summary>
    Public Const flashInterval As Integer = 100

    Public Const fIntCntNum As Integer = 10
    ''' <summary>
    ''' Ticks between flips of a flashing note's mViewFlash, so at 100 ms one flash phase lasts 400
    ''' ms.
    ''' </summary>
    Public Const tDelayFlash As Integer = 4
    Public Const tDelayV As Integer = 2
    Public tDcnt As Integer
    Dim rnd As Random

    ''' <summary>
    ''' Ticks a note keeps its date view before its size returns to mFirstSize; the test is "greater
    ''' than", so it runs about 31 ticks.
    ''' </summary>
    Public Const tDateViewCntNum As Integer = 30
    ''' <summary>
    ''' Chosen note color as an eColor value numbered from 1, which maps to one cell of the selector
    ''' image.
    ''' </summary>
    Public selColor As Integer
    Dim xmlFileName As String
    Dim CLMargin As Integer
    Dim CTMargin As Integer 'コントロール上マージン
    Dim CBtMargin As Integer
    ''' <summary>
    ''' Pixel pitch of one cell in both the digit strip and the selector grid.
    ''' </summary>
    Const blBmpBNum As Integer = 18
    Dim IsBlankPaint As Boolean
    Dim blCounter As Integer
    Const blLimit As Integer = 3
    'blLimitカウント後　IsBlankPaintフラグ反転
    Public FormHeightS As Integer
    Public FormHeightL As Integer
    ''' <summary>
    ''' Mouse position in client coordinates at the last MouseDown; the drag in mainForm_MouseMove
    ''' moves the window by the offset from it.
    ''' </summary>
    Dim mPoint As Point
    'BtWriteボタン関連変数
    Dim IsBtWriteON As Boolean
    Dim BtWriteRect As Drawing.Rectangle
    Dim BtWriteSrcRectOFF As Drawing.Rectangle
    Dim BtWriteSrcRectON As Drawing.Rectangle
    'BtCancelボタン関連変数
    Dim IsBtCancelON As Boolean
    Dim BtCancelRect As Drawing.Rectangle
    Dim BtCancelSrcRectOFF As Drawing.Rectangle
    Dim BtCancelSrcRectON As Drawing.Rectangle
    Dim IsBtCancelView As Boolean
    'IsBtCancelViewはBtCancelボタンの表示のみに用いられる
    'BtMoveボタン関連変数
    Dim BtMoveRect As Drawing.Rectangle
    Dim BtMoveSrcRectOFF As Drawing.Rectangle
    Dim BtMoveSrcRectON As Drawing.Rectangle
    Dim IsBtMoveOn As Boolean
    'BtMinボタン関連変数
    Dim BtMinRect As Drawing.Rectangle
    Dim BtMinSrcRectOFF As Drawing.Rectangle
    Dim BtMinSrcRectON As Drawing.Rectangle
    Dim IsBtMinOn As Boolean
    'BtCloseボタン関連変数
    Dim BtCloseRect As Drawing.Rectangle
    Dim BtCloseSrcRectOFF As Drawing.Rectangle
    Dim BtCloseSrcRectON As Drawing.Rectangle
    Dim IsBtCloseOn As Boolean
    'セレクタービュー関連変数
    Dim IsSelectorView As Boolean
    Dim BtSelectorRect As Drawing.Rectangle
    '時計ビュー関連変数
    Dim WatRect() As Drawing.Rectangle
    Dim IsWatView As Boolean
    Dim HM() As Integer
    Dim ColonRect As Drawing.Rectangle
    Dim ColonSrcRect As Drawing.Rectangle
    Dim IsColonView As Boolean
    Public IsFormStateWriteON As Boolean

    ''' <summary>
    ''' Gates hover highlighting of the write and cancel buttons; writeMemo clears it and Timer1
    ''' sets it again after more than MMCntLim ticks.
    ''' </summary>
    Dim IsEnableMouseMove As Boolean
    Dim MMCnt As Integer
    Dim MMCntLim As Integer
    ''' <summary>
    ''' Primary screen working area, read once at load; mainForm_MouseUp keeps the window inside it.
    ''' </summary>
    Public deskTopRect As Rectangle
    Public Const deskTopMargin As Integer = 15

    Public Sub New()
        InitializeComponent()
        AddHandler Paint, AddressOf mainForm_Paint
        AddHandler MouseMove, AddressOf mainForm_MouseMove
        AddHandler MouseDown, AddressOf mainForm_MouseDown
        AddHandler MouseUp, AddressOf mainForm_MouseUp
        AddHandler MouseLeave, AddressOf mainForm_MouseLeave
        AddHandler Resize, AddressOf mainForm_Resize
        AddHandler FormClosing, AddressOf mainForm_FormClosing
    End Sub

    Private Sub mainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mFormList = New List(Of mForm)
        rnd = New Random
        ' Four clock digits: hour tens, hour ones, minute tens, minute ones, filled by
        ' Timer1_Tick.
        HM = New Integer(3) {}
        WatRect = New Drawing.Rectangle(3) {}
        CLMargin = 2
        CTMargin = 1
        CBtMargin = 1
        MMCntLim = 5
        ' Data file path under the per-user application data folder; dataSave creates that folder
        ' when it is missing.
        xmlFileName = Path.Combine(System.Windows.Forms.Application.UserAppDataPath, "Dmemo.xml")
        deskTopRect = Screen.PrimaryScreen.WorkingArea
        nvForm = New Form
        selColor = eColor.RED
        ' Each bar button starts at the previous one's Right plus CBtMargin, so these calls must
        ' run in this order; the write button then goes below the move button.
        setButton(My.Resources.bar_Move, CBtMargin, CBtMargin, BtMoveRect, BtMoveSrcRectOFF, BtMoveSrcRectON)
        setButton(My.Resources.bar_Min, BtMoveRect.Right + CBtMargin, CBtMargin, BtMinRect, BtMinSrcRectOFF, BtMinSrcRectON)
        setButton(My.Resources.bar_Close, BtMinRect.Right + CBtMargin, CBtMargin, BtCloseRect, BtCloseSrcRectOFF, BtCloseSrcRectON)
        setButton(My.Resources.bt_write, CLMargin, BtMoveRect.Bottom + CTMargin, BtWriteRect, BtWriteSrcRectOFF, BtWriteSrcRectON)
        ' The selector and the clock share the spot right of the write button; the writing state
        ' decides which of them is shown.
        BtSelectorRect = New Drawing.Rectangle(BtWriteRect.Right + CLMargin, BtWriteRect.Y, _
                                               My.Resources.selcolor.Width, My.Resources.selcolor.Height)
        setButton(My.Resources.bt_cancel, BtSelectorRect.Right + CLMargin, BtWriteRect.Y, BtCancelRect, BtCancelSrcRectOFF, BtCancelSrcRectON)
        ' The colon is cut from the digit strip behind digit 9 and stands between hours and minutes.
        ColonSrcRect = New Drawing.Rectangle(blBmpBNum * 10, 0, My.Resources.digit.Width - blBmpBNum * 10, 28)
        Dim x As Integer = BtWriteRect.Right + CLMargin
        ' Centers the 28-pixel-high digits vertically on the write button.
        Dim y As Integer = BtWriteRect.Y + (BtWriteRect.Height - 28) \ 2
        ' Places digits 0 and 1, then the colon before digit 2; for example with x starting at 50
        ' the hour digits sit at 50 and 69, the colon at 88, and the minute digits follow it.
        For i As Integer = 0 To 3
            If i = 2 Then
                ColonRect = New Drawing.Rectangle(x, y, ColonSrcRect.Width, 28)
                x += ColonRect.Width
            End If
            WatRect(i) = New Drawing.Rectangle(x, y, 19, 28)
            x += 19
        Next
        IsColonView = True
        ' Runs only after every rectangle exists, since it sizes the client area from them.
        mainFormStateWritingOFF()
        Timer1.Interval = flashInterval
        Timer1.Start()
        ' Loaded last because createmForm needs mFormList and rnd from above.
        getInitData()
    End Sub

    ' Each button image holds its OFF frame on the left half and its ON frame on the right.
    Private Sub setButton(ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer, ByRef rect As Drawing.Rectangle, _
                          ByRef srcOFF As Drawing.Rectangle, ByRef srcON As Drawing.Rectangle)
        ' Example: a 40x20 image gives a 20x20 button, with the OFF source at x 0 and the ON
        ' source at x 20.
        rect = New Drawing.Rectangle(x, y, bmp.Width \ 2, bmp.Height)
        srcOFF = New Drawing.Rectangle(0, 0, rect.Width, rect.Height)
        srcON = New Drawing.Rectangle(rect.Width, 0, rect.Width, rect.Height)
    End Sub

    ''' <summary>
    ''' Handles the buttons by position in the order written; the bar, write and cancel areas come
    ''' first, and the selector changes selColor as four cells a row numbered from 1, so a click 40
    ''' px right and 20 px down gives row 1, column 2 and selColor 1*4 + 2 + 1 = 7.
    ''' </summary>
    Private Sub mainForm_MouseDown _
        (ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Stored before the button checks, so any press, on a button or not, gives the drag its
        ' starting point.
        mPoint = e.Location
        ' The first click on the write button opens the writing state, and a second click in that
        ' state writes the note.
        If BtWriteRect.Contains(e.Location) Then
            If IsFormStateWriteON = True Then
                writeMemo()
            Else
                mainFormStateWritingON()
            End If
        ElseIf IsBtCancelView = True And BtCancelRect.Contains(e.Location) Then
            TextBox1.Text = ""
            dForm = Nothing
            mainFormStateWritingOFF()
        ElseIf BtMinRect.Contains(e.Location) Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        ElseIf BtCloseRect.Contains(e.Location) Then
            Me.Close()
        ElseIf IsSelectorView = True And BtSelectorRect.Contains(e.Location) Then
            ' Four cells a row, numbered from 1 as eColor.
            selColor = ((e.Y - BtSelectorRect.Y) \ blBmpBNum) * 4 + (e.X - BtSelectorRect.X) \ blBmpBNum + 1
        End If
    End Sub

    ''' <summary>
    ''' Writes TextBox1 as a note in selColor below the main window, or in dForm's place, removing
    ''' dForm; then back to the clock state. An empty TextBox1 writes nothing.
    ''' </summary>
    Private Sub writeMemo()
        ' An empty box returns before anything changes, so the window stays in the writing state
        ' and dForm is kept.
        If TextBox1.Text = "" Then Return
        ' A new note goes to the main window's lower-left corner, with flashDt Nothing so
        ' createmForm works out its first flash from the text.
        Dim d As New mFdata(TextBox1.Text, New Point(Me.Left, Me.Bottom), selColor, Nothing)
        If dForm IsNot Nothing Then
            d.pt = dForm.Location
            ' The edited note's location is taken over before delmForm is called, so the new note
            ' appears where the old one was.
            delmForm(CType(dForm, mForm))
        End If
        createmForm(New List(Of mFdata) From {d})
        TextBox1.Text = ""
        dForm = Nothing
        ' Hover highlighting of write and cancel stays off until Timer1 turns it back on six ticks
        ' later, about 600 ms.
        IsEnableMouseMove = False
        mainFormStateWritingOFF()
    End Sub
    ''' <summary>
    ''' Draws everything from the state flags alone; Timer1 invalidates the window each tick, so a
    ''' flag set by a mouse handler shows within 100 ms.
    ''' </summary>
    Private Sub mainForm_Paint _
        (ByVal sender As Object, _
         ByVal e As System.Windows.Forms.PaintEventArgs)
        'bar_Moveリソース処理
        If IsBtMoveOn = True Then
            e.Graphics.DrawImage _
                    (My.Resources.bar_Move, _
                     BtMoveRect, _
                     BtMoveSrcRectON, _
                     Drawing.GraphicsUnit.Pixel)
        Else
            e.Graphics.DrawImage _
                    (My.Resources.bar_Move, _
                     BtMoveRect, _
                     BtMoveSrcRectOFF, _
                     Drawing.GraphicsUnit.Pixel)
        End If
        'bar_Minリソース処理
        If IsBtMinOn = True Then
            e.Graphics.DrawImage _
                    (My.Resources.bar_Min, _
                     BtMinRect, _
                     BtMinSrcRectON, _
                     Drawing.GraphicsUnit.Pixel)
        Else
            e.Graphics.DrawImage _
                    (My.Resources.bar_Min, _
                     BtMinRect, _
                     BtMinSrcRectOFF, _
                     Drawing.GraphicsUnit.Pixel)
        End If
        'bar_Closeリソース処理
        If IsBtCloseOn = True Then
            e.Graphics.DrawImage _
                    (My.Resources.bar_Close, _
                     BtCloseRect, _
                     BtCloseSrcRectON, _
                     Drawing.GraphicsUnit.Pixel)
        Else
            e.Graphics.DrawImage _
                    (My.Resources.bar_Close, _
                     BtCloseRect, _
                     BtCloseSrcRectOFF, _
                     Drawing.GraphicsUnit.Pixel)
        End If
        'セレクタービュー処理
        If IsSelectorView = True Then
            ' The selector image is drawn into BtSelectorRect, whose size was taken from the same
            ' image, so it is not scaled.
            e.Graphics.DrawImage _
                    (My.Resources.selcolor, _
                     BtSelectorRect)
            'blankの点滅処理
            If IsBlankPaint = True Then
                ' Reverses the click mapping: selColor 7 gives column (7 - 1) Mod 4 = 2 and row 6
                ' \ 4 = 1, so the blank covers the cell 36 px right and 18 px down.
                Dim Xi As Integer = (selColor - 1) Mod 4
                Dim Yi As Integer = (selColor - 1) \ 4
                e.Graphics.DrawImage _
                    (My.Resources.blank, _
                     BtSelectorRect.X + blBmpBNum * Xi, _
                     BtSelectorRect.Y + blBmpBNum * Yi)
            End If
        End If

        'BtWriteボタン処理リソース処理
        If IsBtWriteON = True Then
            e.Graphics.DrawImage _
                    (My.Resources.bt_write, _
                     BtWriteRect, _
                     BtWriteSrcRectON, _
                     Drawing.GraphicsUnit.Pixel)
        Else
            e.Graphics.DrawImage _
                    (My.Resources.bt_write, _
                     BtWriteRect, _
                     BtWriteSrcRectOFF, _
                     Drawing.GraphicsUnit.Pixel)
        End If
        'BtCancelボタン処理リソース処理
        If IsBtCancelView = True Then
            ' The cancel hover flag is updated even while the button is hidden, so the flag only
            ' takes effect inside this view check.
            If IsBtCancelON = True Then
                e.Graphics.DrawImage _
                        (My.Resources.bt_cancel, _
                         BtCancelRect, _
                         BtCancelSrcRectON, _
                         Drawing.GraphicsUnit.Pixel)
            Else
                e.Graphics.DrawImage _
                        (My.Resources.bt_cancel, _
                         BtCancelRect, _
                         BtCancelSrcRectOFF, _
                         Drawing.GraphicsUnit.Pixel)
            End If
        End If

        '時計ビューの描写処理
        If IsWatView = True Then
            ' Example: HM(i) = 7 takes the 19x28 source at x 126 of the digit strip.
            For i As Integer = 0 To 3
                e.Graphics.DrawImage _
                        (My.Resources.digit, _
                         WatRect(i), _
                         New Drawing.Rectangle(blBmpBNum * HM(i), 0, _
                                               19, 28), _
                         Drawing.GraphicsUnit.Pixel)
            Next i
            If IsColonView = True Then
                e.Graphics.DrawImage _
                            (My.Resources.digit, _
                             ColonRect, _
                             ColonSrcRect, _
                             Drawing.GraphicsUnit.Pixel)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Recomputes every hover flag on each move, with the right and bottom edges left out as
    ''' Rectangle.Contains does, and drags the window while the left button is held.
    ''' </summary>
    Private Sub mainForm_MouseMove _
        (ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs)
        'BtWrite
        If e.X >= BtWriteRect.X And _
            e.X < BtWriteRect.Right And _
            e.Y >= BtWriteRect.Top And _
            e.Y < BtWriteRect.Bottom _
           And IsEnableMouseMove = True Then
            IsBtWriteON = True
        Else
            IsBtWriteON = False
        End If
        'BtCancel
        If e.X >= BtCancelRect.X And _
            e.X < BtCancelRect.Right And _
            e.Y >= BtCancelRect.Top And _
            e.Y < BtCancelRect.Bottom _
           And IsEnableMouseMove = True Then
            IsBtCancelON = True
        Else
            IsBtCancelON = False
        End If

        'BtMin
        If e.X >= BtMinRect.X And _
            e.X < BtMinRect.Right And _
            e.Y >= BtMinRect.Y And _
            e.Y < BtMinRect.Bottom Then
            IsBtMinOn = True
        Else
            IsBtMinOn = False
        End If
        'BtClose
        If e.X >= BtCloseRect.X And _
            e.X < BtCloseRect.Right And _
            e.Y >= BtCloseRect.Y And _
            e.Y < BtCloseRect.Bottom Then
            IsBtCloseOn = True
        Else
            IsBtCloseOn = False
        End If
        'BtMove
        If e.X >= BtMoveRect.X And _
            e.X < BtMoveRect.Right And _
            e.Y >= BtMoveRect.Top And _
            e.Y < BtMoveRect.Bottom Then
            IsBtMoveOn = True
        Else
            IsBtMoveOn = False
        End If

        'BtMove押された状態で移動
        If (e.Button And MouseButtons.Left) = _
                MouseButtons.Left Then
            ' No rectangle is tested here, so a press anywhere on the window drags it; because the
            ' window follows the cursor, each event's offset from mPoint is only the motion since
            ' the last event.
            Me.Left += e.X - mPoint.X
            Me.Top += e.Y - mPoint.Y
        End If

    End Sub
    'フォーム状態ステータスー初期化関数
    Public Sub mainFormStateWritingON()
        ' Width fits the three bar buttons and their margins; the height adds TextBox1's height to
        ' the bar and write rows.
        Me.ClientSize = _
            New Size _
            (BtMoveRect.Width + BtMinRect.Width + _
             BtCloseRect.Width + CBtMargin * 3 + 1, _
             BtMoveRect.Height + BtWriteRect.Height + _
             TextBox1.Height + CLMargin * 3 - 2)
        ' While writing, the selector takes the clock's place and the cancel button appears.
        IsFormStateWriteON = True
        'ViewS
        IsSelectorView = True
        IsBtCancelView = True
        IsWatView = False
    End Sub
    Public Sub mainFormStateWritingOFF()
        ' Same width as the writing state, but the height leaves out TextBox1, so the window
        ' shrinks to the bar and clock rows.
        Me.ClientSize = _
            New Size _
            (BtMoveRect.Width + BtMinRect.Width + _
             BtCloseRect.Width + CBtMargin * 3 + 1, _
            BtMoveRect.Height + BtWriteRect.Height + _
             CBtMargin * 2)
        IsFormStateWriteON = False
        'ViewS
        IsSelectorView = False
        IsBtCancelView = False
        IsWatView = True
    End Sub

    ''' <summary>
    ''' Saves the notes on every close, whether it comes from the close button or the tray menu's
    ''' exit item.
    ''' </summary>
    Private Sub mainForm_FormClosing _
        (ByVal sender As System.Object, _
         ByVal e As System.Windows.Forms.FormClosingEventArgs)
        NotifyIcon1.Visible = False
        dataSave()
    End Sub
    ''' <summary>
    ''' Returns True after writing every note in mFormList to xmlFileName, or False on any exception
    ''' from building the list, creating the folder, serializing or writing.
    ''' </summary>
    Public Function dataSave() As Boolean
        Try
            Dim mFdataList As List(Of mFdata)
            mFdataList = New List(Of mFdata)
            ' Each note is saved from the form's current Left and Top, so a dragged note keeps its
            ' new place, and mFlashDT is saved as text that createmForm reads back with
            ' Date.Parse.
            For Each frmx As mForm In mFormList
                mFdataList.Add _
                    (New mFdata _
                     (frmx.str, _
                      New Point(frmx.Left, frmx.Top), _
                      frmx.mColor, _
                      frmx.mFlashDT.ToString))
            Next
            ' File.WriteAllBytes does not create missing folders, so the user data folder is made first.
            If Not Directory.Exists _
                (System.Windows.Forms.Application.UserAppDataPath) Then
                Directory.CreateDirectory _
                    (System.Windows.Forms.Application.UserAppDataPath)
            End If
            Dim xmlSerial As _
                New System.Xml.Serialization.XmlSerializer _
                    (GetType(List(Of mFdata)))
            ' The list is serialized in memory first, so a failure leaves the file as it was;
            ' WriteAllBytes then replaces any existing file with the new list.
            Dim xmlBuffer As New MemoryStream()
            xmlSerial.Serialize(xmlBuffer, mFdataList)
            File.WriteAllBytes(xmlFileName, xmlBuffer.ToArray())
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' A missing file leaves no notes. On any read, parse or createmForm error the file is copied
    ''' to Dmemo.xml.bak, so the save at exit cannot lose its notes, and startup goes on with
    ''' whatever notes were made.
    ''' </summary>
    Public Sub getInitData()
        If File.Exists(xmlFileName) = True Then
            Try
                Dim mFdataList As List(Of mFdata)
                Dim xmlSerial As XmlSerializer = _
                           New XmlSerializer(GetType(List(Of mFdata)))
                ' The Using block closes the file before the Catch runs, so the handler's
                ' File.Copy works with no stream still open on it.
                Using xmlfstream As FileStream = _
                    New FileStream(xmlFileName, FileMode.Open)
                    mFdataList = _
                      CType(xmlSerial.Deserialize(xmlfstream),  _
                      List(Of mFdata)
                      )
                End Using
                createmForm(mFdataList)
            Catch ex As Exception
                ' The True argument overwrites an older backup, so only the latest failing file is
                ' kept.
                File.Copy(xmlFileName, xmlFileName & ".bak", True)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Makes, shows and lists one note a data item. An item with no flashDt takes its first flash
    ''' time from the <...> prefix through setNextFDT.
    ''' </summary>
    Public Sub createmForm(ByVal mFdataList As List(Of mFdata))
        ' Items are handled in order, so an exception partway stops the loop with the earlier
        ' notes already shown and listed.
        For Each d As mFdata In mFdataList
            Dim f As New mForm
            f.str = d.str
            ' d.col holds the number saved from mColor, cast back to eColor.
            f.mColor = CType(d.col, eColor)
            Dim bmpForm As New mMakingBmpForm
            bmpForm.Str = getViewString(d.str)
            bmpForm.Show()
            f.mBmp = bmpForm.getStringBmp(f.mColor)
            bmpForm.Dispose()
            ' The regex takes the text inside a leading angle-bracket prefix, so "<12:30>call"
            ' gives "12:30"; text with no prefix gives an empty string, which is still passed on.
            setG(New GetDateTimeString _
                     (System.Text.RegularExpressions.Regex.Match(d.str, "^<([^>]*)>").Groups(1).Value), f)
            f.StartPosition = FormStartPosition.Manual
            f.Location = d.pt
            ' The window is half the bitmap's height, and this size is kept in mFirstSize so
            ' Timer1 can restore it after a date view.
            f.Size = New Size(f.mBmp.Width, f.mBmp.Height \ 2)
            f.mFirstSize = f.Size
            ' A note with no saved time computes one, a saved time other than the Date.MaxValue
            ' text is parsed, and the Date.MaxValue text leaves mFlashDT untouched here.
            If String.IsNullOrEmpty(d.flashDt) Then
                setNextFDT(f)
            ElseIf d.flashDt <> Date.MaxValue.ToString Then
                f.mFlashDT = Date.Parse(d.flashDt)
            End If
            ' The first auto action comes after actionTimerMin minutes plus 0 to 119 random
            ' seconds, so notes loaded together do not all start scrolling at the same moment.
            f.mAutoActionDT = Date.Now.AddMinutes(actionTimerMin(f.mAutoActionInterval)). _
                    AddSeconds(rnd.Next(0, 120))
            f.Show()
            ' Once listed, a note is saved by dataSave and driven by Timer1.
            mFormList.Add(f)
        Next
    End Sub
    ''' <summary>
    ''' Sets mFlashDT to the first moment after now that fits the note's date parts, a part not
    ''' given repeating; no time means 0:00 and no minutes minute 0. Returns False when the parts
    ''' name no time or no such moment is left.
    ''' </summary>
    Public Function setNextFDT(ByVal f As mForm) As Boolean
        ' The concatenation is empty only when every part is Nothing or empty, that is, when the
        ' text named no date or time.
        If f.mFYear & f.mFMonth & f.mFDay & f.mFHour & f.mFMin & f.mFWeekDay = "" Then
            Return False
        End If
        ' Candidate hours: the given hour; every hour when only minutes are given, so a minute
        ' alone repeats hourly; otherwise midnight.
        Dim hours As New List(Of Integer)
        If f.mFHour IsNot Nothing Then
            hours.Add(CInt(f.mFHour))
        ElseIf f.mFMin IsNot Nothing Then
            hours.AddRange(Enumerable.Range(0, 24))
        Else
            hours.Add(0)
        End If
        Dim minute As Integer = If(f.mFMin Is Nothing, 0, CInt(f.mFMin))
        Dim day As Date = Date.Today
        ' A future year starts the scan at its January 1st; a past year matches no day, so the
        ' loop runs out and returns False.
        If f.mFYear IsNot Nothing AndAlso CInt(f.mFYear) > day.Year Then
            day = New Date(CInt(f.mFYear), 1, 1)
        End If
        ' Nine years of days hold every date once, the 29th of February too.
        For i As Integer = 0 To 366 * 9
            ' Every given part must match; mFWeekDay is compared with DayOfWeek, where Sunday is
            ' 0. Example: hour "9" and weekday "1" with no minutes checks each coming Monday at
            ' 9:00; on a Monday at 8:00 it returns that day, at 10:00 the next Monday.
            If (f.mFYear Is Nothing OrElse CInt(f.mFYear) = day.Year) AndAlso _
               (f.mFMonth Is Nothing OrElse CInt(f.mFMonth) = day.Month) AndAlso _
               (f.mFDay Is Nothing OrElse CInt(f.mFDay) = day.Day) AndAlso _
               (f.mFWeekDay Is Nothing OrElse CInt(f.mFWeekDay) = day.DayOfWeek) Then
                For Each h As Integer In hours
                    Dim t As Date = day.AddHours(h).AddMinutes(minute)
                    ' Only a time strictly later than now counts, so a match equal to this moment
                    ' moves on to the next candidate.
                    If t > Date.Now Then
                        f.mFlashDT = t
                        Return True
                    End If
                Next
            End If
            day = day.AddDays(1)
        Next
        Return False
    End Function
    'メインフォームの最小化を非表示に（タスクトレイに格納）
    Private Sub mainForm_Resize _
                (ByVal sender As Object, _
                 ByVal e As System.EventArgs)
        ' A minimized window is hidden; the tray icon's double-click or the memo menu item brings
        ' it back.
        If Me.WindowState = _
            System.Windows.Forms.FormWindowState.Minimized Then
            Me.Visible = False
        End If
    End Sub
    'Timer1_Tickでフラッシュ等の時間を計測
    'スクロール指定を行う。
    Private Sub Timer1_Tick _
                    (ByVal sender As System.Object, _
                     ByVal e As System.EventArgs) _
                     Handles Timer1.Tick
        '----時計ビュー時間設定
        blCounter += 1
        ' blCounter passes blLimit every fourth tick, about 400 ms, which both blinks the selector
        ' cell and refreshes the clock digits.
        If blCounter > blLimit Then
            blCounter = 0
            IsBlankPaint = Not IsBlankPaint
            ' Two-digit formatting splits the hour into tens and ones, so 9 becomes "09", giving
            ' HM(0) = 0 and HM(1) = 9.
            Dim hourS As String = _
                Format(Date.Now.Hour, "00")
            HM(0) = CInt(hourS.Substring(0, 1))
            HM(1) = CInt(hourS.Substring(1, 1))
            Dim minuteS As String = _
                Format(Date.Now.Minute, "00")
            HM(2) = CInt(minuteS.Substring(0, 1))
            HM(3) = CInt(minuteS.Substring(1, 1))
        End If
        ' Repaints every tick, so hover and state changes show without waiting for the clock step.
        Me.Invalidate()
        ' MMCnt passes MMCntLim on the sixth tick, which sets hover back on and resets the count
        ' for the next time.
        If IsEnableMouseMove = False Then
            MMCnt += 1
            If MMCnt > MMCntLim Then
                IsEnableMouseMove = True
                MMCnt = 0
            End If
        End If

        'Timer1_Tickでフラッシュ等の時間を計測
        For Each frmx As mForm In mFormList
            ' HSCROLL is set first and FLASH after it, so a note that is due for both flashes.
            If Date.Now >= frmx.mAutoActionDT Then
                frmx.mViewState = viewState.HSCROLL
            End If
            ' A Date.MaxValue mFlashDT never passes this test, which keeps a note from flashing;
            ' while the time stays in the past, the note is put back into FLASH on every tick.
            If Date.Now > frmx.mFlashDT Then
                frmx.mViewState = viewState.FLASH
                ' Activate only once per flash; mIsFlashActivated is cleared again when the note
                ' leaves FLASH.
                If frmx.mIsFlashActivated = False Then
                    frmx.Activate()
                    frmx.mIsFlashActivated = True
                End If
            End If
            ' The date view lasts until mDateViewCnt passes tDateViewCntNum, then the note returns
            ' to mFirstSize and the count starts over.
            If frmx.mIsFlashDateView = True Then
                frmx.mDateViewCnt += 1
                If frmx.mDateViewCnt > _
                        tDateViewCntNum Then
                    frmx.mDateViewCnt = 0
                    frmx.Size = frmx.mFirstSize
                    frmx.mIsFlashDateView = False
                End If
            End If
        Next

        For Each frmx As mForm In mFormList
            Select Case frmx.mViewState
                Case viewState.NORMAL

                Case viewState.FLASH
                    ' Resets the scroll offset, so a scroll cut off by a flash starts again from
                    ' 0.
                    frmx.mHSIntCnt = 0
                    frmx.mtFlashCnt += 1
                    If frmx.mtFlashCnt >= _
                        tDelayFlash Then
                        frmx.mtFlashCnt = 0
                        frmx.mViewFlash = Not frmx.mViewFlash
                        ' A flash ends only when mFLASHToNORMAL is set and the note has just
                        ' entered the phase where mViewFlash is False.
                        If frmx.mFLASHToNORMAL = True Then
                            If frmx.mViewFlash = False Then

                                frmx.mFLASHToNORMAL = False
                                frmx.mViewState = viewState.NORMAL
                                frmx.mIsFlashActivated = False
                                ' mFlashDT must move past now before the next tick, or the test
                                ' above would put the note back into FLASH; with no next time it
                                ' becomes Date.MaxValue.
                                If setNextFDT(frmx) = False Then
                                    frmx.mFlashDT = DateTime.MaxValue
                                End If
                                If frmx.mFlashDT < Date.Now Then
                                    frmx.mFlashDT = DateTime.MaxValue
                                End If
                            End If
                        End If
                    End If
                    '-----------------------------------------------
                Case viewState.HSCROLL
                    ' The offset grows 3 pixels a tick; a 300-pixel bitmap takes 100 ticks, about
                    ' 10 seconds, for one pass.
                    frmx.mHSIntCnt += 3
                    If frmx.mHSIntCnt >= frmx.mBmp.Width Then
                        frmx.mHSIntCnt = 0
                        ' rnd.Next(0, 6) gives 0 to 5, so five times in six the scroll stops and a
                        ' new auto time is drawn, and one time in six another pass follows.
                        If rnd.Next(0, 6) <> 0 Then
                            frmx.mViewState = viewState.NORMAL
                            frmx.mAutoActionDT = Date.Now.AddMinutes(actionTimerMin(frmx.mAutoActionInterval)). _
                                    AddSeconds(rnd.Next(0, 120))
                        End If
                    End If
            End Select
            ' Every note repaints each tick, whatever its state.
            frmx.Invalidate()
        Next
    End Sub

    Private Sub NotifyIcon1_DoubleClick _
                (ByVal sender As Object, _
                 ByVal e As System.EventArgs) _
                    Handles NotifyIcon1.DoubleClick
        ' Shows the window again, activates each note and then the main window, so the main window
        ' ends up in front.
        Me.Visible = True
        Me.WindowState = _
            System.Windows.Forms.FormWindowState.Normal
        For Each frmx As mForm In mFormList
            frmx.Activate()
        Next
        Me.Activate()
    End Sub

    Private Sub メモの作成ToolStripMenuItem_Click _
                (ByVal sender As System.Object, _
                 ByVal e As System.EventArgs) _
                Handles メモの作成ToolStripMenuItem.Click
        ' The same restore as the tray double-click, but it goes straight to the writing state and
        ' leaves the notes alone.
        Me.Visible = True
        Me.WindowState = _
            System.Windows.Forms.FormWindowState.Normal
        Me.Activate()
        mainFormStateWritingON()
    End Sub

    Private Sub 終了ToolStripMenuItem_Click _
                (ByVal sender As System.Object, _
                 ByVal e As System.EventArgs) _
                 Handles 終了ToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears the hover flags, so no button stays highlighted after the cursor leaves the window.
    ''' </summary>
    Private Sub mainForm_MouseLeave _
                (ByVal sender As Object, _
                 ByVal e As System.EventArgs)
        IsBtWriteON = False
        IsBtMoveOn = False
        IsBtMinOn = False
        IsBtCloseOn = False
        IsBtCancelON = False
    End Sub

    ''' <summary>
    ''' Hovering the text box clears the hover flags except IsBtCloseOn.
    ''' </summary>
    Private Sub TextBox1_MouseHover _
                    (ByVal sender As System.Object, _
                     ByVal e As System.EventArgs) _
                     Handles TextBox1.MouseHover
        IsBtWriteON = False
        IsBtMoveOn = False
        IsBtMinOn = False
        IsBtCancelON = False
    End Sub

    ''' <summary>
    ''' On release the window is pushed back inside deskTopRect; right and bottom are checked last,
    ''' so for an area of 0 to 1000 a 300-wide window at Left 900 moves to Left 700.
    ''' </summary>
    Private Sub mainForm_MouseUp _
                (ByVal sender As Object, _
                 ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.Left < deskTopRect.Left Then
            Me.Left = deskTopRect.Left
        End If
        If Me.Top < deskTopRect.Top Then
            Me.Top = deskTopRect.Top
        End If
        If Me.Right > deskTopRect.Right Then
            Me.Left = deskTopRect.Right - Me.Width
        End If
        If Me.Bottom > deskTopRect.Bottom Then
            Me.Top = deskTopRect.Bottom - Me.Height
        End If
    End Sub
End Class
Partial Public Class mFdata
    ''' <summary>
    ''' One saved note: text, top-left position, color number and flash time as text; XmlSerializer
    ''' writes these public fields and uses the parameterless constructor when reading the list
    ''' back.
    ''' </summary>
    Public str As String
    Public pt As Point
    Public col As Integer
    ''' <summary>
    ''' Nothing or empty means no saved time, so createmForm computes one; the text of Date.MaxValue
    ''' means no flash is due.
    ''' </summary>
    Public flashDt As String
    ''' <summary>
    ''' XmlSerializer calls this to create each item during Deserialize.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal str As String, ByVal pt As Point, ByVal col As Integer, ByVal flashDt As String)
        Me.str = str
        Me.pt = pt
        Me.col = col
        Me.flashDt = flashDt
    End Sub
End Class
