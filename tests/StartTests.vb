''' <summary>
''' Opens the form against the program's own folder and checks what its start leaves there. That
''' means the calendar re-sorted or freshly downloaded, the valid calendar and the notice-country
''' file. The tests also check the countdown text and how the notice count box handles typed values.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub OpeningTheFormResortsTheCalendarAndWritesTheNoticeCountryFile()
        Dim folder = ProgramFolder()
        Dim today = Format(Now, "yyyy/MM/dd")
        Dim tomorrow = Format(Now.AddDays(1), "yyyy/MM/dd")
        ' Deleting the notice file means the assertions below see only what the start wrote.
        File.Delete(Path.Combine(folder, NoticeCountryFile))
        ' On the first day of a month the start downloads instead; the site then gives the same lines.
        ServeCalendar(tomorrow & ",09:00,2,EUR,ユーロ,明日の指標", today & ",23:59,2,USD,米国,今日の指標")
        ' Tomorrow's line is laid before today's, next to a 2000/01/01 daily line, so the
        ' re-sorted order can be checked.
        WriteLines(folder, CalendarFile, "経済指標発表日,経済指標発表時刻",
                   tomorrow & ",09:00:00,2,EUR,明日の指標",
                   today & ",23:59:00,2,USD,今日の指標",
                   "2000/01/01,08:00:00,1,ORG,毎日の通知")

        Using form As New EconomicInd
            form.Show()
            Assert.StartsWith("重要経済指標発表通知　Ver.", form.Text)
            Assert.Equal(1, FieldOf(form, "noticecount"))
        End Using

        Dim calendar = ReadLines(folder, CalendarFile)
        ' Ten leading lines come first, the header among them now carrying an importance column,
        ' followed by the three event lines in date order with the 2000/01/01 line first.
        Assert.Equal(13, calendar.Length)
        Assert.StartsWith("経済指標発表日,経済指標発表時刻,重要度", calendar(0))
        Assert.Equal({"2000/01/01,08:00:00,1,ORG,毎日の通知", today & ",23:59:00,2,USD,今日の指標", tomorrow & ",09:00:00,2,EUR,明日の指標"}, calendar.Skip(10).ToArray())
        Dim notice = ReadLines(folder, NoticeCountryFile)
        Assert.Contains("USD,2", notice)
        Assert.Contains("//EUR,2", notice)
        Assert.Contains("//ユーロ,2", notice)
    End Sub

    <Fact>
    Public Sub FirstStartDownloadsThisMonthAndTheNextTwoFromSiteOne()
        Dim folder = ProgramFolder()
        Dim month = Format(Now, "yyyy/MM")
        ' With all three files gone, the start downloads the calendar rather than reading one.
        File.Delete(Path.Combine(folder, CalendarFile))
        File.Delete(Path.Combine(folder, NoticeCountryFile))
        File.Delete(Path.Combine(folder, ValidCalendarFile))
        ' Events with no currency, with importance "-", or three months ahead are served but not
        ' expected back.
        ServeCalendar(month & "/10,25:30,3,USD,米国,雇用統計",
                      month & "/12,22:30,2,EUR,ユーロ,消費者物価指数,前年比,11月",
                      month & "/13,10:00,3,,日本,通貨のない指標",
                      month & "/14,10:00,-,GBP,英国,重要度のない指標",
                      Format(Now.AddMonths(2), "yyyy/MM") & "/05,09:00,2,USD,米国,二か月後の指標",
                      Format(Now.AddMonths(3), "yyyy/MM") & "/05,09:00,2,JPY,日本,三か月後の指標")

        Using form As New EconomicInd
            form.Show()
        End Using

        ' 25:30 rolls to 01:30 of the next day; "*" COMP and MON are left out.
        Assert.Equal({month & "/11,01:30:00,3,USD,雇用統計",
                      month & "/12,22:30:00,2,EUR,11月消費者物価指数（前年比）",
                      Format(Now.AddMonths(2), "yyyy/MM") & "/05,09:00:00,2,USD,二か月後の指標"},
                     ReadLines(folder, CalendarFile).Skip(10).ToArray())
        Assert.Contains("USD,2", ReadLines(folder, NoticeCountryFile))
        ' The valid calendar ends with the event two months ahead, the latest one kept.
        Assert.Equal(Format(Now.AddMonths(2), "yyyy/MM") & "/05,09:00:00,2,USD,二か月後の指標", ReadLines(folder, ValidCalendarFile).Last())
    End Sub

    <Fact>
    Public Sub TheNoticeLineCountsDownToTheNextRelease()
        Dim folder = ProgramFolder()
        WriteLines(folder, NoticeCountryFile, "経済指標通知国（通貨コード）,重要度", "USD,2")
        ' The notice file watches USD at importance 2, so this release forty minutes ahead is the
        ' one counted down to.
        LayCalendar(Now.AddMinutes(40), "USD", "米国", "四十分後の指標")

        Using form As New EconomicInd
            form.Show()
            CallMember(form, "Timer1_Tick", form, EventArgs.Empty)
            ' Either 40 or 41 minutes is accepted, since the exact count depends on the seconds at
            ' which the test runs.
            Assert.Matches("^次の重要な経済指標の発表時刻まで 4[01] 分です。$", form.Controls("Notice_Text").Text)
        End Using
    End Sub

    <Fact>
    Public Sub NoticeCountAcceptsOneToFiveAndFloorsDecimals()
        Using form As New EconomicInd
            Dim box = form.Controls("Notice_Numbrer")
            ' Each pair is the typed text and the value then expected in both the box and
            ' SaveNotice_Numbrer; 3.7 becomes 3 and 5.9 becomes 5.
            For Each accepted In {("3.7", "3"), ("5.9", "5"), ("1", "1")}
                box.Text = accepted.Item1
                CallMember(form, "Notice_Numbrer_Leave", box, EventArgs.Empty)
                Assert.Equal(accepted.Item2, box.Text)
                Assert.Equal(accepted.Item2, FieldOf(form, "SaveNotice_Numbrer"))
            Next
        End Using
    End Sub

End Class
