''' <summary>The extras behind the administrator check; each test sets administratorpasscheck itself.</summary>
Public Class AdministratorTests

    <Fact>
    Public Sub TheCountdownReachingZeroAppendsTheReleaseToTheLogInKtecBesideTheProgramFolder()
        ' KTEC is a sibling of the program folder. The Finally deletes it, so the Single() below
        ' sees only this run's log.
        Dim ktec = Directory.CreateDirectory(Path.Combine(Path.GetDirectoryName(ProgramFolder()), "KTEC")).FullName
        Try
            WriteLines(ProgramFolder(), NoticeCountryFile, "経済指標通知国（通貨コード）,重要度", "USD,2")
            ' A USD release of importance 2 due this very minute makes the countdown read 0 and
            ' triggers the log entry.
            LayCalendar(ThisMinute(), "USD", "米国", "雇用統計")
            Using form As New EconomicInd
                form.Show()
                SetField(form, "administratorpasscheck", True)
                ' The tick is called directly, so the test does not wait on the timer.
                CallMember(form, "Timer1_Tick", form, EventArgs.Empty)
                Assert.Equal("次の重要な経済指標の発表時刻まで 0 分です。", form.Controls("Notice_Text").Text)
            End Using
            ' Single() twice requires exactly one log file with exactly one line. Only the leading
            ' time varies in the pattern.
            Assert.Matches("^\d\d:\d\d:\d\d,000,0,EconomicInd,雇用統計,0,0,0$", File.ReadAllLines(Directory.GetFiles(ktec).Single()).Single())
        Finally
            Directory.Delete(ktec, True)
        End Try
    End Sub

    <Fact>
    Public Sub TheBojReminderIsAddedForABojReleaseQueuedAfterMoreEntriesThanWatchLines()
        Dim folder = NewFolder()
        Dim today = Format(Now, "yyyy/MM/dd")
        ' The exact line expected in the valid calendar, dated 2000/01/01.
        Dim reminder = "2000/01/01,11:00:00,1,BODY,金融政策決定会合の結果発表日です。為替、株価の変動に注意してください。,146"
        WriteLines(folder, NoticeCountryFile, "経済指標通知国（通貨コード）,重要度", "USD,2", "JPY,1")
        ' Three entries are queued, the JPY one last, matching the test's premise of more entries
        ' than watch lines.
        WriteLines(folder, CalendarFile, "経済指標発表日",
                   today & ",01:42:00,2,USD,住宅着工件数",
                   today & ",02:14:00,2,USD,鉱工業生産",
                   today & ",03:02:00,1,JPY,日銀金融政策決定会合")

        ' Rebuilt as ID -999 does, first without the administrator flag, then with it.
        Using form As New EconomicInd
            SetField(form, "apppath", folder)
            CallMember(form, "EconomicInd_Date", -1)
            Assert.DoesNotContain(reminder, ReadLines(folder, ValidCalendarFile))
            SetField(form, "administratorpasscheck", True)
            ' Same inputs as the first call, so the flag alone decides whether the reminder line
            ' is written.
            CallMember(form, "EconomicInd_Date", -1)
        End Using

        Assert.Contains(reminder, ReadLines(folder, ValidCalendarFile))
        Directory.Delete(folder, True)
    End Sub

End Class
