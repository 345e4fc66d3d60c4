' Runs the form's per-tick clock. It refreshes the date label, picks the next upcoming
' economic-indicator entry and the next reminder from shared 1-based parallel arrays, and drives
' spoken and WAV announcements at set minutes before each one. Both lists go through the same
' steps: select the first non-skipped entry whose minute has not passed, derive the announcement
' slots from its timing code, play at most one slot per tick on ticks whose seconds are a multiple
' of ten, then write a countdown or a date into Notice_Text. The wavplay counters and their
' 2-suffixed twins persist between ticks and track each announcement window, while selectnotice2
' carries which list owns the label into the next tick. A kitchen-timer countdown and alarm are
' handled last.
Partial Public Class EconomicInd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Several tests match an exact second: 00 for the hourly calendar check and multiples of ten
    ''' for announcement attempts. The timer must therefore tick at least once per second for those
    ''' tests to fire.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim VoiceFile As System.IO.FileInfo
        Dim samenoticestr As String
        Dim validcalendar As String = Nothing
        Dim nfile As String = Nothing
        Dim i, j As Integer
        Dim dtx, dty As DateTime
        Dim VoiceFileName As String
        Dim GetVoiceStr As String
        Dim noticeended As Boolean
        Dim noticestr As String
        Dim noticestr2 As String
        Dim reminderselected As Boolean
        Dim Nfn As Integer
        Dim nOutPutdata As String
        Dim Filesiz As Long
        ' Shown to the second on every tick; the rest of the method then rebuilds its per-tick
        ' state before examining either list.
        Date_Label.Text = Format(Now, "yyyy/MM/dd HH:mm:ss")

        VoiceFileName = ""
        ' NowVoice and NowVoice2Switch are cleared every tick and set again only when an entry is
        ' selected below, so they reflect this tick's choice and stay empty once both lists are
        ' exhausted.
        NowVoice = ""
        NowVoice2Switch = False
        noticeended = False
        dtx = Nothing
        noticestr = ""
        noticestr2 = ""
        reminderselected = False
        GetVoiceStr = ""
        ' Snapshot of the label taken before any section writes to it. Every later "write only if
        ' different" test compares against this snapshot, not against text written earlier in the
        ' same tick.
        Dim note = Notice_Text.Text

        ' 新たな重要指標の取得
        If CInt(Format(Now, "mm")) = 0 And CInt(Format(Now, "ss")) = 0 Then

            ' Runs only when a tick lands in second 00 of minute 00, so at most once an hour.
            ' EconomicInd_Date(0) is called only if the calendar file exists and was last written
            ' on an earlier day; a missing file skips the call.
            validcalendar = apppath & "\有効経済指標発表カレンダー.txt"
            If System.IO.File.Exists(validcalendar) Then
                If System.IO.File.GetLastWriteTime(validcalendar).Date <> Today Then
                    EconomicInd_Date(0)
                End If
            End If
        End If

        ' 通知による指定時刻の発表
        If noticecount = 0 Then
            ' An empty indicator list counts as finished here; the later label logic uses
            ' noticecount to choose between the "none" and the "ended" wording.
            noticeended = True
            If administratorpasscheck Then
                ToolTip1.SetToolTip(Agent_Text, "重要な経済指標の発表は終了しました。")
                ClipToolTip1Alldata = "重要な経済指標の発表は終了しました。"
            End If
        Else
            ' Stops at the first entry that is not skipped and whose minute has not passed.
            ' Selection follows array order, so the result is the nearest upcoming entry only when
            ' the arrays are kept in time order.
            For i = 1 To noticecount
                ' Both sides are zero-padded, fixed-width "yyyy/MM/dd HH:mm" strings, so string
                ' comparison matches chronological order at minute precision, and an entry stays
                ' selectable through its whole announcement minute.
                If Format(noticedate(i), "yyyy/MM/dd HH:mm") >= Format(Now, "yyyy/MM/dd HH:mm") And noticeskip(i) = False Then
                    If Format(noticedate(i), "yyyy/MM/dd HH:mm") = Format(Now, "yyyy/MM/dd HH:mm") Then
                        If IsNumeric(noticetime(i)) Then
                            ' A timing code of 100 or more marks a premium entry: when its minute
                            ' arrives, its stored date is moved 30 minutes later in the shared
                            ' array and the indicator counters are reset. Example: code 130 at
                            ' 21:30 becomes 22:00, and the code below reduces to 30. The 30-minute
                            ' slot then fires at once because 29 whole minutes remain. The shifted
                            ' date no longer equals the current minute, so the shift happens once.
                            If CInt(noticetime(i)) >= 100 Then 'プレミアム検索あり
                                noticedate(i) = noticedate(i).AddMinutes(30) 'プレミアム検索あり
                                wavplay = False
                                wavplaycount = 0
                                wavplaycountx = 0
                            End If
                        End If
                    End If
                    ' dtx is read after any premium shift, so it holds the effective announcement
                    ' time; VoiceFileName and GetVoiceStr come from the same entry.
                    dtx = noticedate(i)
                    VoiceFileName = noticevoice(i)
                    GetVoiceStr = noticetime(i)
                    NowVoice = VoiceFileName
                    If i = noticecount Then
                        ' The last entry needs no look-ahead, which also keeps noticedate(i + 1)
                        ' from being read beyond noticecount.
                        noticestr = "次に発表される重要な経済指標は「 " & noticevoice(i) & "  国： " & fnccountry(noticecountry(i)) & "  重要度：" & noticeimportance(i) & " （ " & Format(dtx, "yyyy/MM/dd HH:mm:ss") & " ）」です。"
                        Exit For
                    Else
                        ' Entries whose full DateTime, seconds included, equals the next entry's
                        ' are merged into one multi-line description. Within such a group,
                        ' VoiceFileName and NowVoice end up as the last member's voice.
                        ' GetVoiceStr keeps the first member's timing code, so the slot flags come
                        ' from the first entry.
                        If noticedate(i) = noticedate(i + 1) Then
                            samenoticestr = "「 " & noticevoice(i) & "  国：" & fnccountry(noticecountry(i)) & "  重要度：" & noticeimportance(i) & " （ " & Format(dtx, "yyyy/MM/dd HH:mm:ss") & " ）」"
                            ' Walks forward while consecutive dates stay equal. It stops at the
                            ' first differing date or at noticecount - 1, which keeps j + 1 inside
                            ' the array.
                            For j = i To noticecount - 1
                                If noticedate(j) <> noticedate(j + 1) Then
                                    Exit For
                                Else
                                    VoiceFileName = noticevoice(j + 1)
                                    NowVoice = VoiceFileName
                                    samenoticestr = samenoticestr & vbCrLf & "「 " & noticevoice(j + 1) & "  国：" & fnccountry(noticecountry(j + 1)) & "  重要度：" & noticeimportance(j + 1) & " （ " & Format(dtx, "yyyy/MM/dd HH:mm:ss") & " ）」"
                                End If
                            Next j
                            noticestr = "次に発表される重要な経済指標は" & vbCrLf & samenoticestr & vbCrLf & "です。"
                            Exit For
                        Else
                            If noticedate(i) <> noticedate(i + 1) Then
                                noticestr = "次に発表される重要な経済指標は「 " & noticevoice(i) & "  国：" & fnccountry(noticecountry(i)) & "  重要度：" & noticeimportance(i) & " （ " & Format(dtx, "yyyy/MM/dd HH:mm:ss") & " ）」です。"
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next i

            ' Lists every upcoming, non-skipped indicator in array order, one per line, using the
            ' same minute-precision test as the selection loop. The result feeds only the
            ' administrator tooltip.
            noticestr2 = ""
            For i = 1 To noticecount
                If Format(noticedate(i), "yyyy/MM/dd HH:mm") >= Format(Now, "yyyy/MM/dd HH:mm") And noticeskip(i) = False Then
                    If noticestr2 = "" Then
                        noticestr2 = "「 " & noticevoice(i) & "  国：" & fnccountry(noticecountry(i)) & "  重要度：" & noticeimportance(i) & " （ " & Format(noticedate(i), "yyyy/MM/dd HH:mm:ss") & " ）」"
                    Else
                        noticestr2 = noticestr2 & vbCrLf & "「 " & noticevoice(i) & "  国：" & fnccountry(noticecountry(i)) & "  重要度：" & noticeimportance(i) & " （ " & Format(noticedate(i), "yyyy/MM/dd HH:mm:ss") & " ）」"
                    End If
                End If
            Next i
            ' dtx still holds the DateTime default when no entry qualified. This is how "all
            ' entries passed or skipped" is detected even though noticecount is non-zero.
            If dtx = Nothing Then
                noticeended = True
                If administratorpasscheck Then
                    ToolTip1.SetToolTip(Agent_Text, "重要な経済指標の発表は終了しました。")
                    ClipToolTip1Alldata = "重要な経済指標の発表は終了しました。"
                End If
            Else
                ' Tooltip and clipboard text are kept up to date only when administratorpasscheck
                ' is set.
                If administratorpasscheck Then
                    noticestr2 = "本日これから発表される重要な経済指標は " & vbCrLf & noticestr2 & vbCrLf & "です。"
                    ToolTip1.SetToolTip(Agent_Text, noticestr2)
                    ClipToolTip1Alldata = noticestr2
                End If
                ' One flag per announcement slot, matched by the DateDiff tests below: checktime4
                ' for 30 minutes ahead, checktime3 for 10, checktime2 for 5, checktime1 for 1, and
                ' checktimezero for the announcement minute itself.
                Dim checktimezero, checktime1, checktime2, checktime3, checktime4 As Boolean
                checktimezero = False
                checktime1 = False
                checktime2 = False
                checktime3 = False
                checktime4 = False
                ' A numeric code is decoded arithmetically after the premium 100 is dropped.
                ' Worked cases: 46 gives the 30, 10, 5 and 1-minute slots (46 >= 40, 46 mod 10 =
                ' 6, 46 mod 5 = 1). 35 gives 30 and 5, 11 gives 10 and 1, and 6 gives 5 and 1. 0
                ' gives only the announcement-minute slot, so checktime1 and checktimezero never
                ' hold together.
                If IsNumeric(GetVoiceStr) Then
                    If CInt(GetVoiceStr) >= 100 Then
                        ' The Integer result is stored back into the String variable by implicit
                        ' conversion; the later CInt calls parse the reduced value.
                        GetVoiceStr = CInt(GetVoiceStr) - 100
                    End If
                    If CInt(GetVoiceStr) >= 40 Then
                        checktime4 = True
                        checktime3 = True
                    End If
                    If CInt(GetVoiceStr) >= 30 Then
                        checktime4 = True
                    End If
                    If CInt(GetVoiceStr) < 30 And CInt(GetVoiceStr) >= 10 Then
                        checktime3 = True
                    End If
                    If CInt(GetVoiceStr) Mod 10 = 5 Or CInt(GetVoiceStr) Mod 10 = 6 Then
                        checktime2 = True
                    End If
                    If CInt(GetVoiceStr) Mod 5 = 1 Then
                        checktime1 = True
                    End If
                    If CInt(GetVoiceStr) = 0 Then
                        checktimezero = True
                    End If
                Else
                    ' Without a numeric code, the four checkboxes decide the 30, 10, 5 and
                    ' 1-minute slots, and the announcement-minute slot stays off.
                    checktime4 = CheckTime0.Checked
                    checktime3 = Me.CheckTime1.Checked
                    checktime2 = Me.CheckTime2.Checked
                    checktime1 = Me.CheckTime3.Checked
                    checktimezero = False
                End If

                ' DateDiff with "n" truncates toward zero, so 29 means between 29 and 30 minutes
                ' remain; for dtx 21:30:00 this is 21:00:00 to 21:00:59. The ElseIf chain plays at
                ' most one slot per tick. wavplay = True blocks further plays in the window until
                ' the reset branch clears it.
                If checktime4 And DateDiff("n", Now(), dtx) = 29 And wavplay = False Then
                    ' Acts only on ticks whose seconds are a multiple of ten, giving up to six
                    ' attempts in the one-minute window; wavplaycount counts those attempts.
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount = wavplaycount + 1
                        ' Called for its effect on FixChar and IndexVoice, which the branches
                        ' below read to build WAV file names.
                        Call FixCharIndexVoice(VoiceFileName)
                        ' Agent speech applies when the agent is enabled and loaded and no FixChar
                        ' WAV exists. It speaks on every tenth-second attempt, not only on
                        ' attempts 1 and 4, and is not counted in wavplaycountx.
                        If AgentOnly And Economicagentload And Dir(apppath & "\Voice\" & FixChar & ".wav") = "" Then
                            Agent_Speak(VoiceFileName & "の発表時刻　３０分前です。")
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & FixChar & ".wav") <> "" And Dir(apppath & "\Voice\" & IndexVoice & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の３０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\発表時刻の３０分前です。.wav")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の３０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\発表時刻の３０分前です。.wav")
                            End If
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "の発表時刻３０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "の発表時刻３０分前です。.wav", AudioPlayMode.Background)
                            End If
                        Else
                            ' The embedded resource fallback plays on every attempt and, like
                            ' agent speech, leaves wavplaycountx unchanged.
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻３０分前です, AudioPlayMode.Background)
                        End If
                        ' Completion needs at least Notice_Numbrer attempts and either no
                        ' file-based play or two of them. With Notice_Numbrer = 3, agent or
                        ' resource output stops after attempt 3. File-based output has
                        ' wavplaycountx = 1 at attempt 3 and stops after its second play at
                        ' attempt 4. Notice_Numbrer.Text must parse as an integer, or CInt throws.
                        If wavplaycount >= CInt(Notice_Numbrer.Text) And (wavplaycountx = 0 Or wavplaycountx >= 2) Then
                            wavplay = True
                        End If
                    End If
                ElseIf checktime3 And DateDiff("n", Now(), dtx) = 9 And wavplay = False Then
                    ' 10-minute slot, matched while 9 whole minutes remain, with the same attempt
                    ' counting, branch order and completion rule as the 30-minute slot.
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount = wavplaycount + 1
                        Call FixCharIndexVoice(VoiceFileName)
                        If AgentOnly And Economicagentload And Dir(apppath & "\Voice\" & FixChar & ".wav") = "" Then
                            Agent_Speak(VoiceFileName & "の発表時刻　１０分前です。")
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & FixChar & ".wav") <> "" And Dir(apppath & "\Voice\" & IndexVoice & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の１０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\発表時刻の１０分前です。.wav")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の１０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\発表時刻の１０分前です。.wav")
                            End If
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "の発表時刻１０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "の発表時刻１０分前です。.wav", AudioPlayMode.Background)
                            End If
                        Else
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻１０分前です, AudioPlayMode.Background)
                        End If
                        If wavplaycount >= CInt(Notice_Numbrer.Text) And (wavplaycountx = 0 Or wavplaycountx >= 2) Then
                            wavplay = True
                        End If
                    End If
                ElseIf checktime2 And DateDiff("n", Now(), dtx) = 4 And wavplay = False Then
                    ' 5-minute slot, matched while 4 whole minutes remain; it has the same
                    ' structure as the slots above.
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount = wavplaycount + 1
                        Call FixCharIndexVoice(VoiceFileName)
                        If AgentOnly And Economicagentload And Dir(apppath & "\Voice\" & FixChar & ".wav") = "" Then
                            Agent_Speak(VoiceFileName & "の発表時刻　５分前です。")
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & FixChar & ".wav") <> "" And Dir(apppath & "\Voice\" & IndexVoice & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の５分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\発表時刻の５分前です。.wav")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の５分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\発表時刻の５分前です。.wav")
                            End If
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "の発表時刻５分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "の発表時刻５分前です。.wav", AudioPlayMode.Background)
                            End If
                        Else
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻５分前です, AudioPlayMode.Background)
                        End If
                        If wavplaycount >= CInt(Notice_Numbrer.Text) And (wavplaycountx = 0 Or wavplaycountx >= 2) Then
                            wavplay = True
                        End If
                    End If
                ElseIf checktime1 And DateDiff("n", Now(), dtx) = 0 And wavplay = False Then
                    ' 1-minute slot, matched while less than one whole minute remains before dtx.
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount = wavplaycount + 1
                        Call FixCharIndexVoice(VoiceFileName)
                        If AgentOnly And Economicagentload And Dir(apppath & "\Voice\" & FixChar & ".wav") = "" Then
                            Agent_Speak(VoiceFileName & "の発表時刻　１分前です。")
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & FixChar & ".wav") <> "" And Dir(apppath & "\Voice\" & IndexVoice & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の１分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\発表時刻の１分前です。.wav")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の１分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\発表時刻の１分前です。.wav")
                            End If
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "の発表時刻１分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "の発表時刻１分前です。.wav", AudioPlayMode.Background)
                            End If
                        Else
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻１分前です, AudioPlayMode.Background)
                        End If
                        If wavplaycount >= CInt(Notice_Numbrer.Text) And (wavplaycountx = 0 Or wavplaycountx >= 2) Then
                            wavplay = True
                        End If
                    End If
                ElseIf checktimezero And DateDiff("n", Now().AddMinutes(-1), dtx) = 0 And wavplay = False Then
                    ' Announcement-minute slot: shifting Now back one minute makes 0 match while
                    ' Now lies in the minute starting at dtx. For dtx 21:30:00 and Now 21:30:20,
                    ' one minute earlier is 21:29:20, which is 40 seconds before dtx and truncates
                    ' to 0.
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount = wavplaycount + 1
                        Call FixCharIndexVoice(VoiceFileName)
                        If AgentOnly And Economicagentload And Dir(apppath & "\Voice\" & FixChar & ".wav") = "" Then
                            Agent_Speak(VoiceFileName & "の発表時刻　０分前です。")
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & FixChar & ".wav") <> "" And Dir(apppath & "\Voice\" & IndexVoice & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\発表時刻の０分前です。.wav")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\発表時刻の０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\発表時刻の０分前です。.wav")
                            End If
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "の発表時刻０分前です。.wav") <> "" Then
                            If wavplaycount = 1 Or wavplaycount = 4 Then
                                wavplaycountx = wavplaycountx + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "の発表時刻０分前です。.wav", AudioPlayMode.Background)
                            End If
                        Else
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻０分前です, AudioPlayMode.Background)
                        End If
                        If wavplaycount >= CInt(Notice_Numbrer.Text) And (wavplaycountx = 0 Or wavplaycountx >= 2) Then
                            wavplay = True
                        End If
                    End If
                Else
                    ' Reached when no slot played on this tick. Counters are cleared only when the
                    ' remaining minutes match none of the slot values or -1. A window that
                    ' completed early (wavplay = True) is therefore not replayed later in the same
                    ' minute, and each new window starts from zero.
                    If DateDiff("n", Now(), dtx) <> 29 And DateDiff("n", Now(), dtx) <> 9 And DateDiff("n", Now(), dtx) <> 4 And DateDiff("n", Now(), dtx) <> 0 And DateDiff("n", Now(), dtx) <> -1 Then
                        wavplay = False
                        wavplaycount = 0
                        wavplaycountx = 0
                    End If
                End If

                ' Counting from one minute earlier rounds the remaining time up: for dtx 21:30:00
                ' at 21:00:10 this gives 30 rather than 29. Within 60 minutes a countdown is
                ' shown; otherwise the full date is shown.
                If DateDiff("n", Now().AddMinutes(-1), dtx) <= 60 Then
                    ' The label is rewritten only when the text would change and the reminder
                    ' section did not claim the label; selectnotice2 here still holds the value
                    ' left by the previous tick.
                    If note <> "次の重要な経済指標の発表時刻まで " & DateDiff("n", Now().AddMinutes(-1), dtx) & " 分です。" And selectnotice2 = False Then
                        Notice_Text.Text = "次の重要な経済指標の発表時刻まで " & DateDiff("n", Now().AddMinutes(-1), dtx) & " 分です。"

                        ' The log row is written only when the label changes to zero minutes and
                        ' administratorpasscheck is set, so normally one row is appended per
                        ' announcement rather than one per tick.
                        If DateDiff("n", Now().AddMinutes(-1), dtx) = 0 And administratorpasscheck Then
                            ' Fixed-width "HH:mm" strings compare chronologically, so up to and
                            ' including 05:30 the row goes to the previous day's file. Example: at
                            ' 03:00 on the 5th, the file name carries the 4th's date.
                            If Format(Now(), "HH:mm") <= "05:30" Then
                                nfile = ktecpath & Format(Now.AddDays(-1), "yyyyMMdd") & "_リアルタイム分析音声出力結果.txt"
                            Else
                                nfile = ktecpath & Format(Now, "yyyyMMdd") & "_リアルタイム分析音声出力結果.txt"
                            End If
                            ' FreeFile supplies an unused file number. Append mode creates the
                            ' file if absent, and the file is closed straight after the single
                            ' line.
                            Nfn = FreeFile()
                            FileOpen(Nfn, nfile, OpenMode.Append, OpenAccess.Write)
                            ' Comma-separated row: time of day, two fixed fields, the literal
                            ' EconomicInd, the voice name and three zero fields.
                            nOutPutdata = Format(Now, "HH:mm:ss") & ",000,0,EconomicInd," & VoiceFileName & ",0,0,0"
                            PrintLine(Nfn, nOutPutdata)
                            FileClose(Nfn)
                        End If
                    End If
                Else
                    ' More than an hour ahead, the full date and time is shown instead, under the
                    ' same change-and-ownership test.
                    If note <> "次の重要な経済指標の発表日時は " & Format(dtx, "yyyy/MM/dd HH:mm:ss") & " です。" And selectnotice2 = False Then
                        Notice_Text.Text = "次の重要な経済指標の発表日時は " & Format(dtx, "yyyy/MM/dd HH:mm:ss") & " です。"
                    End If
                End If
            End If
        End If
        ' Cleared after the indicator section has read it, so the reminder section decides afresh
        ' whether it owns the label. Whatever value it leaves is what the indicator section sees
        ' on the next tick.
        selectnotice2 = False
        ' Without reminders, label and tooltip reflect only the indicator list: "none" when it was
        ' empty, "ended" when every entry has passed, and otherwise the next indicator's
        ' description in the tooltip.
        If noticecount2 = 0 Then
            If noticeended = True Then
                If noticecount = 0 Then
                    If note <> "重要な経済指標の発表はありません。" Then
                        Notice_Text.Text = "重要な経済指標の発表はありません。"
                        ToolTip1.SetToolTip(Notice_Text, "重要な経済指標の発表はありません。")
                    End If
                Else
                    If note <> "重要な経済指標の発表は終了しました。" Then
                        Notice_Text.Text = "重要な経済指標の発表は終了しました。"
                        ToolTip1.SetToolTip(Notice_Text, "重要な経済指標の発表は終了しました。")
                    End If
                End If
            Else
                ToolTip1.SetToolTip(Notice_Text, noticestr)
            End If
        Else
            ' Reminders use the same minute-precision, skip-aware scan and the same premium
            ' 30-minute shift, but their own wavplay2 counters.
            For i = 1 To noticecount2
                If Format(noticedate2(i), "yyyy/MM/dd HH:mm") >= Format(Now, "yyyy/MM/dd HH:mm") And noticeskip2(i) = False Then
                    If Format(noticedate2(i), "yyyy/MM/dd HH:mm") = Format(Now, "yyyy/MM/dd HH:mm") Then
                        If IsNumeric(noticetime2(i)) Then
                            If CInt(noticetime2(i)) >= 100 Then 'プレミアム検索あり
                                noticedate2(i) = noticedate2(i).AddMinutes(30) 'プレミアム検索あり
                                wavplay2 = False
                                wavplaycount2 = 0
                                wavplaycountx2 = 0
                            End If
                        End If
                    End If
                    ' dty, VoiceFileName and GetVoiceStr take the first qualifying reminder's
                    ' values even when the indicator keeps priority, so that reminder's
                    ' announcements below still run. Only NowVoice, BodyOnly, the tooltip and the
                    ' label depend on the reminder winning.
                    dty = noticedate2(i)
                    VoiceFileName = noticevoice2(i)
                    GetVoiceStr = noticetime2(i)
                    ' The reminder wins when there is no indicator list, no upcoming indicator, or
                    ' the indicator is strictly later. On an exact tie the indicator keeps
                    ' priority.
                    If noticecount = 0 Or dtx = Nothing Or dtx > dty Then
                        NowVoice = VoiceFileName
                        NowVoice2Switch = True
                        ' A country value of BODY marks a reminder whose voice text is played or
                        ' spoken on its own, without the "minutes before" phrase. BodyOnly is
                        ' assigned only here, so it otherwise keeps its earlier value.
                        If noticecountry2(i) = "BODY" Then
                            BodyOnly = True
                        Else
                            BodyOnly = False
                        End If
                        ' The tooltip shows the reminder's voice name and its effective date after
                        ' any premium shift.
                        ToolTip1.SetToolTip(Notice_Text, "次に通知される内容は「 " & VoiceFileName & " （ " & Format(dty, "yyyy/MM/dd HH:mm:ss") & " ） 」です。")
                        reminderselected = True
                        Exit For
                    Else
                        ' An earlier or equal indicator takes priority, so the loop ends at the
                        ' first upcoming reminder without selecting it.
                        Exit For
                    End If
                End If
            Next i
            ' reminderselected False means no reminder took the tooltip, so the indicator
            ' messages are shown as in the empty-list case.
            If reminderselected = False Then
                If noticeended = True Then
                    If noticecount = 0 Then
                        If note <> "重要な経済指標の発表はありません。" Then
                            Notice_Text.Text = "重要な経済指標の発表はありません。"
                            ToolTip1.SetToolTip(Notice_Text, "重要な経済指標の発表はありません。")
                        End If
                    Else
                        If note <> "重要な経済指標の発表は終了しました。" Then
                            Notice_Text.Text = "重要な経済指標の発表は終了しました。"
                            ToolTip1.SetToolTip(Notice_Text, "重要な経済指標の発表は終了しました。")
                        End If
                    End If
                Else
                    ToolTip1.SetToolTip(Notice_Text, noticestr)
                End If
            End If
            ' Runs whenever some reminder is upcoming, whether or not it won the tooltip and
            ' label.
            If dty <> Nothing Then
                Dim checktimezero, checktime1, checktime2, checktime3, checktime4 As Boolean
                checktimezero = False
                checktime1 = False
                checktime2 = False
                checktime3 = False
                checktime4 = False
                ' Same timing-code decoding as for indicators, including dropping the premium 100.
                If IsNumeric(GetVoiceStr) Then
                    If CInt(GetVoiceStr) >= 100 Then
                        GetVoiceStr = CInt(GetVoiceStr) - 100
                    End If
                    If CInt(GetVoiceStr) >= 40 Then
                        checktime4 = True
                        checktime3 = True
                    End If
                    If CInt(GetVoiceStr) >= 30 Then
                        checktime4 = True
                    End If
                    If CInt(GetVoiceStr) < 30 And CInt(GetVoiceStr) >= 10 Then
                        checktime3 = True
                    End If
                    If CInt(GetVoiceStr) Mod 10 = 5 Or CInt(GetVoiceStr) Mod 10 = 6 Then
                        checktime2 = True
                    End If
                    If CInt(GetVoiceStr) Mod 5 = 1 Then
                        checktime1 = True
                    End If
                    If CInt(GetVoiceStr) = 0 Then
                        checktimezero = True
                    End If
                Else
                    checktime4 = CheckTime0.Checked
                    checktime3 = Me.CheckTime1.Checked
                    checktime2 = Me.CheckTime2.Checked
                    checktime1 = Me.CheckTime3.Checked
                    checktimezero = False
                End If
                ' Reminder slots use the same windows, attempt counting and completion rule as the
                ' indicator slots, but a different branch order: threaded file playback, agent
                ' speech, a per-reminder file, and finally agent speech even when AgentOnly is
                ' off.
                If checktime4 And DateDiff("n", Now(), dty) = 29 And wavplay2 = False Then
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount2 = wavplaycount2 + 1
                        ' A BODY reminder with its own WAV plays just that file, passing an empty
                        ' suffix part.
                        If ThreadSwitch And BodyOnly And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", "")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\時刻の３０分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\時刻の３０分前です。.wav")
                            End If
                        ElseIf AgentOnly And Not BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName & "時刻の３０分前です。")
                        ElseIf AgentOnly And BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName)
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "時刻の３０分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "時刻の３０分前です。.wav", AudioPlayMode.Background)
                            End If
                        ElseIf BodyOnly Then
                            ' Last resort: the agent speaks regardless of AgentOnly or
                            ' Economicagentload, with or without the suffix depending on BodyOnly.
                            Agent_Speak(VoiceFileName)
                        Else
                            Agent_Speak(VoiceFileName & "時刻の３０分前です。")
                        End If
                        ' Same completion rule as for indicators, applied to the reminder
                        ' counters.
                        If wavplaycount2 >= CInt(Notice_Numbrer.Text) And (wavplaycountx2 = 0 Or wavplaycountx2 >= 2) Then
                            wavplay2 = True
                        End If
                    End If
                ElseIf checktime3 And DateDiff("n", Now(), dty) = 9 And wavplay2 = False Then
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount2 = wavplaycount2 + 1
                        If ThreadSwitch And BodyOnly And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", "")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\時刻の１０分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\時刻の１０分前です。.wav")
                            End If
                        ElseIf AgentOnly And Not BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName & "時刻の１０分前です。")
                        ElseIf AgentOnly And BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName)
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "時刻の１０分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "時刻の１０分前です。.wav", AudioPlayMode.Background)
                            End If
                        ElseIf BodyOnly Then
                            Agent_Speak(VoiceFileName)
                        Else
                            Agent_Speak(VoiceFileName & "時刻の１０分前です。")
                        End If
                        If wavplaycount2 >= CInt(Notice_Numbrer.Text) And (wavplaycountx2 = 0 Or wavplaycountx2 >= 2) Then
                            wavplay2 = True
                        End If
                    End If
                ElseIf checktime2 And DateDiff("n", Now(), dty) = 4 And wavplay2 = False Then
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount2 = wavplaycount2 + 1
                        If ThreadSwitch And BodyOnly And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", "")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\時刻の５分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\時刻の５分前です。.wav")
                            End If
                        ElseIf AgentOnly And Not BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName & "時刻の５分前です。")
                        ElseIf AgentOnly And BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName)
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "時刻の５分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "時刻の５分前です。.wav", AudioPlayMode.Background)
                            End If
                        ElseIf BodyOnly Then
                            Agent_Speak(VoiceFileName)
                        Else
                            Agent_Speak(VoiceFileName & "時刻の５分前です。")
                        End If
                        If wavplaycount2 >= CInt(Notice_Numbrer.Text) And (wavplaycountx2 = 0 Or wavplaycountx2 >= 2) Then
                            wavplay2 = True
                        End If
                    End If
                ElseIf checktime1 And DateDiff("n", Now(), dty) = 0 And wavplay2 = False Then
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount2 = wavplaycount2 + 1
                        If ThreadSwitch And BodyOnly And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", "")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\時刻の１分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\時刻の１分前です。.wav")
                            End If
                        ElseIf AgentOnly And Not BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName & "時刻の１分前です。")
                        ElseIf AgentOnly And BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName)
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "時刻の１分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "時刻の１分前です。.wav", AudioPlayMode.Background)
                            End If
                        ElseIf BodyOnly Then
                            Agent_Speak(VoiceFileName)
                        Else
                            Agent_Speak(VoiceFileName & "時刻の１分前です。")
                        End If
                        If wavplaycount2 >= CInt(Notice_Numbrer.Text) And (wavplaycountx2 = 0 Or wavplaycountx2 >= 2) Then
                            wavplay2 = True
                        End If
                    End If
                ElseIf checktimezero And DateDiff("n", Now().AddMinutes(-1), dty) = 0 And wavplay2 = False Then
                    If CInt(Format(Now, "ss")) Mod 10 = 0 Then
                        wavplaycount2 = wavplaycount2 + 1
                        If ThreadSwitch And BodyOnly And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" Then
                            ' In the announcement minute, a BODY reminder whose WAV exceeds
                            ' 1,000,000 bytes is played directly on the first attempt, and the
                            ' command button is relabelled in red. That play does not increment
                            ' wavplaycountx2. Smaller files use the threaded helper on attempts 1
                            ' and 4.
                            VoiceFile = New System.IO.FileInfo(apppath & "\Voice\" & VoiceFileName & ".wav")
                            Filesiz = VoiceFile.Length
                            If wavplaycount2 = 1 And Filesiz > 1000000 Then
                                Agent_Command.Text = "停止"
                                Agent_Command.ForeColor = Color.Red
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & ".wav", AudioPlayMode.Background)
                            ElseIf wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", "")
                            End If
                        ElseIf ThreadSwitch And Dir(apppath & "\Voice\" & VoiceFileName & ".wav") <> "" And Dir(apppath & "\Voice\時刻の０分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                Call PreThredVoice("", apppath & "\Voice\" & VoiceFileName & ".wav", apppath & "\Voice\時刻の０分前です。.wav")
                            End If
                        ElseIf AgentOnly And Not BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName & "時刻の０分前です。")
                        ElseIf AgentOnly And BodyOnly And Economicagentload Then
                            Agent_Speak(VoiceFileName)
                        ElseIf Dir(apppath & "\Voice\" & VoiceFileName & "時刻の０分前です。.wav") <> "" Then
                            If wavplaycount2 = 1 Or wavplaycount2 = 4 Then
                                wavplaycountx2 = wavplaycountx2 + 1
                                My.Computer.Audio.Play(apppath & "\Voice\" & VoiceFileName & "時刻の０分前です。.wav", AudioPlayMode.Background)
                            End If
                        ElseIf BodyOnly Then
                            Agent_Speak(VoiceFileName)
                        Else
                            Agent_Speak(VoiceFileName & "時刻の０分前です。")
                        End If
                        If wavplaycount2 >= CInt(Notice_Numbrer.Text) And (wavplaycountx2 = 0 Or wavplaycountx2 >= 2) Then
                            wavplay2 = True
                        End If
                    End If
                Else
                    ' The reminder counters reset under the same window rule as the indicator
                    ' counters.
                    If DateDiff("n", Now(), dty) <> 29 And DateDiff("n", Now(), dty) <> 9 And DateDiff("n", Now(), dty) <> 4 And DateDiff("n", Now(), dty) <> 0 And DateDiff("n", Now(), dty) <> -1 Then
                        wavplay2 = False
                        wavplaycount2 = 0
                        wavplaycountx2 = 0
                    End If
                End If
                ' Only a winning reminder writes the label. Setting selectnotice2 keeps the
                ' indicator section from overwriting the label on the next tick.
                If noticecount = 0 Or dtx = Nothing Or dtx > dty Then
                    selectnotice2 = True
                    ' Same rounded-up countdown within an hour; beyond that, the full date and
                    ' time.
                    If DateDiff("n", Now().AddMinutes(-1), dty) <= 60 Then
                        If note <> "次に通知する時刻まで " & DateDiff("n", Now().AddMinutes(-1), dty) & " 分です。" Then
                            Notice_Text.Text = "次に通知する時刻まで " & DateDiff("n", Now().AddMinutes(-1), dty) & " 分です。"
                        End If
                    Else
                        If note <> "次に通知する日時は " & Format(dty, "yyyy/MM/dd HH:mm:ss") & " です。" Then
                            Notice_Text.Text = "次に通知する日時は " & Format(dty, "yyyy/MM/dd HH:mm:ss") & " です。"
                        End If
                    End If
                End If
            End If
        End If

        'キッチンタイマーアラーム
        If KitchenTimer <> Nothing Then
            ' Shifting Now back a minute makes this test reach <= 0 at the first tick after
            ' KitchenTimer. Example: a target of 21:05:00 gives 1 at 21:04:30 (1.5 truncated) and
            ' 0 at 21:05:00.5.
            If DateDiff("n", Now().AddMinutes(-1), KitchenTimer) <= 0 Then
                ' Clearing the target first makes the alarm fire once; the outer Nothing test then
                ' skips this section until a new target is set.
                KitchenTimer = Nothing
                ' TimerNumber values 1 to 4 pick embedded alarms, and any other value plays
                ' SelectMusic. BackgroundLoop keeps the sound repeating until another Audio.Play
                ' or Audio.Stop replaces it.
                If TimerNumber = 1 Then
                    My.Computer.Audio.Play(My.Resources.キッチンタイマーアラーム, AudioPlayMode.BackgroundLoop)
                ElseIf TimerNumber = 2 Then
                    My.Computer.Audio.Play(My.Resources.キッチンタイマーアラーム２, AudioPlayMode.BackgroundLoop)
                ElseIf TimerNumber = 3 Then
                    My.Computer.Audio.Play(My.Resources.キッチンタイマーアラーム３, AudioPlayMode.BackgroundLoop)
                ElseIf TimerNumber = 4 Then
                    My.Computer.Audio.Play(My.Resources.キッチンタイマーアラーム４, AudioPlayMode.BackgroundLoop)
                Else
                    My.Computer.Audio.Play(SelectMusic, AudioPlayMode.BackgroundLoop)
                End If
                ' The command button is relabelled in red while the alarm loops, as in the
                ' large-file reminder case.
                Agent_Command.Text = "停止"
                Agent_Command.ForeColor = Color.Red
            Else
                ' Remaining minutes, rounded up as above, are right-aligned to width four, so 3
                ' minutes shows as three spaces then 3.
                Agent_Command.Text = String.Format("{0, 4}", DateDiff("n", Now().AddMinutes(-1), KitchenTimer)) & " 分"
            End If
        End If
    End Sub

End Class
