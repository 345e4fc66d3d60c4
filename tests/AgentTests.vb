Imports System.Reflection

''' <summary>
''' Each test builds its form through FirstStartChoosingCharacter and asserts on the Agent requests
''' that Console output captures.
''' </summary>
Public Class AgentTests

    ''' <summary>
    ''' A first start (no character set) with the Agent server placeholder where the code looks
    ''' for it, then the character chosen as 検索 does once the dialog's FileOk has set
    ''' CommonDialogFileOk, over a calendar of one USD release (雇用統計) and the daily lines. What
    ''' reaches the Agent stand-in is written to requests.
    ''' </summary>
    Private Function FirstStartChoosingCharacter(character As String, requests As StringWriter, release As Date, ParamArray dailyLines() As String) As EconomicInd
        ' MONO_IOMAP looks for C:\Windows\Msagent\Agentsvr.exe below the current folder.
        File.WriteAllText(Directory.CreateDirectory(Path.Combine(Environment.CurrentDirectory, "C:/Windows/Msagent")).FullName & "/Agentsvr.exe", "")
        ' An empty file is enough, because AgentCharacters.Load checks only that the path exists.
        File.WriteAllText(character, "")
        ProgramSettings()("agentcharctor") = ""
        LayCalendar(release, "USD", "米国", "雇用統計", dailyLines)
        ' Console output for the whole process now goes to the writer, including the AgentObjects
        ' classes' request lines.
        Console.SetOut(requests)
        Dim form As New EconomicInd
        form.Show()
        SetField(form, "AgentFullPath", character)
        ' AgentFullPath is set just as the file dialog would set it before Agent_init runs.
        CallMember(form, "Agent_init")
        Return form
    End Function

    ''' <summary>
    ''' A release a day away keeps every countdown stage from speaking during these tests.
    ''' </summary>
    Private ReadOnly Tomorrow9 As Date = Today.AddDays(1).AddHours(9)

    Private Sub RaiseOn(target As Object, onEvent As String, args As EventArgs)
        ' Calls the protected On* method, raising the event as the control itself would.
        target.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {args})
    End Sub

    Private Function Requests(writer As StringWriter) As String()
        ' Splitting on both CR and LF with empties removed gives one entry per line for either
        ' line ending.
        Return writer.ToString().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>What the character was asked to speak.</summary>
    Private Function Spoken(writer As StringWriter) As String()
        ' 21 is the length of "Agent Agentid: Speak ", so only the spoken text remains.
        Return Requests(writer).Where(Function(line) line.StartsWith("Agent Agentid: Speak ")).Select(Function(line) line.Substring(21)).ToArray()
    End Function

    <Fact>
    Public Sub CharacterChosenOnAFirstStartIsLoadedAndSpeaks()
        Dim character = Path.Combine(NewFolder(), "merlin.acs")
        Dim writer As New StringWriter
        Using form = FirstStartChoosingCharacter(character, writer, Tomorrow9)
            CallMember(form, "Agent_Speak", "テストです。")
        End Using
        ' Dropping property sets (" = ") removes Connected, Left and Top, leaving the load, show,
        ' animation, speech and hide requests in order.
        Assert.Equal({"Agent: Load Agentid " & character, "Agent Agentid: Show", "Agent Agentid: Play Announce",
                      "Agent Agentid: Speak テストです。", "Agent Agentid: Play Wave", "Agent Agentid: Hide"},
                     Requests(writer).Where(Function(line) Not line.Contains(" = ")).ToArray())
    End Sub

    <Fact>
    Public Sub LeavingTheAgentFieldReloadsTheCharacterUnderItsShortName()
        Dim character = Path.Combine(NewFolder(), "merlin.acs")
        Dim writer As New StringWriter
        Using form = FirstStartChoosingCharacter(character, writer, Tomorrow9)
            Dim field = form.Controls("Agent_Text")
            field.Text = "typed"
            ' Raising Leave unloads the character and loads it again from the same path, then
            ' shows the file name without its extension.
            RaiseOn(field, "OnLeave", EventArgs.Empty)
            Assert.Equal("merlin", field.Text)
        End Using
        Assert.Equal({"Agent: Load Agentid " & character, "Agent: Unload Agentid", "Agent: Load Agentid " & character},
                     Requests(writer).Where(Function(line) line.Contains("Load") Or line.Contains("Unload")).ToArray())
    End Sub

    <Fact>
    Public Sub TheDialogsFileOkSetsCommonDialogFileOk()
        Using form As New EconomicInd
            Dim dialog = CType(FieldOf(form, "_OpenFileDialog1"), Windows.Forms.OpenFileDialog)
            ' A fresh CancelEventArgs is not cancelled, as with a confirmed file choice.
            RaiseOn(dialog, "OnFileOk", New ComponentModel.CancelEventArgs)
            Assert.True(CBool(FieldOf(form, "CommonDialogFileOk")))
        End Using
    End Sub

    <Fact>
    Public Sub WithAllNoticesByTheAgentTheOneMinuteStageSpeaksTheReleaseAsOftenAsTheNoticeCount()
        Dim labelColour = ProgramSettings()("agentlabelforcolor")
        ' ProgramSettings is shared by every test, so the Finally restores the previous colour.
        ProgramSettings()("agentlabelforcolor") = Drawing.Color.Red
        Dim writer As New StringWriter
        Try
            ' A release one minute after the current minute puts the form in its one-minute stage.
            Using form = FirstStartChoosingCharacter(Path.Combine(NewFolder(), "merlin.acs"), writer, ThisMinute().AddMinutes(1))
                TickThroughAnnouncingSecond(form)
                ' The expected repeat count is read from the form's own Notice_Numbrer field.
                Assert.Equal(Enumerable.Repeat("雇用統計の発表時刻　１分前です。", CInt(form.Controls("Notice_Numbrer").Text)), Spoken(writer))
            End Using
        Finally
            ProgramSettings()("agentlabelforcolor") = labelColour
        End Try
    End Sub

    <Fact>
    Public Sub ReminderOneMinuteStageSpeaksOrgTextWithItsTimeAndBodyTextAlone()
        ' A reminder line is date, time, importance, kind and text. The time is one minute ahead.
        Dim reminder = "2000/01/01," & Format(ThisMinute().AddMinutes(1), "HH:mm:ss") & ",1,"
        Dim writer As New StringWriter
        ' With ORG, the text is spoken with the time suffix added. With BODY, the text is spoken
        ' as it stands.
        Using org = FirstStartChoosingCharacter(Path.Combine(NewFolder(), "merlin.acs"), writer, Tomorrow9, reminder & "ORG,定例会議")
            ' Both forms write to one writer, so the checks use Contains rather than the exact
            ' sequence.
            Using body = FirstStartChoosingCharacter(Path.Combine(NewFolder(), "merlin.acs"), writer, Tomorrow9, reminder & "BODY,退社の準備をしてください。")
                TickThroughAnnouncingSecond(org, body)
            End Using
        End Using
        Assert.Contains("定例会議時刻の１分前です。", Spoken(writer))
        Assert.Contains("退社の準備をしてください。", Spoken(writer))
    End Sub

    <Fact>
    Public Sub ShiftCtrlRightClickOnThirtyMinutesPlaysTheCurrentReminderThroughTheCharacter()
        Dim writer As New StringWriter
        ' The reminder is forty minutes ahead, so after one tick it is the current reminder for
        ' the thirty-minute check.
        Using form = FirstStartChoosingCharacter(Path.Combine(NewFolder(), "merlin.acs"), writer, Tomorrow9, "2000/01/01," & Format(Now.AddMinutes(40), "HH:mm:ss") & ",1,ORG,定例会議")
            CallMember(form, "Timer1_Tick", form, EventArgs.Empty)
            ShiftCtrlRightClick(form.Controls("CheckTime0"))
        End Using
        ' Only this single speech is expected. The day-away release adds none.
        Assert.Equal({"定例会議時刻の３０分前です。"}, Spoken(writer))
    End Sub

    <Fact>
    Public Sub KitchenTimerAlarmShowsStopAndAClickOnItTurnsBackToSearch()
        LayCalendar(Tomorrow9, "USD", "米国", "雇用統計")
        Using form As New EconomicInd
            form.Show()
            Dim button = CType(form.Controls("Agent_Command"), Windows.Forms.Button)
            SetField(form, "administratorpasscheck", True)
            SetField(form, "TimerNumber", 1)
            ' A kitchen timer set two minutes in the past is already due when the tick runs.
            SetField(form, "KitchenTimer", Now.AddMinutes(-2))
            CallMember(form, "Timer1_Tick", form, EventArgs.Empty)
            Assert.Equal("停止", button.Text)
            Assert.Equal(Drawing.Color.Red, button.ForeColor)

            ' PerformClick raises Click, which stops the alarm and restores the search caption and
            ' colour.
            button.PerformClick()
            Assert.Equal("検索", button.Text)
            Assert.Equal(Drawing.SystemColors.ControlText, button.ForeColor)
        End Using
    End Sub

End Class
