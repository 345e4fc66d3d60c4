Partial Public Class EconomicInd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only on right-clicks, and each branch compares ModifierKeys for equality, so
    ''' Shift+Ctrl, Shift alone and Ctrl alone are told apart, and an extra modifier such as Alt
    ''' matches none of them.
    ''' </summary>
    Private Sub Agent_Label_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Agent_Label.MouseDown
        Dim InputTestMsg As String = ""

        '       押されたボタンの確認
        If e.Button = MouseButtons.Right Then
            '       [shift][Ctrl]＋クリック
            If ModifierKeys = Keys.Shift + Keys.Control Then
                ' Shift+Ctrl replays the announcement held in NowVoice; when NowVoice is empty, a
                ' fixed test sentence is spoken instead.
                If NowVoice <> "" Then
                    Agent_Speak(NowVoice)
                Else
                    Agent_Speak("Agentキャラクタによる音声通知のテストです。")
                End If
                '       [shift]＋クリック
            ElseIf ModifierKeys = Keys.Shift Then
                ' InputBox returns an empty string when cancelled, so the check below makes a
                ' cancel speak nothing.
                InputTestMsg = InputBox("Agentキャラクタでの音声通知テスト文章を入力してください。", "重要経済指標発表通知")
                If InputTestMsg <> "" Then
                    Agent_Speak(InputTestMsg)
                End If

                ' The list is kept for the administrator only (Timer1_Tick); without it there is
                ' nothing to copy, and Clipboard.SetText refuses an empty text.
            ElseIf ModifierKeys = Keys.Control And ClipToolTip1Alldata <> "" Then   '       [ctrl]＋クリック
                If MsgBox("これから発表される重要な経済指標をクリップボードにコピーしますか？", vbYesNo + vbInformation, "重要経済指標発表通知") = MsgBoxResult.Yes Then
                    Clipboard.SetText(ClipToolTip1Alldata)
                End If
            End If
        End If
    End Sub

    Private Sub EconomicInd_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Agent_Text is bound to the agentcharctor setting with OnPropertyChanged, so assigning
        ' AgentFullPath here pushes the path into that setting as the form closes.
        Agent_Text.Text = AgentFullPath
    End Sub

    Private Sub Agent_Label_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Agent_Label.DoubleClick
        ' AgentOnly is only a field, while the label colour is bound to the agentlabelforcolor
        ' setting, so the red that marks the mode goes into that setting through the binding.
        If MsgBox("経済指標の発表もＡｇｅｎｔキャラクタで全て通知しますか？", vbYesNo + vbInformation, "EconomicInd") = MsgBoxResult.Yes Then
            AgentOnly = True
            Agent_Label.ForeColor = Color.Red
        Else
            AgentOnly = False
            Agent_Label.ForeColor = SystemColors.ControlText
        End If
    End Sub

    Private Sub Notice_Text_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Notice_Text.DoubleClick
        Dim NowNoticeDate As Date
        ' Runs only when at least one of the two notice lists holds entries; both lists are read
        ' from index 1 up to their counts.
        If noticecount <> 0 Or noticecount2 <> 0 Then
            If MsgBox("「" & NowVoice & "」の通知を抑止しますか？", vbYesNo + vbInformation, "EconomicInd") = MsgBoxResult.Yes Then
                If noticecount <> 0 Then
                    ' Each list takes two passes: the first marks every entry whose voice equals
                    ' NowVoice and remembers its date, with the last match winning; the second
                    ' marks every entry that shares that date, so all notices for the same moment
                    ' are suppressed together.
                    For i As Integer = 1 To noticecount
                        If noticevoice(i) = NowVoice Then
                            noticeskip(i) = True
                            NowNoticeDate = noticedate(i)
                        End If
                    Next
                    For i As Integer = 1 To noticecount
                        If noticedate(i) = NowNoticeDate Then
                            noticeskip(i) = True
                        End If
                    Next
                End If
                ' NowNoticeDate is not reset before this list, so if no entry here matches
                ' NowVoice, the entries dated like the match from the first list are marked
                ' instead.
                If noticecount2 <> 0 Then
                    For i As Integer = 1 To noticecount2
                        If noticevoice2(i) = NowVoice Then
                            noticeskip2(i) = True
                            NowNoticeDate = noticedate2(i)
                        End If
                    Next
                    For i As Integer = 1 To noticecount2
                        If noticedate2(i) = NowNoticeDate Then
                            noticeskip2(i) = True
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only Index 100 loads anything; it reads the start date and the two administrator values from
    ''' the DRAVATIX/Common registry settings, and each is empty when absent.
    ''' </summary>
    Private Sub subGetKtecRege(ByRef Index As Short)

        Select Case Index
            Case 100
                ktecstartdate = GetSetting("DRAVATIX", "Common", "DravatixStartDate", "")
                administratorpasskey = GetSetting("DRAVATIX", "Common", "AdministratorPassKey", "")
                administratorpassword = GetSetting("DRAVATIX", "Common", "AdministratorPassWord", "")
        End Select

    End Sub
    ''' <summary>
    ''' Reads the values that subGetKtecRege(100) loads; if either is empty, administratorpasscheck
    ''' stays False, and the timer commands on Agent_Command stay closed.
    ''' </summary>
    Private Sub administratorcheck()
        Dim currentstr As String
        Dim sethd As String
        Dim strarray(100) As String
        administratorpasscheck = False
        If administratorpasskey <> "" And administratorpassword <> "" Then
            currentstr = administratorpasskey
            Call Decipher(currentstr, ktecstartdate) ' パスワードの復号
            ' 変換
            sethd = ":"
            ' After deciphering with the start date as key, the text is split on colons. Its first
            ' field must read *administrator* in all lower or all upper case, and the stored
            ' password must equal the fixed value below.
            Call token(currentstr, sethd, strarray, 0)
            currentstr = "<ADMIN_PASSWORD>"
            If (strarray(1) = "*administrator*" Or strarray(1) = "*ADMINISTRATOR*") And administratorpassword = currentstr Then
                administratorpasscheck = True
            End If
        End If
    End Sub
    '
    '  currentstr    ... 復号する対象の文字
    '  analysisid    ... 復号に使用する解析キー 
    '
    Private Sub Decipher(ByRef text_Renamed As String, ByRef analysisid As String)
        ' Enciphering and deciphering are the same operation, because Cipher XORs a keystream that
        ' depends only on the key, so deciphering is one more pass with the same analysisid.
        Call Process(text_Renamed, analysisid)
    End Sub

    '
    '    String型で(currentstr)に送った文字列を暗号化または複合化する
    ' 
    '   引数
    '  currentstr    ... 暗号化する文字列または複号する文字列
    '  analysisid    ... 暗号または復号に使用する解析キー 
    ' 
    Private Sub Process(ByRef text_Renamed As String, ByRef analysisid As String)
        ''  使用するシード値を(analysisid)から算出する
        Dim rv, a, b As Integer
        Dim i As Short
        ' Each key character is folded into three values below 4095. For the key "A": rv =
        ' (65*367+331) mod 4095 = 3711, a = (3711*743+599) mod 4095 = 1937, b = (1937*563+787) mod
        ' 4095 = 2048.
        For i = 1 To Len(analysisid)
            rv = rv + Asc(Mid(analysisid, i, 1))
            rv = (rv * 367 + 331) Mod 4095
            a = ((a + rv) * 743 + 599) Mod 4095
            b = ((b + a) * 563 + 787) Mod 4095
        Next

        Call Cipher(text_Renamed, rv, a, b)
    End Sub

    ' 
    ' 日本語可（マルチバイト文字対応）暗号処理２００５．７．２８
    ' 
    ' アスキーコードが
    ' 　０‐９（48‐57）
    ' 　A‐Z（65‐90）
    ' 　a‐z（97‐122）
    ' 
    '   引数
    '  text       ... 暗号化する文字列または複号する文字列
    '  Rvalue     ... 乱数の種
    '  a          ... 係数
    '  b          ... 加数（オフセット）
    '
    Private Sub Cipher(ByRef text_Renamed As String, Optional ByRef Rvalue As Integer = Nothing, Optional ByRef a As Integer = Nothing, Optional ByRef b As Integer = Nothing)
        ' These are Static, so they keep their values between calls, but Process always passes all
        ' three arguments, so each call starts from its own key.
        Static R, rr, br As Integer
        Dim u, z, m As Integer
        If Not IsNothing(Rvalue) Then
            ' 乱数の種数を設定
            R = Rvalue
        End If
        If IsNothing(a) Then
            If rr = 0 Then rr = 69
        Else
            ' Making rr of the form 4k+1 and br odd gives R = R*rr+br mod 32768 its full period of
            ' 32768 steps. With a = 1937 and b = 2048, rr = 7749 and br = 4097. All three values
            ' stay below 32768, so R*rr stays inside Integer range.
            rr = (a * 4 + 1) Mod 32768
        End If
        If IsNothing(b) Then
            If br = 0 Then br = 47
        Else
            br = (b * 2 + 1) Mod 32768
        End If
        For z = 1 To Len(text_Renamed)
            u = Asc(Mid(text_Renamed, z, 1))
            ' Only digits, ?, @, A-Z and a-z change. They map in order onto 0 to 63: digits to
            ' 0-9, codes 63-90 to 10-37 and a-z to 38-63. Every other character, including
            ' Japanese, is left in place and does not advance the generator.
            Select Case u  ' 日本語コードかどうか判定
                Case 48 To 57
                    m = u - 48
                Case 63 To 90
                    m = u - 53
                Case 97 To 122
                    m = u - 59
                Case Else
                    m = -1
            End Select
            If m >= 0 Then
                R = (R * rr + br) Mod 32768
                '  　上２行は共に必要
                '   一行目は乱数の正式な発生式
                '   ２行目は一行目で発生した不透明な状態の乱数系からビットが規則性を
                '   持っている部分をカット
                '          マスクによるAND演算の条件
                '          下位6ビットは0〜63を表現　乱数はすべてのケタがランダムでなければならないのでAND演算を噛ませる
                '          以下は上位ビットのマスク
                '          XOR演算ならマスクしなくても上位ビットの規則性は出てこない
                m = (R And 63) Xor m
                ' マスクによるXOR演算
                Select Case m  ' フォーマット制約ケース文
                    ' XOR with the low six bits of R keeps m within 0 to 63, so the result maps
                    ' back into the same 64 characters, and a second pass with the same key
                    ' restores the text. For example, "5" gives m = 5; if R And 63 is 3, m becomes
                    ' 6 and "6" is written.
                    Case 0 To 9
                        u = m + 48
                    Case 10 To 37
                        u = m + 53
                    Case 38 To 63
                        u = m + 59
                End Select
                Mid(text_Renamed, z, 1) = Chr(u)
            End If
        Next
    End Sub

    Private Sub EconomicInd_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Any text in Notice_Text is cleared whenever the form is activated, and SizeChanged below
        ' does the same.
        Notice_Text.Text = ""
    End Sub

    Private Sub EconomicInd_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Notice_Text.Text = ""
    End Sub

    ''' <summary>
    ''' Only a right-click with Shift+Ctrl held does anything, and only after administratorcheck has
    ''' set administratorpasscheck.
    ''' </summary>
    Private Sub Agent_Command_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Agent_Command.MouseDown
        Dim WorkStr As String
        Dim Result() As String = New String(10) {} ' Result variable.
        '       押されたボタンの確認
        If e.Button = MouseButtons.Right And administratorpasscheck Then
            '       [shift][ctrl]＋クリック
            If ModifierKeys = Keys.Shift + Keys.Control Then
                ' A caption other than 検索 is taken to mean a timer is set; audio stops whether or
                ' not the reset is confirmed.
                If Agent_Command.Text <> "検索" Then
                    If MsgBox("キッチンタイマーをリセットしますか？", vbYesNo + vbInformation, "キッチンタイマー") = MsgBoxResult.Yes Then
                        KitchenTimer = Nothing
                        Agent_Command.Text = "検索"
                        Agent_Command.ForeColor = SystemColors.ControlText
                    End If
                    My.Computer.Audio.Stop()
                Else
                    WorkStr = InputBox("キッチンタイマーの設定時間を分単位又は時刻で入力してください。" & vbCrLf & vbCrLf & "例１　３場合、３分後にアラームが鳴ります。" & vbCrLf & "例２　１０：３０場合、１０時３０分にアラームが鳴ります。", "キッチンタイマー", "3")
                    KitchenTimer = Nothing
                    Agent_Command.Text = "検索"
                    ' The input is "time[,sound]", split on commas with fields from index 1. "3"
                    ' sets the alarm three minutes ahead with sound 1, and "10:30,2" sets it for
                    ' 10:30 with sound 2.
                    Call token(WorkStr, ",", Result, 0)
                    If IsNumeric(Result(2)) Then
                        TimerNumber = Result(2)
                        ' A number outside 1 to 4 opens a WAV chooser, starting in the Music
                        ' folder under apppath when that folder exists; if CommonDialogFileOk is
                        ' not set after the dialog, sound 1 is used.
                        If TimerNumber < 1 Or TimerNumber > 4 Then
                            If IO.Directory.Exists(apppath & "\Music\") Then
                                OpenFileDialog1.InitialDirectory = apppath & "\Music\"
                            Else
                                OpenFileDialog1.InitialDirectory = apppath & "\"
                            End If
                            OpenFileDialog1.Filter = "WAVファイル(*.wav)|*.wav"
                            OpenFileDialog1.ShowDialog()
                            If CommonDialogFileOk Then
                                SelectMusic = OpenFileDialog1.FileName
                            Else
                                TimerNumber = 1
                            End If
                        End If
                    Else
                        TimerNumber = 1
                    End If
                    WorkStr = Result(1)
                    Agent_Command.ForeColor = SystemColors.ControlText
                    ' A cancelled or empty entry leaves KitchenTimer as Nothing, so no alarm is
                    ' set.
                    If WorkStr <> "" And IsNumeric(WorkStr) Then
                        KitchenTimer = Now.AddMinutes(CDbl(WorkStr))
                    ElseIf WorkStr <> "" And IsDate(WorkStr) Then
                        ' Both sides of DateDiff are times of day on the same base date. When the
                        ' target has already passed today, a day is added: at 11:00:00, a target
                        ' of 10:30 gives -1801 seconds, so the alarm is set 84599 seconds ahead.
                        If DateDiff(DateInterval.Second, TimeOfDay.AddSeconds(1), CDate(WorkStr)) > 0 Then
                            KitchenTimer = Now.AddSeconds(DateDiff(DateInterval.Second, TimeOfDay.AddSeconds(1), CDate(WorkStr)))
                        Else
                            KitchenTimer = Now.AddSeconds(DateDiff(DateInterval.Second, TimeOfDay.AddSeconds(1), CDate(WorkStr)) + 86400)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components holds Timer1 and ToolTip1, so disposing it stops the one-second timer
            ' along with the form.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EconomicInd))
        Me.Notice_Time_Label = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Notice_Text = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Date_Label = New System.Windows.Forms.Label()
        Me.Agent_Text = New System.Windows.Forms.TextBox()
        Me.Agent_Command = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CheckTime0 = New System.Windows.Forms.CheckBox()
        Me.Notice_Numbrer = New System.Windows.Forms.TextBox()
        Me.CheckTime3 = New System.Windows.Forms.CheckBox()
        Me.CheckTime2 = New System.Windows.Forms.CheckBox()
        Me.CheckTime1 = New System.Windows.Forms.CheckBox()
        Me.Agent_Label = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Notice_Time_Label
        '
        Me.Notice_Time_Label.AutoSize = True
        Me.Notice_Time_Label.Location = New System.Drawing.Point(12, 13)
        Me.Notice_Time_Label.Name = "Notice_Time_Label"
        Me.Notice_Time_Label.Size = New System.Drawing.Size(83, 12)
        Me.Notice_Time_Label.TabIndex = 9
        Me.Notice_Time_Label.Text = "音声通知時刻："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "音声通知回数："
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'Notice_Text
        '
        Me.Notice_Text.BackColor = System.Drawing.SystemColors.Info
        Me.Notice_Text.Location = New System.Drawing.Point(14, 61)
        Me.Notice_Text.Name = "Notice_Text"
        Me.Notice_Text.Size = New System.Drawing.Size(371, 19)
        Me.Notice_Text.TabIndex = 7
        Me.Notice_Text.TabStop = False
        '
        'Date_Label
        '
        Me.Date_Label.Location = New System.Drawing.Point(225, 84)
        Me.Date_Label.Name = "Date_Label"
        Me.Date_Label.Size = New System.Drawing.Size(160, 11)
        Me.Date_Label.TabIndex = 8
        Me.Date_Label.Text = "            "
        Me.Date_Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Agent_Text
        '
        Me.Agent_Text.AcceptsReturn = True
        Me.Agent_Text.BackColor = System.Drawing.SystemColors.Window
        Me.Agent_Text.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Agent_Text.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "agentcharctor", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Agent_Text.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Agent_Text.Location = New System.Drawing.Point(227, 33)
        Me.Agent_Text.MaxLength = 0
        Me.Agent_Text.Name = "Agent_Text"
        Me.Agent_Text.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Agent_Text.Size = New System.Drawing.Size(96, 19)
        Me.Agent_Text.TabIndex = 5
        Me.Agent_Text.TabStop = False
        Me.Agent_Text.Text = My.MySettings.Default.agentcharctor
        '
        'Agent_Command
        '
        Me.Agent_Command.BackColor = System.Drawing.SystemColors.Control
        Me.Agent_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.Agent_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Agent_Command.Location = New System.Drawing.Point(329, 33)
        Me.Agent_Command.Name = "Agent_Command"
        Me.Agent_Command.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Agent_Command.Size = New System.Drawing.Size(56, 22)
        Me.Agent_Command.TabIndex = 6
        Me.Agent_Command.Text = "検索"
        Me.Agent_Command.UseVisualStyleBackColor = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'CheckTime0
        '
        Me.CheckTime0.AutoSize = True
        Me.CheckTime0.Checked = My.MySettings.Default.CheckTime0
        Me.CheckTime0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckTime0.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "CheckTime0", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckTime0.Location = New System.Drawing.Point(101, 9)
        Me.CheckTime0.Name = "CheckTime0"
        Me.CheckTime0.Size = New System.Drawing.Size(64, 16)
        Me.CheckTime0.TabIndex = 0
        Me.CheckTime0.Text = "３０分前"
        Me.CheckTime0.UseVisualStyleBackColor = True
        '
        'Notice_Numbrer
        '
        Me.Notice_Numbrer.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "Notice_Numbrer", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Notice_Numbrer.Location = New System.Drawing.Point(101, 33)
        Me.Notice_Numbrer.Name = "Notice_Numbrer"
        Me.Notice_Numbrer.Size = New System.Drawing.Size(31, 19)
        Me.Notice_Numbrer.TabIndex = 4
        Me.Notice_Numbrer.Text = My.MySettings.Default.Notice_Numbrer
        '
        'CheckTime3
        '
        Me.CheckTime3.AutoSize = True
        Me.CheckTime3.Checked = My.MySettings.Default.CheckTime3
        Me.CheckTime3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckTime3.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "CheckTime3", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckTime3.Location = New System.Drawing.Point(329, 9)
        Me.CheckTime3.Name = "CheckTime3"
        Me.CheckTime3.Size = New System.Drawing.Size(56, 16)
        Me.CheckTime3.TabIndex = 3
        Me.CheckTime3.Text = "１分前"
        Me.CheckTime3.UseVisualStyleBackColor = True
        '
        'CheckTime2
        '
        Me.CheckTime2.AutoSize = True
        Me.CheckTime2.Checked = My.MySettings.Default.CheckTime2
        Me.CheckTime2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckTime2.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "CheckTime2", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckTime2.Location = New System.Drawing.Point(254, 9)
        Me.CheckTime2.Name = "CheckTime2"
        Me.CheckTime2.Size = New System.Drawing.Size(56, 16)
        Me.CheckTime2.TabIndex = 2
        Me.CheckTime2.Text = "５分前"
        Me.CheckTime2.UseVisualStyleBackColor = True
        '
        'CheckTime1
        '
        Me.CheckTime1.AutoSize = True
        Me.CheckTime1.Checked = My.MySettings.Default.CheckTime1
        Me.CheckTime1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckTime1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "CheckTime1", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CheckTime1.Location = New System.Drawing.Point(171, 9)
        Me.CheckTime1.Name = "CheckTime1"
        Me.CheckTime1.Size = New System.Drawing.Size(64, 16)
        Me.CheckTime1.TabIndex = 1
        Me.CheckTime1.Text = "１０分前"
        Me.CheckTime1.UseVisualStyleBackColor = True
        '
        'Agent_Label
        '
        Me.Agent_Label.AutoSize = True
        Me.Agent_Label.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", My.MySettings.Default, "agentlabelforcolor", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Agent_Label.ForeColor = My.MySettings.Default.agentlabelforcolor
        Me.Agent_Label.Location = New System.Drawing.Point(138, 36)
        Me.Agent_Label.Name = "Agent_Label"
        Me.Agent_Label.Size = New System.Drawing.Size(87, 12)
        Me.Agent_Label.TabIndex = 12
        Me.Agent_Label.Text = "Ａｇｅｎｔキャラクタ："
        '
        'EconomicInd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(397, 104)
        Me.Controls.Add(Me.Agent_Label)
        Me.Controls.Add(Me.Agent_Command)
        Me.Controls.Add(Me.Agent_Text)
        Me.Controls.Add(Me.Date_Label)
        Me.Controls.Add(Me.CheckTime0)
        Me.Controls.Add(Me.Notice_Text)
        Me.Controls.Add(Me.Notice_Numbrer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Notice_Time_Label)
        Me.Controls.Add(Me.CheckTime3)
        Me.Controls.Add(Me.CheckTime2)
        Me.Controls.Add(Me.CheckTime1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "EconomicInd"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "重要経済指標発表通知"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
