' Initializes a form that announces scheduled economic-indicator releases and keeps the calendar
' and notification settings files beside the executable. On load, the form sets the shared state
' (application path, report folder, agent name, saved notice count, timer flags), optionally
' connects the agent server, and then either sorts the existing calendar or fetches a fresh one.
' After the calendar is in place, it creates the per-currency importance file from that calendar
' if the file is absent. GetEconomicInd turns an id into a month range, fetches each month from
' one of two sources, and prints the result. For full or past-range fetches, it rewrites the
' importance file, keyed by currency code or by country name depending on the source.
Imports AgentObjects

Partial Public Class EconomicInd
    Inherits System.Windows.Forms.Form

    Dim d As Integer

    ''' <summary>
    ''' At load this holds the full path of the agent file, which becomes AgentFullPath; the load
    ''' handler then replaces the text with only the file's base name.
    ''' </summary>
    Public WithEvents Agent_Text As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Validates the notice-count box when focus leaves it, using SaveNotice_Numbrer as the last
    ''' accepted value to restore on any rejection.
    ''' </summary>
    Private Sub Notice_Numbrer_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Notice_Numbrer.Leave
        ' Non-numeric text, including an empty box, is rejected and the previous accepted value
        ' comes back.
        If IsNumeric(Notice_Numbrer.Text) = False Then
            MsgBox("指定可能な音声通知回数は１～５です。", MsgBoxStyle.Exclamation, "重要経済指標発表通知")
            Notice_Numbrer.Text = SaveNotice_Numbrer
        ElseIf Math.Floor(CDbl(Notice_Numbrer.Text)) >= 1 And Math.Floor(CDbl(Notice_Numbrer.Text)) <= 5 Then
            Notice_Numbrer.Text = Math.Floor(CDbl(Notice_Numbrer.Text))
            SaveNotice_Numbrer = Notice_Numbrer.Text
        Else
            ' Numeric values that floor outside 1 to 5, such as "7" or "-2", land here.
            MsgBox("指定可能な音声通知回数は１～５です。", MsgBoxStyle.Exclamation, "重要経済指標発表通知")
            Notice_Numbrer.Text = SaveNotice_Numbrer
        End If
    End Sub

    ''' <summary>
    ''' Sets the shared state first, then connects the agent and prepares the calendar, and shows
    ''' the calendar view last, once the data files are in place.
    ''' </summary>
    Private Sub EconomicInd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim i2 As Integer
        Dim tokens(100) As String
        Dim count As Integer
        Dim FileName(100) As String
        apppath = My.Application.Info.DirectoryPath
        AgentFullPath = Agent_Text.Text
        ' Seeding the saved value here gives the Leave handler something to restore if the very
        ' first edit is invalid.
        SaveNotice_Numbrer = Notice_Numbrer.Text
        ThreadSwitch = True
        KitchenTimer = CDate("00:00:00")

        'ＫＴＥＣ報告書およびログファイル格納場所設定
        token(apppath, IO.Path.DirectorySeparatorChar, tokens, count)
        ' Rebuilds the parent of the application folder and appends KTEC, so a path split into
        ' "C:", "Tools", "App" (count 3) yields "C:\Tools\KTEC\".
        ktecpath = ""
        For i = 1 To count - 1
            ktecpath = ktecpath & tokens(i) & "\"
        Next
        ktecpath = ktecpath & "KTEC\"

        'エージェント名分割
        token(AgentFullPath, IO.Path.DirectorySeparatorChar, tokens, count)
        ' Takes the last path piece and keeps only the text before its first dot, so
        ' "...\Name.acs" becomes "Name" in the text box.
        token(tokens(count), ".", FileName, i2)
        Agent_Text.Text = FileName(1)
        ' The label's colour doubles as the stored flag, with red meaning AgentOnly.
        If Agent_Label.ForeColor = Color.Red Then
            AgentOnly = True
        Else
            AgentOnly = False
        End If
        ' Shows Major, Minor and Revision padded to two digits and skips the Build number, so
        ' 1.2.x.5 is titled "01.02.05".
        Me.Text = "重要経済指標発表通知　Ver.　" & Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00")
        ToolTip1.SetToolTip(Notice_Time_Label, "｛SHIFT｝＋｛CTRL｝＋ 右クリック：経済指標発表日時を取得")

        ' The Agent server is connected whenever it is present, so that a character chosen later
        ' in the session can be loaded. Without it Economic_Agent stays Nothing and Agent_init is
        ' still called.
        If Dir("C:\Windows\Msagent\Agentsvr.exe") <> "" Then
            Economic_Agent = New AgentObjects.AgentClass
            Economic_Agent.Connected = True
        End If
        Agent_init()

        subGetKtecRege(100)
        administratorcheck()
        ' An existing calendar is only re-sorted while the month is unchanged; a missing calendar,
        ' or the first day of a month, triggers a fetch of the current month and the next two.
        If Dir(apppath & "\経済指標発表カレンダー.txt") <> "" Then
            ' Today and yesterday share a "yyyyMM" value on every day except the 1st, when
            ' yesterday falls in the previous month.
            If Format(Now, "yyyyMM") = Format(Now.AddDays(-1), "yyyyMM") Then
                SortEconomicInd()
            Else
                GetEconomicInd(2, 1)
            End If
        Else
            GetEconomicInd(2, 1)
        End If
        ' This must follow the calendar step, because StandardCurrencyInd builds its list from the
        ' calendar file; GetEconomicInd(2, 1) alone does not create it, since it only rewrites the
        ' file for id 999 or negative ids.
        If Dir(apppath & "\経済指標通知国（通貨コード）および重要度.txt") = "" Then StandardCurrencyInd()

        EconomicInd_Date(1)
    End Sub

    ''' <summary>
    ''' Rebuilds the importance settings file from the distinct currency codes in field 4 of the
    ''' calendar, and overwrites any existing copy.
    ''' </summary>
    Private Sub StandardCurrencyInd()
        Dim FileName As String
        Dim FileNumber As Integer
        Dim buff As String
        Dim tokens(10) As String
        Dim count As Integer
        Dim newcount As Integer
        Dim i As Integer
        Dim already As Boolean
        Dim Currency(1000) As String
        ' USD is seeded at index 1, so it is always listed first, is never added twice, and is
        ' present even when the calendar is missing or empty.
        count = 1
        Currency(count) = "USD"
        FileName = apppath & "\経済指標発表カレンダー.txt"
        If Dir(FileName) <> "" Then
            FileNumber = FreeFile()
            FileOpen(FileNumber, FileName, OpenMode.Input, OpenAccess.Read)
            Do Until EOF(FileNumber)
                buff = LineInput(FileNumber)
                token(buff, ",", tokens, i)
                already = False
                ' A line counts only when fields 1 and 2 parse as dates, field 3 is numeric, and
                ' field 4 is non-empty, which skips headers and malformed rows.
                If IsDate(tokens(1)) = True And IsDate(tokens(2)) = True And IsNumeric(tokens(3)) = True And tokens(4) <> "" Then
                    ' Uses a linear search over the codes collected so far, in order of first
                    ' appearance; the array holds at most 1000 entries (indices 1 to 1000).
                    For newcount = 1 To count
                        If tokens(4) = Currency(newcount) Then
                            already = True
                            Exit For
                        End If
                    Next
                    If already = False Then
                        count = count + 1
                        Currency(count) = tokens(4)
                    End If
                End If
            Loop
            FileClose(FileNumber)
        End If
        FileNumber = FreeFile()
        FileName = apppath & "\経済指標通知国（通貨コード）および重要度.txt"
        ' OpenMode.Output truncates the file, so any user edits to an earlier copy are replaced.
        FileOpen(FileNumber, FileName, OpenMode.Output, OpenAccess.Write)
        buff = "経済指標通知国（通貨コード）,重要度"
        PrintLine(FileNumber, buff)
        buff = "（通貨コード：USD）の重要度１も通知対象とする場合、重要度を１に変更してください。重要度１と重要度２が通知対象になります。"
        PrintLine(FileNumber, buff)
        buff = "（通貨コード：USD）以外を通知対象とする場合、先頭の//を削除してください。必要ならば重要度も変更して下さい。"
        PrintLine(FileNumber, buff)
        ' Only USD is written active with importance 2; every other code is written behind "//" so
        ' the user must uncomment it, and known codes also get a commented country-name line.
        For newcount = 1 To count
            If Currency(newcount) = "USD" Then
                buff = Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//米国,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "JPY" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//日本,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "AUD" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//オーストラリア,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "CNY" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//中国,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "FRF" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//フランス,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "DEM" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//ドイツ,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "EUR" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//ユーロ,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "GBP" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//英国,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "INR" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//インド,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "CHF" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//スイス,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "BRL" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//ブラジル,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "CAD" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//カナダ,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "SGD" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//シンガポール,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "RUB" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//ロシア,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "NZD" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//ニュージーランド,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "HKD" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//香港,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "ZAR" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//南アフリカ,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "KRW" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//韓国,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "TRY" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//トルコ,2"
                PrintLine(FileNumber, buff)
            Else
                ' Codes outside the known list get only their commented code line, with no
                ' country-name line.
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
            End If
        Next
        FileClose(FileNumber)
    End Sub

    ''' <summary>
    ''' Does the same as StandardCurrencyInd for the second source, whose calendar field 4 holds
    ''' country names, so entries are keyed by name and the commented companion line carries the
    ''' currency code.
    ''' </summary>
    Private Sub StandardCurrencyInd2()
        Dim FileName As String
        Dim FileNumber As Integer
        Dim buff As String
        Dim tokens(10) As String
        Dim count As Integer
        Dim newcount As Integer
        Dim i As Integer
        Dim already As Boolean
        Dim Currency(1000) As String
        count = 1
        ' The seeded country takes USD's role: it is listed first and is the only active entry.
        Currency(count) = "米国"
        FileName = apppath & "\経済指標発表カレンダー.txt"
        If Dir(FileName) <> "" Then
            FileNumber = FreeFile()
            FileOpen(FileNumber, FileName, OpenMode.Input, OpenAccess.Read)
            Do Until EOF(FileNumber)
                buff = LineInput(FileNumber)
                token(buff, ",", tokens, i)
                already = False
                If IsDate(tokens(1)) = True And IsDate(tokens(2)) = True And IsNumeric(tokens(3)) = True And tokens(4) <> "" Then
                    For newcount = 1 To count
                        If tokens(4) = Currency(newcount) Then
                            already = True
                            Exit For
                        End If
                    Next
                    If already = False Then
                        count = count + 1
                        Currency(count) = tokens(4)
                    End If
                End If
            Loop
            FileClose(FileNumber)
        End If
        FileNumber = FreeFile()
        FileName = apppath & "\経済指標通知国（通貨コード）および重要度.txt"
        FileOpen(FileNumber, FileName, OpenMode.Output, OpenAccess.Write)
        buff = "経済指標通知国（通貨コード）,重要度"
        PrintLine(FileNumber, buff)
        buff = "（通貨コード：米国）の重要度１も通知対象とする場合、重要度を１に変更してください。重要度１と重要度２が通知対象になります。"
        PrintLine(FileNumber, buff)
        buff = "（通貨コード：米国）以外を通知対象とする場合、先頭の//を削除してください。必要ならば重要度も変更して下さい。"
        PrintLine(FileNumber, buff)
        For newcount = 1 To count
            If Currency(newcount) = "米国" Then
                buff = Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//USD,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "日本" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//JPY,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "オーストラリア" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//AUD,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "中国" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//CNY,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "フランス" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//FRF,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "ドイツ" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//DEM,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "ユーロ" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//EUR,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "英国" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//GBP,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "インド" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//INR,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "スイス" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//CHF,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "ブラジル" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//BRL,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "カナダ" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//CAD,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "シンガポール" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//SGD,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "ロシア" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//RUB,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "ニュージーランド" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//NZD,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "香港" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//HKD,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "南アフリカ" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//ZAR,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "韓国" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//KRW,2"
                PrintLine(FileNumber, buff)
            ElseIf Currency(newcount) = "トルコ" Then
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
                buff = "//TRY,2"
                PrintLine(FileNumber, buff)
            Else
                buff = "//" & Currency(newcount) & ",2"
                PrintLine(FileNumber, buff)
            End If
        Next
        FileClose(FileNumber)
    End Sub

    ''' <summary>
    ''' Converts id into a month range relative to today, fetches each month from the source chosen
    ''' by siteid (1 or any other value), and prints once after all months are fetched.
    ''' </summary>
    Private Sub GetEconomicInd(ByVal id As Integer, ByVal siteid As Integer)
        Dim i As Integer
        Dim firstmonth As Integer, lastmonth As Integer

        ' For id 999, siteid 1 spans 15 months back to 2 ahead, which is 18 fetches.
        If id = 999 And siteid = 1 Then
            firstmonth = -15
            lastmonth = 2
        ElseIf id = 999 And siteid = 2 Then
            '全期間を取得
            firstmonth = DateDiff("m", Now, CDate("2007/01/01"))
            ' DateDiff("m", Now, start) is negative when the start lies in the past, so the loop
            ' runs from that many months back up to next month.
            lastmonth = 1
        ElseIf id >= 0 Then
            ' A non-negative id means the current month plus id months ahead, so id 2 fetches
            ' offsets 0, 1 and 2; id 999 with a siteid other than 1 or 2 also lands here.
            firstmonth = 0
            lastmonth = id
        Else
            'idの期間を取得
            firstmonth = id
            ' A negative id means that many months back through the current month, so -3 fetches
            ' offsets -3 to 0.
            lastmonth = 0
        End If

        ' The shared counter is reset to -1 before the first month is fetched.
        getdatacount = -1

        ' Each offset is formatted as "yyyyMM" of today shifted by i months, which is the key
        ' passed to the per-month fetch.
        For i = firstmonth To lastmonth
            If siteid = 1 Then
                SetEconomicInd(Format(Now.AddMonths(i), "yyyyMM"))
            Else
                SetEconomicInd2(Format(Now.AddMonths(i), "yyyyMM"))
            End If
        Next

        PrintEconomicInd()

        ' The settings file is regenerated only after full or past-range fetches, and its variant
        ' is matched to the source whose field 4 format the calendar now holds.
        If siteid = 1 And (id = 999 Or id < 0) Then StandardCurrencyInd()
        If siteid = 2 And (id = 999 Or id < 0) Then StandardCurrencyInd2()
    End Sub

End Class
