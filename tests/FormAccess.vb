Imports System.Reflection

''' <summary>
''' Reaches the form's private members as its own events do, and the data files that the program
''' keeps beside its assembly.
''' </summary>
Friend Module FormAccess
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Const CalendarFile As String = "経済指標発表カレンダー.txt"
    Public Const ValidCalendarFile As String = "有効経済指標発表カレンダー.txt"
    Public Const NoticeCountryFile As String = "経済指標通知国（通貨コード）および重要度.txt"

    Public Function CallMember(form As EconomicInd, name As String, ParamArray args() As Object) As Object
        Return GetType(EconomicInd).GetMethod(name, Members).Invoke(form, args)
    End Function

    Public Function FieldOf(form As EconomicInd, name As String) As Object
        Return GetType(EconomicInd).GetField(name, Members).GetValue(form)
    End Function

    Public Sub SetField(form As EconomicInd, name As String, value As Object)
        GetType(EconomicInd).GetField(name, Members).SetValue(form, value)
    End Sub

    ''' <summary>The program's own folder (My.Application.Info.DirectoryPath).</summary>
    Public Function ProgramFolder() As String
        Return Path.GetDirectoryName(GetType(EconomicInd).Assembly.Location)
    End Function

    Public Sub WriteLines(folder As String, name As String, ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(folder, name), lines, Text.Encoding.Default)
    End Sub

    Public Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>A port on 127.0.0.1 that nothing listens on.</summary>
    Public Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>The program's My.MySettings.Default.</summary>
    Public Function ProgramSettings() As Configuration.ApplicationSettingsBase
        Return CType(GetType(EconomicInd).Assembly.GetType("WindowsApplication1.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
    End Function

    Private CalendarSiteData As String

    ''' <summary>
    ''' Gives the calendar-site stand-in these events ("yyyy/MM/dd,HH:mm,importance,currency,country,
    ''' name[,COMP[,MON]]"); the first call starts it and points the program's two addresses at it.
    ''' </summary>
    Public Sub ServeCalendar(ParamArray events() As String)
        If CalendarSiteData Is Nothing Then
            CalendarSiteData = Path.Combine(NewFolder(), "calendar.txt")
            Dim port = FreePort()
            CalendarSite.Start(port, CalendarSiteData)
            Dim settings = ProgramSettings()
            settings("EconomicIndURI") = "http://127.0.0.1:" & port & "/web/keizai_calendar_all_"
            settings("EconomicInd2URI") = "http://127.0.0.1:" & port & "/nomurajoy/"
        End If
        File.WriteAllLines(CalendarSiteData, events, Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Writes one release of importance 2 and the daily (2000/01/01) lines to the calendar in the
    ''' program's folder, and serves the release for the start's download on the first of a month
    ''' (which keeps the daily lines).
    ''' </summary>
    Public Sub LayCalendar(release As Date, currency As String, country As String, name As String, ParamArray dailyLines() As String)
        ServeCalendar(Format(release, "yyyy/MM/dd,HH:mm") & ",2," & currency & "," & country & "," & name)
        WriteLines(ProgramFolder(), CalendarFile, {"経済指標発表日,経済指標発表時刻", Format(release, "yyyy/MM/dd,HH:mm:00") & ",2," & currency & "," & name}.Concat(dailyLines).ToArray())
    End Sub

    ''' <summary>The start of the current minute; with less than ten seconds of it left, of the next.</summary>
    Public Function ThisMinute() As Date
        Do While Now.Second >= 50
            Threading.Thread.Sleep(100)
        Loop
        Return Today.AddMinutes(Math.Floor(Now.TimeOfDay.TotalMinutes))
    End Function

    ''' <summary>
    ''' Ticks the forms, as Timer1 does, through the whole of the next second that is a multiple of
    ''' ten: the only seconds in which a stage announces.
    ''' </summary>
    Public Sub TickThroughAnnouncingSecond(ParamArray forms() As EconomicInd)
        Do While Now.Second Mod 10 = 0
            Threading.Thread.Sleep(50)
        Loop
        Do Until Now.Second Mod 10 = 0
            Threading.Thread.Sleep(50)
        Loop
        Do While Now.Second Mod 10 = 0
            For Each form In forms
                CallMember(form, "Timer1_Tick", form, EventArgs.Empty)
            Next
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' Holds Shift+Ctrl and right-clicks the middle of the control through the X server, as a user
    ''' does.
    ''' </summary>
    Public Sub ShiftCtrlRightClick(target As Windows.Forms.Control)
        Dim middle = target.PointToScreen(New Drawing.Point(target.Width \ 2, target.Height \ 2))
        For Each action In {"mousemove " & middle.X & " " & middle.Y, "keydown ctrl+shift", "click 3", "keyup ctrl+shift"}
            XdoTool(action)
        Next
    End Sub

    ''' <summary>Runs one xdotool step, then lets the forms handle its events.</summary>
    Private Sub XdoTool(command As String)
        Diagnostics.Process.Start("xdotool", command).WaitForExit()
        Dim handled = Now.AddSeconds(0.3)
        Do While Now < handled
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Public Function ReadLines(folder As String, name As String) As String()
        Return File.ReadAllLines(Path.Combine(folder, name), Text.Encoding.Default)
    End Function
End Module
