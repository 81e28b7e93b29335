' Converts between Date values and several fixed string layouts: a display date ordered day,
' month, year; a padded 24-hour time; compact digit strings of year, month and day, with optional
' time and milliseconds; and a lunar-calendar text. Each public function forwards to a private
' worker. Most workers catch failures and return an empty string or MinDate, and several also pass
' the exception to EEr.Report with a resource text from RS. The parsers check an exact length and
' read fixed character offsets, so they accept only the layout the matching formatter writes. The
' display helpers that take strings first parse a compact 14-character value with FixDateTime2,
' then format the resulting Date.
Option Strict Off
Option Explicit On 

Namespace DateTime
    Public Module mDateTime

        ''' <summary>
        ''' Fallback returned by every Date-returning parser here on empty, mis-sized or unparsable
        ''' input. It is not assigned in this module, so unless other code sets it, it holds the
        ''' default Date, midnight on 1 January of year 1.
        ''' </summary>
        Public MinDate As Date

        ''' <summary>
        ''' Expects the 14-character compact date-time string read by FixDateTime2 and keeps only
        ''' its date part. An empty string gives an empty result, but a non-empty string of the
        ''' wrong shape is formatted from MinDate rather than rejected.
        ''' </summary>
        Public Function Date2Str(ByVal DateStr As String) As String
            If DateStr = "" Then
                Date2Str = ""
            Else
                Date2Str = Date2Str(FixDateTime2(DateStr))
            End If
        End Function

        Public Function Date2Str(ByVal D As Date) As String
            Date2Str = _ToDateStr(D)
        End Function

        ''' <summary>
        ''' Builds day, separator, month, slash, year. The day and month get a resource prefix when
        ''' they have one digit, and the year is written unpadded, so 5 March 2024 ends in "/2024".
        ''' Any exception is reported and gives an empty string.
        ''' </summary>
        Private Function _ToDateStr(ByVal D As Date) As String
            Dim sOU As Integer
            Dim sY, sM, sD As String
            Dim sa(4) As String
            Dim boo As Boolean

            Try
                sOU = D.Day
                sD = sOU.ToString
                sOU = D.Month
                sM = sOU.ToString
                sOU = D.Year  '年數
                sY = sOU.ToString

                boo = sD.Length = 1
                If boo Then sD = RS.Str24812 & sD

                boo = sM.Length = 1
                If boo Then sM = RS.Str24818 & sM

                sa(0) = sD
                sa(1) = RS.Str24824
                sa(2) = sM
                sa(3) = "/"
                sa(4) = sY
                _ToDateStr = String.Concat(sa)
            Catch ex As Exception
                EEr.Report(ex, RS.Str24836, "", Nothing)
                _ToDateStr = ""
            End Try
        End Function

        Public Function DateStr2(ByVal DateShowStr As String) As Date
            DateStr2 = _DateStr2(DateShowStr)
        End Function

        ''' <summary>
        ''' Inverse of the display date: the text must be exactly 10 characters and split on
        ''' RS.Str24876 into exactly three parts, read as day, month, year, so the parts "05", "03",
        ''' "2024" give 5 March 2024. Wrong length, wrong part count, non-numeric parts, impossible
        ''' dates such as day 31 of April, and null input (whose Length access throws) all give
        ''' MinDate, and only the thrown cases are reported.
        ''' </summary>
        Private Function _DateStr2(ByVal DateShowStr As String) As Date
            Dim s() As String
            Dim tmp As Boolean

            Try
                'Check the string
                tmp = Not (DateShowStr.Length = 10)

                If tmp Then
                    _DateStr2 = MinDate
                Else
                    s = Split(DateShowStr, RS.Str24876)
                    tmp = s.Length = 3
                    If tmp Then
                        ' The Date constructor takes year, month, day, hence the reversed indexes.
                        Dim DD As Date = New Date(CInt(s(2)), CInt(s(1)), CInt(s(0)))
                        _DateStr2 = DD
                    Else
                        _DateStr2 = MinDate
                    End If
                End If
            Catch ex As Exception
                EEr.Report(ex, RS.Str24882, "", Nothing)
                _DateStr2 = MinDate
            End Try
        End Function

        Public Function Time2Str(ByVal D As Date) As String
            Time2Str = _ToTimeStr(D)
        End Function

        ''' <summary>
        ''' Always 24-hour HH:mm:ss; for example, hour 9, minute 5, second 3 gives "09:05:03".
        ''' </summary>
        Private Function _ToTimeStr(ByVal D As Date) As String
            Dim sOU As Integer
            Dim sS, sM, sH As String
            Dim sa(4) As String
            Dim boo As Boolean

            Try
                sOU = D.Second

                sS = sOU.ToString

                sOU = D.Minute

                sM = sOU.ToString

                sOU = D.Hour
                sH = sOU.ToString

                ' Padding here uses a literal zero, while the date formatters take their prefix
                ' from RS.
                boo = sS.Length = 1
                If boo Then sS = "0" & sS

                boo = sM.Length = 1
                If boo Then sM = "0" & sM

                boo = sH.Length = 1
                If boo Then sH = "0" & sH

                sa(0) = sH
                sa(1) = ":"
                sa(2) = sM
                sa(3) = ":"
                sa(4) = sS

                _ToTimeStr = String.Concat(sa)
            Catch ex As Exception
                ' The caller gets an empty string on failure, the same result as for an empty
                ' input elsewhere in this module.
                EEr.Report(ex, RS.Str24952, "", Nothing)
                _ToTimeStr = ""
            End Try
        End Function

        Public Function DateTime2Str(ByVal DTStr As String) As String
            DateTime2Str = _DateTime2Str(DTStr)
        End Function

        ''' <summary>
        ''' Parses a 14-character compact string with FixDateTime2 and writes time, a space, then
        ''' date. A malformed non-empty string is not rejected but formatted from MinDate.
        ''' </summary>
        Private Function _DateTime2Str(ByVal DateStr$) As String
            Dim s As Date

            Try
                If DateStr = "" Then
                    _DateTime2Str = ""
                Else
                    s = FixDateTime2(DateStr)
                    _DateTime2Str = Time2Str(s) & " " & Date2Str(s)
                End If
            Catch ex As Exception
                EEr.Report(ex, RS.Str25000, "", Nothing)
                _DateTime2Str = ""
            End Try
        End Function

        ''' <summary>
        ''' Same order as the string overload, time first and then date, but the separator comes
        ''' from RS.Str25048 rather than a literal space, so the two overloads need not give
        ''' identical text.
        ''' </summary>
        Public Function DateTime2Str(ByVal d As Date) As String
            DateTime2Str = Time2Str(d) & RS.Str25048 & Date2Str(d)
        End Function

        'Date型態為  yyyyMMdd

        Public Function FixDate(ByVal d As Date) As String
            FixDate = _FixDate(d)
        End Function

        ''' <summary>
        ''' Produces the compact year-month-day form that FixDate2 reads, building it right to left:
        ''' day first, then month in front, then year in front. A Date equal to the default value
        ''' gives RS.Str25056 instead. The year is never padded, so a year below 1000 gives a
        ''' shorter string that FixDate2 rejects by length.
        ''' </summary>
        Private Function _FixDate(ByVal d As Date) As String
            Dim tmp As Boolean
            Dim dateS As String

            Try
                ' Comparing a Date to Nothing tests for the default value, midnight on 1 January
                ' of year 1, not for a missing value.
                tmp = d = Nothing

                If tmp Then
                    _FixDate = RS.Str25056
                Else
                    ' With Option Strict Off, the Integer day converts to its decimal text
                    ' implicitly.
                    dateS = d.Day
                    tmp = dateS.Length = 1

                    If tmp Then dateS = RS.Str25076 & dateS

                    dateS = d.Month & dateS

                    ' At this point dateS is the month plus a two-character day, so length 3 means
                    ' a one-digit month. This relies on the prefix above making the day two
                    ' characters.
                    tmp = dateS.Length = 3

                    If tmp Then dateS = RS.Str25082 & dateS

                    dateS = d.Year & dateS
                    _FixDate = dateS
                End If
            Catch ex As Exception
                EEr.Report(ex, RS.Str25088, "", Nothing)
                _FixDate = ""
            End Try
        End Function

        Public Function FixDate2(ByVal st As String) As Date
            FixDate2 = _FixDate2(st)
        End Function

        ''' <summary>
        ''' Reads characters 0 to 3 as the year, 4 to 5 as the month and 6 to 7 as the day, so
        ''' "20240305" gives 5 March 2024, with the time set to one second past midnight. Null,
        ''' blank or whitespace-only input, a length other than 8, non-digits and impossible dates
        ''' give MinDate, and failures here are not reported.
        ''' </summary>
        Private Function _FixDate2(ByVal st As String) As Date
            Dim tmp As Boolean
            Dim d As Date

            Try
                tmp = Trim(st) = ""

                If tmp Then
                    _FixDate2 = MinDate
                Else
                    tmp = Not (st.Length = 8)
                    If tmp Then
                        _FixDate2 = MinDate
                    Else
                        d = New Date(CInt(st.Substring(0, 4)), CInt(st.Substring(4, 2)), CInt(st.Substring(6, 2)), 0, 0, 1)
                        _FixDate2 = d
                    End If
                End If
            Catch ex As Exception
                _FixDate2 = MinDate
            End Try
        End Function

        Public Function FixDateTime(ByVal d As Date) As String
            FixDateTime = _FixDateTime(d)
        End Function

        ''' <summary>
        ''' Appends year, month, day, hour (0 to 23), minute and second, and each field after the
        ''' year gets a resource prefix when it has one digit. FixDateTime2 reads fixed offsets 0,
        ''' 4, 6, 8, 10 and 12, so the result parses back only when the year has four digits and
        ''' each prefixed field is two characters wide.
        ''' </summary>
        Private Function _FixDateTime(ByVal dateS As Date) As String
            Dim d As Integer
            Dim sd As String
            Dim ss As String
            Dim Tmplen As Boolean

            Try
                d = dateS.Year
                sd = d.ToString

                d = dateS.Month
                ss = d.ToString
                Tmplen = ss.Length = 1
                If Tmplen Then ss = RS.Str25126 & ss
                sd = sd & ss

                d = dateS.Day
                ss = d.ToString
                Tmplen = ss.Length = 1
                If Tmplen Then ss = RS.Str25132 & ss
                sd = sd & ss

                d = dateS.Hour
                ss = d.ToString
                Tmplen = ss.Length = 1
                If Tmplen Then ss = RS.Str25138 & ss
                sd = sd & ss

                d = dateS.Minute
                ss = d.ToString
                Tmplen = ss.Length = 1
                If Tmplen Then ss = RS.Str25144 & ss
                sd = sd & ss

                d = dateS.Second
                ss = d.ToString
                Tmplen = ss.Length = 1
                If Tmplen Then ss = RS.Str25150 & ss
                sd = sd & ss

                _FixDateTime = sd
            Catch ex As Exception
                EEr.Report(ex, RS.Str25156, "", Nothing)
                _FixDateTime = ""
            End Try
        End Function

        Public Function FixDateTime2(ByVal s As String) As Date
            FixDateTime2 = _FixDateTime2(s)
        End Function

        ''' <summary>
        ''' Parses the 14-character form, so "20240305090702" gives 5 March 2024 at 09:07:02. Null
        ''' or empty input, any other length, non-digits and out-of-range fields give MinDate
        ''' without a report. Only the construction sits in the Try block, because the length check
        ''' already guarantees that every substring exists.
        ''' </summary>
        Private Function _FixDateTime2(ByVal st As String) As Date
            Dim tmp As Boolean
            Dim ss As Date

            tmp = st = ""

            If tmp Then
                _FixDateTime2 = MinDate
            Else
                tmp = Not (st.Length = 14)
                If tmp Then
                    _FixDateTime2 = MinDate
                Else
                    Try
                        ss = New Date(CInt(st.Substring(0, 4)), CInt(st.Substring(4, 2)), CInt(st.Substring(6, 2)),
                                       CInt(st.Substring(8, 2)), CInt(st.Substring(10, 2)), CInt(st.Substring(12, 2)))
                    Catch ex As Exception
                        ss = MinDate
                    End Try

                    _FixDateTime2 = ss
                End If
            End If
        End Function

        Public Function FixDateTime_hMsm(ByVal d As Date) As String
            FixDateTime_hMsm = _FixDateTime_hMsm(d)
        End Function

        ''' <summary>
        ''' Same layout as FixDateTime plus milliseconds, widened to three characters with one of
        ''' two resource prefixes: 5 takes RS.Str25232, 45 takes RS.Str25240, and 123 is kept as it
        ''' is. Unlike the other formatters it has no exception handler, so any failure reaches the
        ''' caller.
        ''' </summary>
        Private Function _FixDateTime_hMsm(ByVal dd As Date) As String
            Dim s As Integer
            Dim r As String
            Dim t As String
            Dim resultM As Boolean

            s = dd.Year
            t = s.ToString

            s = dd.Month
            r = s.ToString
            resultM = r.Length = 1
            If resultM Then r = RS.Str25202 & r
            t = t & r

            s = dd.Day
            r = s.ToString
            resultM = r.Length = 1
            If resultM Then r = RS.Str25208 & r
            t = t & r

            s = dd.Hour
            r = s.ToString
            resultM = r.Length = 1
            If resultM Then r = RS.Str25214 & r
            t = t & r

            s = dd.Minute
            r = s.ToString
            resultM = r.Length = 1
            If resultM Then r = RS.Str25220 & r
            t = t & r

            s = dd.Second
            r = s.ToString
            resultM = r.Length = 1
            If resultM Then r = RS.Str25226 & r
            t = t & r

            s = dd.Millisecond
            r = s.ToString
            resultM = r.Length = 1
            If resultM Then
                r = RS.Str25232 & r
            Else
                resultM = r.Length = 2
                If resultM Then r = RS.Str25240 & r
            End If
            t = t & r

            _FixDateTime_hMsm = t
        End Function

        Public Function FixDateTime_hMsm2(ByVal s As String) As Date
            FixDateTime_hMsm2 = _FixDateTime_hMsm2(s)
        End Function

        ''' <summary>
        ''' Reads the 17-character form written by FixDateTime_hMsm, with the last three characters
        ''' as milliseconds, so "20240305090702045" gives 09:07:02.045 on 5 March 2024 with an
        ''' unspecified DateTimeKind. Null or empty input, other lengths and unparsable fields give
        ''' MinDate without a report.
        ''' </summary>
        Private Function _FixDateTime_hMsm2(ByVal st As String) As Date
            Dim tmp As Boolean

            tmp = st = ""

            If tmp Then
                _FixDateTime_hMsm2 = MinDate
            Else
                tmp = Not (st.Length = 17)
                If tmp Then
                    _FixDateTime_hMsm2 = MinDate
                Else
                    Try
                        Dim sdate As Date = New Date(CInt(st.Substring(0, 4)), CInt(st.Substring(4, 2)), CInt(st.Substring(6, 2)),
                                                     CInt(st.Substring(8, 2)), CInt(st.Substring(10, 2)),
                                                     CInt(st.Substring(12, 2)), CInt(st.Substring(14, 3)),
                                                     DateTimeKind.Unspecified)
                        _FixDateTime_hMsm2 = sdate
                    Catch ex As Exception
                        _FixDateTime_hMsm2 = MinDate
                    End Try
                End If
            End If
        End Function

        Public Function ToLunar(ByVal d As Date) As String
            ToLunar = _ToLunar(d)
        End Function

        ''' <summary>
        ''' Creates a new clsLunar on each call and passes day, month and year in that order,
        ''' together with the fixed argument 7. It returns the text from ToLunarDate on the
        ''' resulting AllLunarInfo. Any exception is reported and gives an empty string.
        ''' </summary>
        Private Function _ToLunar(ByVal d As Date) As String
            Dim lunarDateTimeInfo As clsLunar.AllLunarInfo

            Try
                Dim dd As New clsLunar

                lunarDateTimeInfo = dd.GetAllLunarInfo(d.Day, d.Month, d.Year, 7)
                _ToLunar = lunarDateTimeInfo.ToLunarDate()
            Catch ex As Exception
                EEr.Report(ex, RS.Str25246, "", Nothing)
                _ToLunar = ""
            End Try
        End Function
    End Module
End Namespace
