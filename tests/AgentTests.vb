Imports System.Reflection

Public Class AgentTests

    ''' <summary>
    ''' A first start (no character set) with the Agent server placeholder where the code looks
    ''' for it, then the character chosen as 検索 does once the dialog's FileOk has set
    ''' CommonDialogFileOk. What reaches the Agent stand-in is written to requests.
    ''' </summary>
    Private Function FirstStartChoosingCharacter(character As String, requests As StringWriter) As EconomicInd
        ' MONO_IOMAP looks for C:\Windows\Msagent\Agentsvr.exe below the current folder.
        File.WriteAllText(Directory.CreateDirectory(Path.Combine(Environment.CurrentDirectory, "C:/Windows/Msagent")).FullName & "/Agentsvr.exe", "")
        File.WriteAllText(character, "")
        ProgramSettings()("agentcharctor") = ""
        LayCalendar(Today.AddDays(1).AddHours(9), "USD", "米国", "明日の指標")
        Console.SetOut(requests)
        Dim form As New EconomicInd
        form.Show()
        SetField(form, "AgentFullPath", character)
        CallMember(form, "Agent_init")
        Return form
    End Function

    Private Sub RaiseOn(target As Object, onEvent As String, args As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {args})
    End Sub

    Private Function Requests(writer As StringWriter) As String()
        Return writer.ToString().Split({vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub CharacterChosenOnAFirstStartIsLoadedAndSpeaks()
        Dim character = Path.Combine(NewFolder(), "merlin.acs")
        Dim writer As New StringWriter
        Using form = FirstStartChoosingCharacter(character, writer)
            CallMember(form, "Agent_Speak", "テストです。")
        End Using
        Assert.Equal({"Agent: Load Agentid " & character, "Agent Agentid: Show", "Agent Agentid: Play Announce",
                      "Agent Agentid: Speak テストです。", "Agent Agentid: Play Wave", "Agent Agentid: Hide"},
                     Requests(writer).Where(Function(line) Not line.Contains(" = ")).ToArray())
    End Sub

    <Fact>
    Public Sub LeavingTheAgentFieldReloadsTheCharacterUnderItsShortName()
        Dim character = Path.Combine(NewFolder(), "merlin.acs")
        Dim writer As New StringWriter
        Using form = FirstStartChoosingCharacter(character, writer)
            Dim field = form.Controls("Agent_Text")
            field.Text = "typed"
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
            RaiseOn(dialog, "OnFileOk", New ComponentModel.CancelEventArgs)
            Assert.True(CBool(FieldOf(form, "CommonDialogFileOk")))
        End Using
    End Sub

    <Fact>
    Public Sub KitchenTimerAlarmShowsStopAndAClickOnItTurnsBackToSearch()
        LayCalendar(Today.AddDays(1).AddHours(9), "USD", "米国", "明日の指標")
        Using form As New EconomicInd
            form.Show()
            Dim button = CType(form.Controls("Agent_Command"), Windows.Forms.Button)
            SetField(form, "administratorpasscheck", True)
            SetField(form, "TimerNumber", 1)
            SetField(form, "KitchenTimer", Now.AddMinutes(-2))
            CallMember(form, "Timer1_Tick", form, EventArgs.Empty)
            Assert.Equal("停止", button.Text)
            Assert.Equal(Drawing.Color.Red, button.ForeColor)

            button.PerformClick()
            Assert.Equal("検索", button.Text)
            Assert.Equal(Drawing.SystemColors.ControlText, button.ForeColor)
        End Using
    End Sub

End Class
