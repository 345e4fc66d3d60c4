''' <summary>
''' Lays a calendar and notice-country file in a temporary folder and runs the form's
''' EconomicInd_Date with 1. It then checks that the valid calendar holds, in sorted order, exactly
''' today's lines whose currency is watched at enough importance and whose weekday, week and month
''' columns match today.
''' </summary>
Public Class TodayListTests

    <Fact>
    Public Sub TodaysListHoldsTodaysWatchedLinesThatTheirColumnsAllow()
        Dim folder = NewFolder()
        Dim today = Format(Now, "yyyy/MM/dd")
        Dim weekday = Microsoft.VisualBasic.Weekday(Now)
        Dim otherWeekday = weekday Mod 7 + 1
        ' week is the occurrence of today's weekday within the month: day 15 gives 14 \ 7 + 1 = 3.
        ' The Mod forms pick a different value in range, wrapping 7, 5 and 12 back to 1.
        Dim week = (Now.Day - 1) \ 7 + 1
        Dim month = Now.Month
        Dim kept = {
            today & ",10:00:00,2,USD,今日の米国指標",
            today & ",12:00:00,2,USD,曜日一致,," & weekday,
            today & ",13:00:00,2,USD,週一致,," & weekday & "," & week,
            today & ",14:00:00,2,USD,月一致,," & weekday & ",," & month}
        ' Each dropped line fails one rule: importance 1, JPY commented out with //, one
        ' mismatched column, or yesterday's date.
        Dim dropped = {
            today & ",10:30:00,1,USD,重要度不足",
            today & ",11:00:00,3,JPY,監視外の国",
            today & ",12:30:00,2,USD,曜日不一致,," & otherWeekday,
            today & ",13:30:00,2,USD,週不一致,," & weekday & "," & (week Mod 5 + 1),
            today & ",14:30:00,2,USD,月不一致,," & weekday & ",," & (month Mod 12 + 1),
            Format(Now.AddDays(-1), "yyyy/MM/dd") & ",10:00:00,2,USD,昨日の指標"}
        ' Weekday group 21 is Monday to Friday; month group 23 is every third month.
        Dim weekdayGroup = today & ",15:00:00,2,USD,平日,,21"
        Dim monthGroup = today & ",15:30:00,2,USD,四半期,," & weekday & ",,23"
        WriteLines(folder, NoticeCountryFile, "経済指標通知国（通貨コード）,重要度", "USD,2", "//JPY,2")
        WriteLines(folder, CalendarFile, {"経済指標発表日"}.Concat(kept).Concat(dropped).Concat({weekdayGroup, monthGroup}).ToArray())

        Using form As New EconomicInd
            SetField(form, "apppath", folder)
            CallMember(form, "EconomicInd_Date", 1)
        End Using

        Dim expected = kept.ToList()
        ' The group lines are expected only Monday to Friday and in months divisible by three.
        If weekday >= 2 And weekday <= 6 Then expected.Add(weekdayGroup)
        If month Mod 3 = 0 Then expected.Add(monthGroup)
        ' Sorted ordinally ignoring case, the order the written lines are expected in.
        expected.Sort(StringComparer.OrdinalIgnoreCase)
        Dim written = ReadLines(folder, ValidCalendarFile)
        Assert.StartsWith("経済指標発表日,経済指標発表時刻", written(0))
        Assert.Equal(expected, written.Skip(1).ToList())
        Directory.Delete(folder, True)
    End Sub

End Class
