' Parses a loosely written date, weekday and time string into separate zero-padded text fields.
' Passing text to the constructor stores it and runs mSetStrings, which chooses among
' setDateString, setTimeString and setWeekDayString according to slashes, colons and the first
' space. Each setter writes a field only when it recognises the value and the value is in range. A
' field left unmatched keeps its previous value, which is Nothing on a fresh instance. The setters
' are public and can also be called one by one on an instance made with the parameterless
' constructor.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class GetDateTimeString

#Region "インスタンス変数・クラス"
    ''' <summary>
    ''' Input as given; mSetStrings returns at once when it is Nothing or empty.
    ''' </summary>
    Public mSrcString As String = Nothing
    ''' <summary>
    ''' Parsed parts stay Nothing until recognised; the year is four digits and month, day, hour and
    ''' minute are two digits, e.g. "01".
    ''' </summary>
    Public mYearString As String = Nothing
    Public mMonthString As String = Nothing
    Public mDayString As String = Nothing
    ''' <summary>
    ''' Weekday as a single digit from "0" to "6", with Sunday as "0".
    ''' </summary>
    Public mWeekDayString As String = Nothing
    Public mHourString As String = Nothing
    Public mMinutesString As String = Nothing
    Public mIsDateTimeString As Boolean = False

#End Region

    Public Sub mPring()
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Parsing runs here, so the fields are filled by the time construction returns.
    ''' </summary>
    Public Sub New(ByVal srcString As String)
        Me.New()
        mSrcString = srcString
        mSetStrings()

    End Sub


#Region "時間を取り出す"

    Public Sub setTimeString(ByVal cnvString As String)
        '時間が数字
        If cnvString.IndexOf(":"c) = -1 Then
            ' Without a colon, the first run of one or two digits is taken as minutes, not hours.
            ' "5" gives "05", "123" gives "12", and a run above 59 is ignored.
            Dim mResult As MatchCollection
            Dim mRegEx As New System.Text.RegularExpressions.Regex("[0-9]{1,2}")
            mResult = mRegEx.Matches(cnvString)
            If mResult.Count > 0 Then
                If Val(mResult.Item(0).ToString()) <= 59 Then
                    mMinutesString = Format(Val(mResult.Item(0).ToString()), "00")
                End If
            End If
        Else
            Dim mResultHour As MatchCollection
            Dim mResultMinutes As MatchCollection
            ' The hour pattern includes the colon, so a two-character match is one digit plus
            ' colon and a three-character match is two digits plus colon. "7:05" yields hour "07"
            ' and "13:45" yields hour "13"; the minute pattern mirrors this with the colon in
            ' front.
            Dim mRegExHour As New System.Text.RegularExpressions.Regex("[0-9]{1,2}[:]")
            Dim mRegExMinutes As New System.Text.RegularExpressions.Regex("[:][0-9]{1,2}")
            mResultHour = mRegExHour.Matches(cnvString)
            mResultMinutes = mRegExMinutes.Matches(cnvString)
            If mResultHour.Count > 0 Then
                If mResultHour.Item(0).ToString().Length = 2 Then
                    mHourString = Format(Val(mResultHour.Item(0).ToString().Substring(0, 1)), "00")
                ElseIf mResultHour.Item(0).ToString().Length = 3 Then
                    ' Two-digit hours above 24 are rejected and leave mHourString unchanged;
                    ' one-digit hours need no check.
                    If Val(mResultHour.Item(0).ToString().Substring(0, 2)) <= 24 Then
                        mHourString = Format(Val(mResultHour.Item(0).ToString().Substring(0, 2)), "00")
                    End If
                End If
            End If

            If mResultMinutes.Count > 0 Then
                If mResultMinutes.Item(0).ToString().Length = 2 Then
                    ' The substring starts at 1 to skip the leading colon.
                    mMinutesString = Format(Val(mResultMinutes.Item(0).ToString().Substring(1, 1)), "00")
                ElseIf mResultMinutes.Item(0).ToString().Length = 3 Then
                    If Val(mResultMinutes.Item(0).ToString().Substring(1, 2)) <= 59 Then
                        mMinutesString = Format(Val(mResultMinutes.Item(0).ToString().Substring(1, 2)), "00")
                    End If
                End If
            End If

        End If

    End Sub
#End Region

#Region "日付を取り出す"

    ''' <summary>
    ''' Tries the most specific form first: year/month/day, then month/day, then a lone day number.
    ''' Only the first form that matches is used.
    ''' </summary>
    Public Sub setDateString(ByVal cnvStr As String)
        '1.  年付き
        Dim mResultDateUnitYear As Match
        Dim mRegExDateUnitYear As New System.Text.RegularExpressions.Regex("[[0-9]{1,4}[/][0-9]{1,2}[/][0-9]{1,2}")
        mResultDateUnitYear = mRegExDateUnitYear.Match(cnvStr)
        If mResultDateUnitYear.Success Then
            Dim cArr(2) As String
            cArr = Split(mResultDateUnitYear.ToString, "/", 3)
            ' The checks are nested, so the month is kept only if the day is at most 31, and the
            ' year only if both pass and it is not earlier than the current year. "2030/1/5" gives
            ' "2030", "01" and "05" while the current year is not past 2030.
            If (Val(cArr(2)) <= 31) Then
                mDayString = Format(Val(cArr(2)), "00")
                If Val(cArr(1)) <= 12 Then
                    mMonthString = Format(Val(cArr(1)), "00")
                    If (Val(cArr(0)) >= Now.Year) Then
                        mYearString = Format(Val(cArr(0)), "0000")
                    End If
                End If
            End If

        Else '月日
            Dim mResultDateUnitMonth As Match
            Dim mRegExDateUnitMonth As New System.Text.RegularExpressions.Regex("[0-9]{1,2}[/][0-9]{1,2}")

            mResultDateUnitMonth = mRegExDateUnitMonth.Match(cnvStr)
            ' "12/25" gives month "12" and day "25". A day over 31 rejects both, while a month
            ' over 12 still keeps the day.
            If mResultDateUnitMonth.Success Then
                Dim cArr2(1) As String
                cArr2 = Split(mResultDateUnitMonth.ToString, "/", 2)
                If (Val(cArr2(1)) <= 31) Then
                    mDayString = Format(Val(cArr2(1)), "00")
                    If (Val(cArr2(0)) <= 12) Then
                        mMonthString = Format(Val(cArr2(0)), "00")
                    End If
                End If
            Else  '日のみ
                Dim mResultDateUnitDay As Match
                ' As a last resort, the first one- or two-digit run becomes the day, e.g. "7"
                ' gives "07".
                Dim mRegExDateUnitDay As New System.Text.RegularExpressions.Regex("[0-9]{1,2}")
                mResultDateUnitDay = mRegExDateUnitDay.Match(cnvStr)
                If (mResultDateUnitDay.Success AndAlso Val(mResultDateUnitDay.Value) <= 31) Then
                    mDayString = Format(Val(mResultDateUnitDay.Value), "00")
                End If
            End If
        End If

    End Sub
#End Region

#Region "曜日を取り出す"
    ''' <summary>
    ''' Only the leading characters are read, so "Monday", "mon" and "月曜" all give "1". The input
    ''' must be non-empty because Substring(0, 1) throws on an empty string; mSetStrings calls this
    ''' only after a regex has matched the same text.
    ''' </summary>
    Public Sub setWeekDayString(ByVal cnvStr As String)
        '日付のフォーマットをチェック
        ''漢字チェック

        Dim mWeekStr1 As String
        ' "s" and "t" have no one-letter case because Sunday and Saturday, and Tuesday and
        ' Thursday, share them; such input falls through to the two-letter check.
        mWeekStr1 = cnvStr.Substring(0, 1).ToLower

        Select Case mWeekStr1
                ''日
            Case "日"
                mWeekDayString = "0"
                Return
                ''月曜日
            Case "m", "月"
                mWeekDayString = "1"
                Return
                ''火
            Case "火"
                mWeekDayString = "2"
                Return
                ''水
            Case "w", "水"
                mWeekDayString = "3"
                Return
                ''木
            Case "木"
                mWeekDayString = "4"
                Return
                ''金
            Case "f", "金"
                mWeekDayString = "5"
                Return
                ''土
            Case "土"
                mWeekDayString = "6"
                Return
        End Select

        Dim mWeekStr2 As String
        ' Strings.Left returns the whole string when it is shorter than two characters. A lone "s"
        ' or "t" therefore matches no case and leaves mWeekDayString unchanged.
        mWeekStr2 = Strings.Left(cnvStr, 2).ToLower

        Select Case mWeekStr2
            Case "su"
                mWeekDayString = "0"
                Return
            Case "mo"
                mWeekDayString = "1"
                Return
            Case "tu"
                mWeekDayString = "2"
                Return
            Case "we"
                mWeekDayString = "3"
                Return
            Case "th"
                mWeekDayString = "4"
                Return
            Case "fr"
                mWeekDayString = "5"
                Return
            Case "sa"
                mWeekDayString = "6"
                Return
        End Select

        Dim mWeekStr As String
        mWeekStr = Strings.Left(cnvStr, 3).ToLower
        Select Case mWeekStr
            Case "sun"
                mWeekDayString = "0"
                Return
            Case "mon"
                mWeekDayString = "1"
                Return
            Case "tue"
                mWeekDayString = "2"
                Return
            Case "wed"
                mWeekDayString = "3"
                Return
            Case "thu"
                mWeekDayString = "4"
                Return
            Case "fri"
                mWeekDayString = "5"
                Return
            Case "sat"
                mWeekDayString = "6"
                Return
        End Select

    End Sub
