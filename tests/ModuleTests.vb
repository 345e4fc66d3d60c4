''' <summary>
''' Calls two shared functions of the program's module by reflection: token, which splits text at a
''' separator string, and getDateWeekNum, which gives the date of the nth given weekday of a month.
''' </summary>
Public Class ModuleTests
    Private ReadOnly [module] As Type = GetType(EconomicInd).Assembly.GetType("WindowsApplication1.EconomicInd_Module1")

    ''' <summary>Calls token as the form does and gives back its data() and count.</summary>
    Private Function CallToken(text As String, separator As String, data As String()) As (Data As String(), Count As Integer)
        ' Reflection writes ByRef results back into args, so the filled array and the field count
        ' are read from positions 2 and 3 after the call.
        Dim args As Object() = {text, separator, data, 0}
        [module].GetMethod("token").Invoke(Nothing, args)
        Return (DirectCast(args(2), String()), CInt(args(3)))
    End Function

    <Fact>
    Public Sub TokenSplitsAtEachSeparatorAndCountsTheFields()
        Dim data(10) As String
        data(0) = "untouched"
        Dim result = CallToken("a,b,,c", ",", data)
        Assert.Equal(4, result.Count)
        ' Fields are stored from index 1 on, so index 0 keeps what the caller put there.
        Assert.Equal({"untouched", "a", "b", "", "c"}, result.Data.Take(5).ToArray())

        result = CallToken("金融政策日銀会合", "日銀", data)
        Assert.Equal(2, result.Count)
        Assert.Equal("会合", result.Data(2))

        result = CallToken("USD", ",", data)
        Assert.Equal(1, result.Count)
        Assert.Equal("USD", result.Data(1))
    End Sub

    <Fact>
    Public Sub DateWeekNumGivesTheNthWeekdayAndAMissingFifthFallsPastTheMonth()
        Dim getDateWeekNum = [module].GetMethod("getDateWeekNum")
        ' 2026/12/01 is a Tuesday (3), 2026/02/01 a Sunday (1).
        Assert.Equal(#12/15/2026#, getDateWeekNum.Invoke(Nothing, New Object() {2026, 12, 3, 3}))
        Assert.Equal(#12/7/2026#, getDateWeekNum.Invoke(Nothing, New Object() {2026, 12, 2, 1}))
        ' The arguments are year, month, weekday (1 is Sunday) and n; February 2026 has only four
        ' Sundays, so the fifth lands on 2026/03/01.
        Assert.Equal(3, DirectCast(getDateWeekNum.Invoke(Nothing, New Object() {2026, 2, 1, 5}), Date).Month)
    End Sub
End Class
