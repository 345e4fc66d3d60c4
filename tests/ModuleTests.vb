Public Class ModuleTests
    Private ReadOnly [module] As Type = GetType(EconomicInd).Assembly.GetType("WindowsApplication1.EconomicInd_Module1")

    <Fact>
    Public Sub TokenSplitsAtEachSeparatorAndCountsTheFields()
        Dim data(10) As String
        data(0) = "untouched"
        Dim args As Object() = {"a,b,,c", ",", data, 0}
        [module].GetMethod("token").Invoke(Nothing, args)
        Assert.Equal(4, args(3))
        Assert.Equal({"untouched", "a", "b", "", "c"}, DirectCast(args(2), String()).Take(5).ToArray())

        args = {"金融政策日銀会合", "日銀", data, 0}
        [module].GetMethod("token").Invoke(Nothing, args)
        Assert.Equal(2, args(3))
        Assert.Equal("会合", DirectCast(args(2), String())(2))

        args = {"USD", ",", data, 0}
        [module].GetMethod("token").Invoke(Nothing, args)
        Assert.Equal(1, args(3))
        Assert.Equal("USD", DirectCast(args(2), String())(1))
    End Sub

    <Fact>
    Public Sub DateWeekNumGivesTheNthWeekdayAndAMissingFifthFallsPastTheMonth()
        Dim getDateWeekNum = [module].GetMethod("getDateWeekNum")
        ' 2026/12/01 is a Tuesday (3), 2026/02/01 a Sunday (1).
        Assert.Equal(#12/15/2026#, getDateWeekNum.Invoke(Nothing, New Object() {2026, 12, 3, 3}))
        Assert.Equal(#12/7/2026#, getDateWeekNum.Invoke(Nothing, New Object() {2026, 12, 2, 1}))
        Assert.Equal(3, DirectCast(getDateWeekNum.Invoke(Nothing, New Object() {2026, 2, 1, 5}), Date).Month)
    End Sub
End Class
