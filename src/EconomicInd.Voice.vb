' A Windows Forms class whose code announces upcoming economic-indicator releases by voice, as a
' test playback triggered by right-clicking one of three check controls while holding Shift and
' Ctrl. Each handler first splits the indicator text in NowVoice into a month or quarter prefix
' and the remaining name, using FixCharIndexVoice, which fills the shared FixChar and IndexVoice
' values. It then picks the most specific set of WAV files found under apppath\Voice. Multi-part
' announcements go through PreThredVoice to a thread-pool worker that plays the clips back to
' back. Single files, agent speech and embedded resources are used as fallbacks.
Partial Public Class EconomicInd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Packs up to three WAV paths into one VoiceObj, because a WaitCallback carries only a single
    ''' state object, and hands it to ThredVoiceTask. An empty first or third path means that clip
    ''' is skipped; the second path is always played.
    ''' </summary>
    Public Sub PreThredVoice(ByVal voice1 As String, ByVal voice2 As String, ByVal voice3 As String)
        Dim VoOb As New VoiceObj
        VoOb.Voice1 = voice1
        VoOb.Voice2 = voice2
        VoOb.Voice3 = voice3
        ' The clips play on a pool thread so that waiting for each one to finish does not block
        ' the form's UI thread.
        System.Threading.ThreadPool.QueueUserWorkItem(New Threading.WaitCallback(AddressOf ThredVoiceTask), VoOb)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and plays each clip with WaitToComplete, so the next one starts
    ''' only after the previous one ends. For example, a prefix, an indicator name and a suffix are
    ''' heard as one continuous sentence.
    ''' </summary>
    Public Sub ThredVoiceTask(ByVal VoiceObj As Object)
        Dim VoOb As VoiceObj = CType(VoiceObj, VoiceObj)
        If Not VoOb.Voice1 = "" Then
            My.Computer.Audio.Play(VoOb.Voice1, AudioPlayMode.WaitToComplete)
        End If
        ' The middle clip has no emptiness check; every caller in this class passes a path here.
        My.Computer.Audio.Play(VoOb.Voice2, AudioPlayMode.WaitToComplete)
        If Not VoOb.Voice3 = "" Then
            My.Computer.Audio.Play(VoOb.Voice3, AudioPlayMode.WaitToComplete)
        End If
    End Sub

    ''' <summary>
    ''' Splits a leading month or quarter label off VoiceText, storing the label in FixChar and the
    ''' rest in IndexVoice. For example, "3月雇用統計" gives FixChar "3月" and IndexVoice "雇用統計".
    ''' Likewise, "10-12月期GDP" gives "10-12月期" and "GDP". Text that starts with none of the listed
    ''' labels leaves both values empty.
    ''' </summary>
    Public Sub FixCharIndexVoice(ByVal VoiceText As String)
        ' Both results are cleared first, so values from an earlier call never survive when no
        ' label matches.
        FixChar = ""
        IndexVoice = ""
        ' Single-digit months are tested on the first two characters. A text starting with "10月"
        ' or "1-3月期" cannot match "1月" here, because its second character is "0" or "-", not "月".
        If Mid(VoiceText, 1, 2) = "1月" Then
            FixChar = Mid(VoiceText, 1, 2)
            ' The length Len - 2 takes everything after the label. A text that is only the label,
            ' such as "3月", yields an empty IndexVoice.
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 2) = "2月" Then
            FixChar = Mid(VoiceText, 1, 2)
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 2) = "3月" Then
            FixChar = Mid(VoiceText, 1, 2)
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 2) = "4月" Then
            FixChar = Mid(VoiceText, 1, 2)
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 2) = "5月" Then
            FixChar = Mid(VoiceText, 1, 2)
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 2) = "6月" Then
            FixChar = Mid(VoiceText, 1, 2)
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 2) = "7月" Then
            FixChar = Mid(VoiceText, 1, 2)
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 2) = "8月" Then
            FixChar = Mid(VoiceText, 1, 2)
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 2) = "9月" Then
            FixChar = Mid(VoiceText, 1, 2)
            IndexVoice = Mid(VoiceText, 3, Len(VoiceText) - 2)
        ElseIf Mid(VoiceText, 1, 3) = "10月" Then
            FixChar = Mid(VoiceText, 1, 3)
            IndexVoice = Mid(VoiceText, 4, Len(VoiceText) - 3)
        ElseIf Mid(VoiceText, 1, 3) = "11月" Then
            FixChar = Mid(VoiceText, 1, 3)
            IndexVoice = Mid(VoiceText, 4, Len(VoiceText) - 3)
        ElseIf Mid(VoiceText, 1, 3) = "12月" Then
            FixChar = Mid(VoiceText, 1, 3)
            IndexVoice = Mid(VoiceText, 4, Len(VoiceText) - 3)
        ElseIf Mid(VoiceText, 1, 5) = "1-3月期" Then
            FixChar = Mid(VoiceText, 1, 5)
            IndexVoice = Mid(VoiceText, 6, Len(VoiceText) - 5)
        ElseIf Mid(VoiceText, 1, 5) = "4-6月期" Then
            FixChar = Mid(VoiceText, 1, 5)
            IndexVoice = Mid(VoiceText, 6, Len(VoiceText) - 5)
        ElseIf Mid(VoiceText, 1, 5) = "7-9月期" Then
            FixChar = Mid(VoiceText, 1, 5)
            IndexVoice = Mid(VoiceText, 6, Len(VoiceText) - 5)
        ElseIf Mid(VoiceText, 1, 7) = "10-12月期" Then
            FixChar = Mid(VoiceText, 1, 7)
            IndexVoice = Mid(VoiceText, 8, Len(VoiceText) - 7)
        End If
    End Sub

    ''' <summary>
    ''' Right-click with exactly Shift and Ctrl plays the 30-minute warning for the current
    ''' indicator. Every branch inside that test ends with Exit Sub. Any other mouse press falls
    ''' through to stop the audio.
    ''' </summary>
    Private Sub CheckTime0_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckTime0.MouseDown
        If e.Button = MouseButtons.Right Then
            ' ModifierKeys must equal Shift plus Ctrl exactly; holding Alt as well fails the
            ' comparison.
            If ModifierKeys = (Keys.Shift Or Keys.Control) Then
                If NowVoice <> "" Then
                    ' Refreshes FixChar and IndexVoice from NowVoice before the file checks below
                    ' use them.
                    Call FixCharIndexVoice(NowVoice)
                    ' Dir returns an empty string when the file is missing. This branch therefore
                    ' needs the prefix clip, the indicator clip and the generic release-time
                    ' suffix clip all present before queuing the three-part threaded playback.
                    If ThreadSwitch = True And NowVoice2Switch = False And
                        Dir(apppath & "\Voice\" & FixChar & ".wav", FileAttribute.Normal) <> "" And
                        Dir(apppath & "\Voice\" & IndexVoice & ".wav", FileAttribute.Normal) <> "" And
                            Dir(apppath & "\Voice\発表時刻の３０分前です。.wav", FileAttribute.Normal) <> "" Then
                        Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\発表時刻の３０分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = False And
                        Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" And
                        Dir(apppath & "\Voice\発表時刻の３０分前です。.wav", FileAttribute.Normal) <> "" Then
                        ' When the text cannot be split into existing clips, the whole NowVoice
                        ' clip is used instead, followed by the same suffix.
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", apppath & "\Voice\発表時刻の３０分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = True And BodyOnly = False And
                        Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" And
                        Dir(apppath & "\Voice\時刻の３０分前です。.wav", FileAttribute.Normal) <> "" Then
                        ' With NowVoice2Switch set, a different suffix clip is used, and the
                        ' prefix split is not attempted.
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", apppath & "\Voice\時刻の３０分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = True And BodyOnly = True And
                        Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" Then
                        ' BodyOnly plays just the indicator clip. The empty third path makes
                        ' ThredVoiceTask skip the suffix.
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", "")
                        Exit Sub
                    ElseIf Not Dir(apppath & "\Voice\" & NowVoice & "の発表時刻３０分前です。.wav", FileAttribute.Normal) = "" Then
                        ' Falls back to one pre-recorded file holding the whole sentence for this
                        ' indicator. It is played in the background on the UI thread, with no
                        ' worker needed.
                        My.Computer.Audio.Play(apppath & "\Voice\" & NowVoice & "の発表時刻３０分前です。.wav", AudioPlayMode.Background)
                        Exit Sub
                    ElseIf Not Dir(apppath & "\Voice\" & NowVoice & "時刻の３０分前です。.wav", FileAttribute.Normal) = "" Then
                        ' This is a second pre-recorded naming pattern, tried only when the first
                        ' is missing.
                        My.Computer.Audio.Play(apppath & "\Voice\" & NowVoice & "時刻の３０分前です。.wav", AudioPlayMode.Background)
                        Exit Sub
                    ElseIf NowVoice2Switch = True Then
                        ' With no suitable recording, an agent speaks the text, but only when
                        ' Economicagentload is set. BodyOnly decides whether the suffix is spoken.
                        If BodyOnly = True And Economicagentload = True Then
                            Call Agent_Speak(NowVoice)
                            Exit Sub
                        ElseIf BodyOnly = False And Economicagentload = True Then
                            Call Agent_Speak(NowVoice & "時刻の３０分前です。")
                            Exit Sub
                        Else
                            ' Without a loaded agent, the generic embedded 30-minute warning is
                            ' played instead.
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻３０分前です, AudioPlayMode.Background)
                            Exit Sub
                        End If
                    Else
                        ' This is reached when NowVoice2Switch is off and none of the file
                        ' combinations exist.
                        My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻３０分前です, AudioPlayMode.Background)
                        Exit Sub
                    End If
                Else
                    ' An empty NowVoice still gives audible feedback through the generic embedded
                    ' warning.
                    My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻３０分前です, AudioPlayMode.Background)
                    Exit Sub
                End If
            End If
        End If
        ' Reached only by a press that is not a Shift+Ctrl right-click. Any sound started with
        ' Play is stopped.
        My.Computer.Audio.Stop()

    End Sub


    ''' <summary>
    ''' Same selection order as CheckTime0_MouseDown. The clip names and the embedded resource use
    ''' the 10-minute wording instead of 30.
    ''' </summary>
    Private Sub CheckTime1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckTime1.MouseDown
        If e.Button = MouseButtons.Right Then
            If ModifierKeys = (Keys.Shift Or Keys.Control) Then
                If NowVoice <> "" Then
                    Call FixCharIndexVoice(NowVoice)
                    If ThreadSwitch = True And NowVoice2Switch = False And
                        Dir(apppath & "\Voice\" & FixChar & ".wav", FileAttribute.Normal) <> "" And
                        Dir(apppath & "\Voice\" & IndexVoice & ".wav", FileAttribute.Normal) <> "" And
                            Dir(apppath & "\Voice\発表時刻の１０分前です。.wav", FileAttribute.Normal) <> "" Then
                        ' Three-part threaded playback uses the 10-minute release-time suffix.
                        Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\発表時刻の１０分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = False And
                        Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" And
                        Dir(apppath & "\Voice\発表時刻の１０分前です。.wav", FileAttribute.Normal) <> "" Then
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", apppath & "\Voice\発表時刻の１０分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = True And BodyOnly = False And
                    Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" And
                        Dir(apppath & "\Voice\時刻の１０分前です。.wav", FileAttribute.Normal) <> "" Then
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", apppath & "\Voice\時刻の１０分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = True And BodyOnly = True And
                        Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" Then
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", "")
                        Exit Sub
                    ElseIf Not Dir(apppath & "\Voice\" & NowVoice & "の発表時刻１０分前です。.wav", FileAttribute.Normal) = "" Then
                        My.Computer.Audio.Play(apppath & "\Voice\" & NowVoice & "の発表時刻１０分前です。.wav", AudioPlayMode.Background)
                        Exit Sub
                    ElseIf Not Dir(apppath & "\Voice\" & NowVoice & "時刻の１０分前です。.wav", FileAttribute.Normal) = "" Then
                        My.Computer.Audio.Play(apppath & "\Voice\" & NowVoice & "時刻の１０分前です。.wav", AudioPlayMode.Background)
                        Exit Sub
                    ElseIf NowVoice2Switch = True Then
                        If BodyOnly = True And Economicagentload = True Then
                            Call Agent_Speak(NowVoice)
                            Exit Sub
                        ElseIf BodyOnly = False And Economicagentload = True Then
                            Call Agent_Speak(NowVoice & "時刻の１０分前です。")
                            Exit Sub
                        Else
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻１０分前です, AudioPlayMode.Background)
                            Exit Sub
                        End If
                    Else
                        My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻１０分前です, AudioPlayMode.Background)
                        Exit Sub
                    End If
                Else
                    My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻１０分前です, AudioPlayMode.Background)
                    Exit Sub
                End If
            End If
        End If
        My.Computer.Audio.Stop()

    End Sub

    ''' <summary>
    ''' Same selection order as CheckTime0_MouseDown, with the 5-minute clips and resource.
    ''' </summary>
    Private Sub CheckTime2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckTime2.MouseDown
        If e.Button = MouseButtons.Right Then
            If ModifierKeys = (Keys.Shift Or Keys.Control) Then
                If NowVoice <> "" Then
                    Call FixCharIndexVoice(NowVoice)
                    If ThreadSwitch = True And NowVoice2Switch = False And
                        Dir(apppath & "\Voice\" & FixChar & ".wav", FileAttribute.Normal) <> "" And
                        Dir(apppath & "\Voice\" & IndexVoice & ".wav", FileAttribute.Normal) <> "" And
                            Dir(apppath & "\Voice\発表時刻の５分前です。.wav", FileAttribute.Normal) <> "" Then
                        ' Three-part threaded playback uses the 5-minute release-time suffix.
                        Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\発表時刻の５分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = False And
                        Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" And
                            Dir(apppath & "\Voice\発表時刻の５分前です。.wav", FileAttribute.Normal) <> "" Then
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", apppath & "\Voice\発表時刻の５分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = True And BodyOnly = False And
                        Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" And
                            Dir(apppath & "\Voice\時刻の５分前です。.wav", FileAttribute.Normal) <> "" Then
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", apppath & "\Voice\時刻の５分前です。.wav")
                        Exit Sub
                    ElseIf ThreadSwitch = True And NowVoice2Switch = True And BodyOnly = True And
                        Dir(apppath & "\Voice\" & NowVoice & ".wav", FileAttribute.Normal) <> "" Then
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", "")
                        Exit Sub
                    ElseIf Not Dir(apppath & "\Voice\" & NowVoice & "の発表時刻５分前です。.wav", FileAttribute.Normal) = "" Then
                        My.Computer.Audio.Play(apppath & "\Voice\" & NowVoice & "の発表時刻５分前です。.wav", AudioPlayMode.Background)
                        Exit Sub
                    ElseIf Not Dir(apppath & "\Voice\" & NowVoice & "時刻の５分前です。.wav", FileAttribute.Normal) = "" Then
                        My.Computer.Audio.Play(apppath & "\Voice\" & NowVoice & "時刻の５分前です。.wav", AudioPlayMode.Background)
                        Exit Sub
                    ElseIf NowVoice2Switch = True Then
                        If BodyOnly = True And Economicagentload = True Then
                            Call Agent_Speak(NowVoice)
                            Exit Sub
                        ElseIf BodyOnly = False And Economicagentload = True Then
                            Call Agent_Speak(NowVoice & "時刻の５分前です。")
                            Exit Sub
                        Else
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻５分前です, AudioPlayMode.Background)
                            Exit Sub
                        End If
                    Else
                        My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻５分前です, AudioPlayMode.Background)
                        Exit Sub
                    End If
                Else
                    My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻５分前です, AudioPlayMode.Background)
                    Exit Sub
                End If
            End If
        End If
        ' As in the other handlers, any press other than a Shift+Ctrl right-click stops the
        ' current sound.
        My.Computer.Audio.Stop()

    End Sub

End Class
