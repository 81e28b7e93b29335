Namespace DateTime
    ''' <summary>
    ''' Solar to lunisolar dates by the usual astronomical computation: a lunar month starts on the
    ''' day of a new moon, month 11 is the one that holds the winter solstice, and in a year of 13
    ''' months the first month without a major solar term is the leap month.
    ''' </summary>
    Public Class clsLunar

        ''' <summary>
        ''' A lunar date.
        ''' </summary>
        Public Class AllLunarInfo
            Private ReadOnly mDay, mMonth, mYear As Integer

            Friend Sub New(ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer)
                mDay = Day
                mMonth = Month
                mYear = Year
            End Sub

            ''' <summary>
            ''' The lunar date as dd/MM/yyyy.
            ''' </summary>
            Public Function ToLunarDate() As String
                Return mDay.ToString("00") & "/" & mMonth.ToString("00") & "/" & mYear.ToString("0000")
            End Function
        End Class

        ''' <summary>
        ''' The lunar date of a solar day, in the time zone given as hours east of UTC.
        ''' </summary>
        Public Function GetAllLunarInfo(ByVal Day As Integer, ByVal Month As Integer, ByVal Year As Integer, ByVal TimeZone As Double) As AllLunarInfo
            Dim dayNumber As Integer = JulianDay(Day, Month, Year)
            Dim k As Integer = CInt(Math.Floor((dayNumber - 2415021.076998695) / 29.530588853))
            Dim monthStart As Integer = NewMoonDay(k + 1, TimeZone)
            If monthStart > dayNumber Then monthStart = NewMoonDay(k, TimeZone)

            Dim a11 As Integer = LunarMonth11(Year, TimeZone)
            Dim b11 As Integer = a11
            Dim lunarYear As Integer
            If a11 >= monthStart Then
                lunarYear = Year
                a11 = LunarMonth11(Year - 1, TimeZone)
            Else
                lunarYear = Year + 1
                b11 = LunarMonth11(Year + 1, TimeZone)
            End If

            Dim lunarDay As Integer = dayNumber - monthStart + 1
            Dim diff As Integer = CInt(Math.Floor((monthStart - a11) / 29))
            Dim lunarMonth As Integer = diff + 11
            If b11 - a11 > 365 Then
                ' A 13-month year: months from the leap month on count one less.
                If diff >= LeapMonthOffset(a11, TimeZone) Then lunarMonth = diff + 10
            End If
            If lunarMonth > 12 Then lunarMonth -= 12
            If lunarMonth >= 11 AndAlso diff < 4 Then lunarYear -= 1

            Return New AllLunarInfo(lunarDay, lunarMonth, lunarYear)
        End Function

        ''' <summary>
        ''' Julian day number of a Gregorian date (Julian calendar before 15/10/1582).
        ''' </summary>
        Private Shared Function JulianDay(ByVal dd As Integer, ByVal mm As Integer, ByVal yy As Integer) As Integer
            Dim a As Integer = (14 - mm) \ 12
            Dim y As Integer = yy + 4800 - a
            Dim m As Integer = mm + 12 * a - 3
            Dim jd As Integer = dd + (153 * m + 2) \ 5 + 365 * y + y \ 4 - y \ 100 + y \ 400 - 32045
            If jd < 2299161 Then jd = dd + (153 * m + 2) \ 5 + 365 * y + y \ 4 - 32083
            Return jd
        End Function

        ''' <summary>
        ''' Julian date of the k-th new moon after 1/1/1900, from Meeus' series.
        ''' </summary>
        Private Shared Function NewMoon(ByVal k As Integer) As Double
            Dim T As Double = k / 1236.85
            Dim T2 As Double = T * T
            Dim T3 As Double = T2 * T
            Dim dr As Double = Math.PI / 180
            Dim Jd1 As Double = 2415020.75933 + 29.53058868 * k + 0.0001178 * T2 - 0.000000155 * T3
            Jd1 += 0.00033 * Math.Sin((166.56 + 132.87 * T - 0.009173 * T2) * dr)
            Dim M As Double = 359.2242 + 29.10535608 * k - 0.0000333 * T2 - 0.00000347 * T3
            Dim Mpr As Double = 306.0253 + 385.81691806 * k + 0.0107306 * T2 + 0.00001236 * T3
            Dim F As Double = 21.2964 + 390.67050646 * k - 0.0016528 * T2 - 0.00000239 * T3
            Dim C1 As Double = (0.1734 - 0.000393 * T) * Math.Sin(M * dr) + 0.0021 * Math.Sin(2 * dr * M)
            C1 = C1 - 0.4068 * Math.Sin(Mpr * dr) + 0.0161 * Math.Sin(dr * 2 * Mpr)
            C1 = C1 - 0.0004 * Math.Sin(dr * 3 * Mpr)
            C1 = C1 + 0.0104 * Math.Sin(dr * 2 * F) - 0.0051 * Math.Sin(dr * (M + Mpr))
            C1 = C1 - 0.0074 * Math.Sin(dr * (M - Mpr)) + 0.0004 * Math.Sin(dr * (2 * F + M))
            C1 = C1 - 0.0004 * Math.Sin(dr * (2 * F - M)) - 0.0006 * Math.Sin(dr * (2 * F + Mpr))
            C1 = C1 + 0.001 * Math.Sin(dr * (2 * F - Mpr)) + 0.0005 * Math.Sin(dr * (2 * Mpr + M))
            Dim deltaT As Double
            If T < -11 Then
                deltaT = 0.001 + 0.000839 * T + 0.0002261 * T2 - 0.00000845 * T3 - 0.000000081 * T * T3
            Else
                deltaT = -0.000278 + 0.000265 * T + 0.000262 * T2
            End If
            Return Jd1 + C1 - deltaT
        End Function

        Private Shared Function NewMoonDay(ByVal k As Integer, ByVal TimeZone As Double) As Integer
            Return CInt(Math.Floor(NewMoon(k) + 0.5 + TimeZone / 24))
        End Function

        ''' <summary>
        ''' The sun's longitude, in radians, at a Julian date.
        ''' </summary>
        Private Shared Function SunLongitude(ByVal jdn As Double) As Double
            Dim T As Double = (jdn - 2451545.0) / 36525
            Dim T2 As Double = T * T
            Dim dr As Double = Math.PI / 180
            Dim M As Double = 357.5291 + 35999.0503 * T - 0.0001559 * T2 - 0.00000048 * T * T2
            Dim L0 As Double = 280.46645 + 36000.76983 * T + 0.0003032 * T2
            Dim DL As Double = (1.9146 - 0.004817 * T - 0.000014 * T2) * Math.Sin(dr * M)
            DL += (0.019993 - 0.000101 * T) * Math.Sin(dr * 2 * M) + 0.00029 * Math.Sin(dr * 3 * M)
            Dim L As Double = (L0 + DL) * dr
            Return L - Math.PI * 2 * Math.Floor(L / (Math.PI * 2))
        End Function

        ''' <summary>
        ''' Which of the twelve 30-degree sectors the sun is in at the start of a day.
        ''' </summary>
        Private Shared Function SunSector(ByVal dayNumber As Integer, ByVal TimeZone As Double) As Integer
            Return CInt(Math.Floor(SunLongitude(dayNumber - 0.5 - TimeZone / 24) / Math.PI * 6))
        End Function

        ''' <summary>
        ''' First day of lunar month 11 of a year: the one that holds the winter solstice.
        ''' </summary>
        Private Shared Function LunarMonth11(ByVal yy As Integer, ByVal TimeZone As Double) As Integer
            Dim off As Integer = JulianDay(31, 12, yy) - 2415021
            Dim k As Integer = CInt(Math.Floor(off / 29.530588853))
            Dim nm As Integer = NewMoonDay(k, TimeZone)
            If SunSector(nm, TimeZone) >= 9 Then nm = NewMoonDay(k - 1, TimeZone)
            Return nm
        End Function

        ''' <summary>
        ''' How many months after month 11 the leap month lies.
        ''' </summary>
        Private Shared Function LeapMonthOffset(ByVal a11 As Integer, ByVal TimeZone As Double) As Integer
            Dim k As Integer = CInt(Math.Floor((a11 - 2415021.076998695) / 29.530588853 + 0.5))
            Dim i As Integer = 1
            Dim arc As Integer = SunSector(NewMoonDay(k + i, TimeZone), TimeZone)
            Dim last As Integer
            Do
                last = arc
                i += 1
                arc = SunSector(NewMoonDay(k + i, TimeZone), TimeZone)
            Loop While arc <> last AndAlso i < 14
            Return i - 1
        End Function

    End Class
End Namespace
