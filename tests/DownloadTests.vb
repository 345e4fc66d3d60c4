''' <summary>
''' Serves calendar events over local HTTP through ServeCalendar and, where files are written,
''' points the form's private apppath field at a new temporary folder. It then invokes the private
''' download and parsing members by reflection and reads back the written files or fields. Checks on
''' the written calendar skip its first ten lines and compare only the event lines after them.
''' </summary>
Public Class DownloadTests

    <Fact>
    Public Sub SiteTwoShiftJisPageIsParsedIntoTheCalendar()
        Dim folder = NewFolder()
        Dim month = Format(Now, "yyyy/MM")
        ' Of these four events, only the first two are expected back: the one with an empty
        ' country and the one whose importance is "-" are dropped.
        ServeCalendar(month & "/10,25:30,3,USD,米国,雇用統計",
                      month & "/12,22:30,2,EUR,ユーロ,消費者物価指数,前年比,11月",
                      month & "/13,10:00,3,JPY,,国名のない指標",
                      month & "/14,10:00,-,GBP,英国,重要度のない指標")

        Using form As New EconomicInd
            SetField(form, "apppath", folder)
            CallMember(form, "GetEconomicInd", 0, 2)
        End Using

        ' Lines from this page keep the country rather than the currency, 25:30 becomes 01:30 of
        ' the next day, and trailing columns are not kept.
        Assert.Equal({month & "/11,01:30:00,3,米国,雇用統計", month & "/12,22:30:00,2,ユーロ,消費者物価指数"},
                     ReadLines(folder, CalendarFile).Skip(10).ToArray())
    End Sub

    <Fact>
    Public Sub SiteOneKeepsTheYearWhenAnAfterMidnightTimeRollsOver()
        ServeCalendar("2028/01/27,27:00,3,USD,米国,政策金利")
        Using form As New EconomicInd
            SetField(form, "getdatacount", -1)
            CallMember(form, "SetEconomicInd", "202801")
            ' 27:00 on 2028/01/27 becomes 03:00 on 2028/01/28; the year and the currency are kept.
            Assert.Equal({"2028/01/28,03:00:00,3,USD,政策金利"}, FieldOf(form, "getdata"))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadingAllMonthsRewritesTheNoticeCountryFile()
        Dim folder = NewFolder()
        ServeCalendar(Format(Now.AddMonths(-15), "yyyy/MM") & "/03,10:00,2,EUR,ユーロ,十五か月前の指標",
                      Format(Now, "yyyy/MM") & "/03,10:00,2,CNY,中国,今月の指標")
        WriteLines(folder, NoticeCountryFile, "経済指標通知国（通貨コード）,重要度", "JPY,1")

        Using form As New EconomicInd
            SetField(form, "apppath", folder)
            CallMember(form, "GetEconomicInd", 999, 1)
        End Using

        Assert.Equal(12, ReadLines(folder, CalendarFile).Length)
        Dim notice = ReadLines(folder, NoticeCountryFile)
        ' After its first three lines, the notice file no longer holds JPY,1; it lists USD,2 and,
        ' commented out with //, the currency and country of both served events at importance 2.
        Assert.Equal({"USD,2", "//米国,2", "//EUR,2", "//ユーロ,2", "//CNY,2", "//中国,2"}, notice.Skip(3).ToArray())
    End Sub

    <Fact>
    Public Sub UnreachableAddressLeavesTheErrorText()
        Dim address = "http://127.0.0.1:" & FreePort() & "/calendar.xml"
        Using form As New EconomicInd
            CallMember(form, "GetoHttp", address, "Get_unreachable")
            ' A failed request leaves text naming the address in ObjWebResponse and leaves
            ' oHttpStatus False.
            Assert.Contains("strURI:" & address, CStr(FieldOf(form, "ObjWebResponse")))
            Assert.False(CBool(FieldOf(form, "oHttpStatus")))
        End Using
    End Sub

End Class
