' Holds shared display settings, helpers that dispose memo forms and remove them from
' mainForm.mFormList, a routine that copies date strings onto a form, enums for colors, timer
' levels and view flags, and a function that strips a leading angle-bracket tag.
Imports System.Text.RegularExpressions

Public Module sModule
    Public sSize As Integer = 9
    Public sFont As New Font("ＭＳ　ゴシック", sSize, FontStyle.Regular)
    Public smFormat As New StringFormat

    '----------------------------------------------------------------------
    '       メモフォームを一覧表:mFormListから削除する
    '----------------------------------------------------------------------
    Public Sub delmForm(ByVal idx As Integer)


        ' The same idx is used for both steps, so the form at that position is disposed before the
        ' list shifts.
        mainForm.mFormList(idx).Dispose()
        mainForm.mFormList.RemoveAt(idx)

    End Sub
    Public Sub delmForm(ByVal f As mForm)

        ' Unlike the index overload, this one also disposes mBmp, then removes the form from the
        ' list by reference.
        f.mBmp.Dispose()
        f.Dispose()

        mainForm.mFormList.Remove(f)

    End Sub
    Public Sub setG(ByVal g As GetDateTimeString, ByRef mF As mForm)
        '------------------------------------------------------------
        '       mFormの日時の設定
        '------------------------------------------------------------
        mF.mFYear = g.mYearString
        mF.mFMonth = g.mMonthString
        mF.mFDay = g.mDayString
        mF.mFHour = g.mHourString
        mF.mFMin = g.mMinutesString
        mF.mFWeekDay = g.mWeekDayString
    End Sub
    Public Enum eColor
        ''' <summary>
        ''' Numbering starts at 1, so the members run from 1 to 8.
        ''' </summary>
        RED = 1
        GREEN
        BLUE
        YELLOW
        CYAN
        MAZENDA
        ORENGE
        WHITE


    End Enum
    Public Enum eActionTimer
        LEVEL0
        LEVEL1
        LEVEL2
        LEVEL3
        LEVEL4
    End Enum
    ''' <summary>
    ''' These are five values, one for each eActionTimer level from LEVEL0 to LEVEL4 in order.
    ''' </summary>
    Public actionTimerMin() As Integer = {1, 3, 5, 10, 30}

    Public Enum viewState
        NORMAL = 0
        ''' <summary>
        ''' The values are bit flags, so FLASH (2) combined with HSCROLL (4) gives FLASHandHSCROLL
        ''' (6).
        ''' </summary>
        FLASH = 2
        HSCROLL = 4
        FLASHandHSCROLL = 6
    End Enum
    '-------------------------------------------------------------------------
    '   文字列先頭の<...>の部分を取り出して、<...>部分を除く
    '-------------------------------------------------------------------------
    Public Function getViewString(ByVal s As String) As String
        Dim ss As String
        Dim idx As Integer
        If Regex.IsMatch(s, "^<[^>]*>") Then


            ' The pattern excludes '>' inside the tag, so the first '>' closes it: "<ab>memo"
            ' gives "memo", and "<>x" gives "x".
            idx = s.IndexOf(">")
            ss = s.Substring(idx + 1)

        Else
            ' Text with no leading tag, or with an unclosed "<", is returned unchanged.
            ss = s
        End If
        Return ss
    End Function
End Module