#End Region

#Region "文字列"
    ''' <summary>
    ''' Dispatches on the shape of the trimmed input. Without a space, a slash means a date and
    ''' anything else is read as a time. With a space, the text before the first space is a date or
    ''' weekday and the rest is a time.
    ''' </summary>
    Public Sub mSetStrings()

        ' In Visual Basic, comparing a String to Nothing with = is also true for an empty string,
        ' so both cases end parsing here.
        If mSrcString = Nothing Then Return
#Region "フラグ・変数など"
        Dim mReplacedString As String = Nothing
        Dim mResultWhite As Match
        Dim mRegExTimeUnitWhite As Regex
#End Region
        ' The full-width space is turned into an ordinary space so that it separates fields the
        ' same way.
        mReplacedString = mSrcString.Trim().Replace("　", " ")
        If mReplacedString.IndexOf(" "c) = -1 Then
            If mReplacedString.IndexOf("/") <> -1 Then
                Call setDateString(mReplacedString)
            ElseIf mReplacedString.IndexOf(":") <> -1 Then
                Call setTimeString(mReplacedString)
            Else
                ' Text with neither a slash nor a colon also goes to setTimeString, which reads
                ' its first digit run as minutes.
                Call setTimeString(mReplacedString)
            End If

        Else '白ある場合の分割
            Dim cField(1) As String
            ' A limit of 2 splits at the first space only; extra spaces end up at the edges of the
            ' remainder and the Trim calls remove them. "12/25  10:30" gives "12/25" and "10:30".
            cField = Split(mReplacedString, " ", 2)
            cField(0) = cField(0).Trim()
            cField(1) = cField(1).Trim()
            '日付の場合の処理
            mRegExTimeUnitWhite = New System.Text.RegularExpressions.Regex("[0-9]{1,2}")
            ' Any one- or two-digit run in the first field routes it to setDateString, so "3/4"
            ' and a bare "15" are both treated as dates.
            mResultWhite = mRegExTimeUnitWhite.Match(cField(0))
            If mResultWhite.Success Then
                Call setDateString(cField(0))
                '時間
                Call setTimeString(cField(1))
            Else  '曜日
                Dim mResult As Match
                ' The first field is taken as a weekday if it holds a Latin letter or a weekday
                ' kanji anywhere. When it matches neither pattern, no field is set.
                Dim mRegEx As New System.Text.RegularExpressions.Regex("[a-z]{1,3}|[日月火水木金土]", RegexOptions.IgnoreCase)
                mResult = mRegEx.Match(cField(0))
                If mResult.Success Then
                    Call setWeekDayString(cField(0))
                    Call setTimeString(cField(1))
                End If
            End If
        End If

    End Sub

#End Region

End Class
