Imports Dmemo

''' <summary>
''' Drives the shared main window and its note windows with simulated presses, timer ticks and
''' events raised by reflection, then checks the notes, the write state and the saved file. Every
''' test uses the same shown form, so notes left by one test are still in mFormList for the next.
''' For that reason tests record counts before acting and compare the change, and tests that make
''' their own notes remove them with delmForm. Writing a note, rewriting it after a double-click,
''' flashing it when due and saving then reloading it all go through the same createmForm and
''' mFormList path.
''' </summary>
Public Class MainFormTests

    Private Function NewestNote() As mForm
        ' New notes are appended, so the last entry is the newest; an empty list would make the
        ' index -1 and throw.
        Return Main().mFormList(Main().mFormList.Count - 1)
    End Function

    Private Function MakeNote(ByVal str As String, ByVal pt As Point, ByVal col As Integer, ByVal flashDt As String) As mForm
        ' createmForm takes a list of mFdata, so a single note is wrapped in a one-item list.
        Main().createmForm(New List(Of mFdata) From {New mFdata(str, pt, col, flashDt)})
        Return NewestNote()
    End Function

    Private Sub Write(ByVal text As String)
        Main().TextBox1.Text = text
        ' Pressing the write button again with text in the box commits that text as a note.
        Press(Main(), Centre("BtWriteRect"))
    End Sub

    <Fact>
    Public Sub WriteButtonMakesANoteInTheChosenColour()
        Dim main As mainForm = Helpers.Main()
        Press(main, Centre("BtWriteRect"))
        Assert.True(main.IsFormStateWriteON)
        ' The selector's second row, second cell.
        Dim cell As Point = Centre("BtSelectorRect")
        ' The offsets are measured from the selector's centre, so a change to the selector's
        ' layout moves which colour this press picks.
        Press(main, New Point(cell.X - 9, cell.Y + 9))
        Assert.Equal(CInt(eColor.MAZENDA), main.selColor)
        Dim count As Integer = main.mFormList.Count
        Write("<0:00>memo")
        Assert.Equal(count + 1, main.mFormList.Count)
        Assert.Equal("<0:00>memo", NewestNote().str)
        Assert.Equal(eColor.MAZENDA, NewestNote().mColor)
        ' A <0:00> prefix gives next midnight, because midnight today has already passed.
        Assert.Equal(Date.Today.AddDays(1), NewestNote().mFlashDT)
        Assert.False(main.IsFormStateWriteON)
        Assert.Equal("", main.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub DoubleClickedNoteIsReplacedByTheRewrittenOne()
        Dim main As mainForm = Helpers.Main()
        Dim old As mForm = MakeNote("old", New Point(33, 44), 1, Nothing)
        ' Double-clicking a note puts its text back in the box and enters write mode.
        Raise(old, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0))
        Assert.True(main.IsFormStateWriteON)
        Assert.Equal("old", main.TextBox1.Text)
        Dim count As Integer = main.mFormList.Count
        Write("new")
        ' The count is unchanged because the old note is disposed and the rewritten one is
        ' appended in its place, at the old location.
        Assert.Equal(count, main.mFormList.Count)
        Assert.True(old.IsDisposed)
        Assert.Equal("new", NewestNote().str)
        Assert.Equal(New Point(33, 44), NewestNote().Location)
        Assert.Null(main.dForm)
    End Sub

    <Fact>
    Public Sub CancelAndEmptyTextWriteNoNote()
        Dim main As mainForm = Helpers.Main()
        Dim count As Integer = main.mFormList.Count
        Press(main, Centre("BtWriteRect"))
        Write("")
        ' Committing empty text leaves write mode on and adds no note; only cancel leaves it, and
        ' cancel also clears the box.
        Assert.True(main.IsFormStateWriteON)
        main.TextBox1.Text = "dropped"
        Press(main, Centre("BtCancelRect"))
        Assert.False(main.IsFormStateWriteON)
        Assert.Equal("", main.TextBox1.Text)
        Assert.Equal(count, main.mFormList.Count)
    End Sub

    <Fact>
    Public Sub DueNoteFlashesUntilPressedThenWaitsForItsNextTime()
        ' A flash time one minute in the past makes the note due at its first check.
        Dim note As mForm = MakeNote("<0:00>due" & vbCrLf & "now", New Point(0, 0), 2, Now.AddMinutes(-1).ToString)
        ' Ticks are raised tDelayFlash times so that the due check has a chance to run.
        Tick(mainForm.tDelayFlash)
        Assert.Equal(viewState.FLASH, note.mViewState)
        Assert.True(note.mViewFlash)
        ' Pressing a flashing note acknowledges it, so after more ticks it is normal again and has
        ' moved on to the next 0:00.
        Press(note, New Point(1, 1))
        Tick(mainForm.tDelayFlash)
        Assert.Equal(viewState.NORMAL, note.mViewState)
        Assert.Equal(Date.Today.AddDays(1), note.mFlashDT)
        ' Hovering on the focused note widens it to fit the next-timer box, keeping its height.
        Dim height As Integer = note.Height
        note.Activate()
        Raise(note, "OnMouseHover", EventArgs.Empty)
        Assert.True(note.mIsFlashDateView)
        Assert.True(note.Width > note.mFirstSize.Width)
        Assert.Equal(height, note.Height)
        ' The note is removed so later tests do not see it in the shared list.
        delmForm(note)
    End Sub

    <Fact>
    Public Sub NoteBitmapHoldsDotsAndTheirInverseFlashFrame()
        Dim note As mForm = MakeNote("<9:00>H", New Point(0, 0), 2, Nothing)
        Dim bmp As Bitmap = note.mBmp
        Dim half As Integer = bmp.Height \ 2
        ' The bitmap is twice the note's height: the top half is the normal frame and the bottom
        ' half is the flash frame.
        Assert.Equal(New Size(bmp.Width, half), note.Size)
        Assert.Equal(0, bmp.Width Mod 3)
        Dim lit As Integer = 0
        For y As Integer = 0 To half - 1
            For x As Integer = 0 To bmp.Width - 1
                Dim top As Color = bmp.GetPixel(x, y)
                Dim bottom As Color = bmp.GetPixel(x, y + half)
                ' With colour 2, each lit green dot is dark grey in the flash frame and each dark
                ' grey dot is green, while the black background stays black in both halves.
                If top.ToArgb = Color.Green.ToArgb Then
                    lit += 1
                    Assert.Equal(Color.FromArgb(40, 40, 40).ToArgb, bottom.ToArgb)
                ElseIf top.ToArgb = Color.FromArgb(40, 40, 40).ToArgb Then
                    Assert.Equal(Color.Green.ToArgb, bottom.ToArgb)
                Else
                    Assert.Equal(Color.Black.ToArgb, top.ToArgb)
                    Assert.Equal(Color.Black.ToArgb, bottom.ToArgb)
                End If
            Next
        Next
        Assert.True(lit > 0)
        delmForm(note)
    End Sub

    <Fact>
    Public Sub NotesSavedOnClosingAreRestored()
        Dim main As mainForm = Helpers.Main()
        ' All notes are cleared so the saved file holds only the two made below.
        While main.mFormList.Count > 0
            delmForm(0)
        End While
        main.createmForm(New List(Of mFdata) From {
            New mFdata("<12/24>Xmas", New Point(30, 40), 4, Nothing),
            New mFdata("plain", New Point(50, 60), 8, Nothing)})
        Raise(main, "OnFormClosing", New FormClosingEventArgs(CloseReason.UserClosing, False))
        ' The list is copied before deletion so the reloaded notes can be compared with what was
        ' saved.
        Dim saved As List(Of mForm) = New List(Of mForm)(main.mFormList)
        While main.mFormList.Count > 0
            delmForm(0)
        End While
        main.getInitData()
        Assert.Equal(2, main.mFormList.Count)
        For i As Integer = 0 To 1
            Assert.Equal(saved(i).str, main.mFormList(i).str)
            Assert.Equal(saved(i).Location, main.mFormList(i).Location)
            Assert.Equal(saved(i).mColor, main.mFormList(i).mColor)
            Assert.Equal(saved(i).mFlashDT, main.mFormList(i).mFlashDT)
        Next
        Assert.Equal(12, main.mFormList(0).mFlashDT.Month)
        ' A note without a prefix never flashes, so its time is Date.MaxValue.
        Assert.Equal(Date.MaxValue, main.mFormList(1).mFlashDT)
        ' An unreadable file is kept aside, and the save at exit still writes the notes on screen.
        Dim xmlFile As String = IO.Path.Combine(Application.UserAppDataPath, "Dmemo.xml")
        ' Keeping only the first 200 characters of the saved file leaves XML that cannot be read.
        Dim unreadable As String = IO.File.ReadAllText(xmlFile).Substring(0, 200)
        IO.File.WriteAllText(xmlFile, unreadable)
        main.getInitData()
        ' The failed load moved the bad file to .bak, and the notes from the earlier reload are
        ' still on screen, so closing writes them again.
        Raise(main, "OnFormClosing", New FormClosingEventArgs(CloseReason.UserClosing, False))
        Assert.Equal(unreadable, IO.File.ReadAllText(xmlFile & ".bak"))
        Assert.Contains("Xmas", IO.File.ReadAllText(xmlFile))
    End Sub
End Class
