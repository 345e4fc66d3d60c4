' Downloads monthly economic-indicator calendars from two configured sources and merges them with
' the existing calendar text file, which is then rewritten in date-and-time order. SetEconomicInd
' and SetEconomicInd2 each scrape one month, with a regex, into the shared getdata array, counted
' by getdatacount. Each row is "yyyy/MM/dd,HH:mm:ss,importance,country,name". SortEconomicInd
' reloads the file's ordinary dated rows into the same array and then calls PrintEconomicInd.
' PrintEconomicInd sorts the rows, keeps the every-day (2000/01/01) rows and today's ORG/BODY/WAIT
' rows in their own block, and overwrites the file.
Option Strict On
Imports System.Text.RegularExpressions

Partial Public Class EconomicInd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parses the XML-style calendar for one month, given as "yyyyMM". Each record becomes one CSV
    ''' row appended to getdata, with rows filled from index 1 upward.
    ''' </summary>
    Private Sub SetEconomicInd(ByVal yyyyMM As String)
        Dim line_data As String
        ' Receives the fields that token splits out, read from index 1 upward; in this file
        ' token(1) is the first field.
        Dim token(10) As String
        Dim tokencount As Integer
        Dim strEconomicDate As String
        Dim strEconomicTime As String
        Dim strCountry As String
        Dim strName As String
        Dim strComp As String
        Dim strMon As String
        Dim strImportance As String
        Dim strPattern As String
        Dim regRule As Regex
        Dim mmRegResult As Match

        tokencount = 0
        ' For example, "202405" requests the configured base URI followed by "202405.xml".
        strURI = My.MySettings.Default.EconomicIndURI & yyyyMM & ".xml"

        GetoHttp(strURI, "Get_" & yyyyMM & "の経済カレンダー ")
        ' Lazy ".*?" groups with Singleline let one match span line breaks while stopping at the
        ' first closing tag. So each match covers exactly one record, read in the order DATE,
        ' TIME, CUR, NAME, COMP, MON, IMPORTANCE.
        strPattern = "<NO>.*?<DATE>(?<EconomicDate>.*?)<.*?" _
                   & "<TIME>(?<EconomicTime>.*?)<.*?" _
                   & "<CUR>(?<country>.*?)<.*?" _
                   & "<NAME>(?<name>.*?)<.*?" _
                   & "<COMP>(?<comp>.*?)<.*?" _
                   & "<MON>(?<mon>.*?)<.*?" _
                   & "<IMPORTANCE>(?<importance>.*?)</IMPORTANCE>"
        regRule = New Regex(strPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        mmRegResult = regRule.Match(ObjWebResponse)
        Do While mmRegResult.Success


            strEconomicDate = spacealldel(mmRegResult.Groups("EconomicDate").Value)
            strEconomicTime = spacealldel(mmRegResult.Groups("EconomicTime").Value)
            ' Splits the time at ":" so token(1) holds the hour and token(2) the minutes for the
            ' rollover check below.
            EconomicInd_Module1.token(strEconomicTime, ":", token, tokencount)
            'The time 24:00 from now on
            If IsDate(strEconomicDate) And IsNumeric(token(1)) Then
                ' Hours of 24 or more roll into the next day: "2024/03/31" at "26:30" becomes
                ' "2024/04/01" at "2:30".
                If CDbl(token(1)) >= 24 Then
                    strEconomicDate = Format(CDate(strEconomicDate).AddDays(+1), "yyyy/MM/dd")
                    strEconomicTime = CDbl(token(1)) - 24 & ":" & token(2)
                End If
            End If
            strCountry = spacealldel(mmRegResult.Groups("country").Value)
            strName = spacealldel(mmRegResult.Groups("name").Value)
            strComp = spacealldel(mmRegResult.Groups("comp").Value)
            ' "*" marks an empty COMP or MON field. A real COMP value is appended after the name
            ' in full-width parentheses.
            If strComp = "*" Then
                strComp = ""
            Else
                strComp = "（" & strComp & "）"
            End If
            strMon = spacealldel(mmRegResult.Groups("mon").Value)
            If strMon = "*" Then
                strMon = ""
            End If
            strImportance = spacealldel(mmRegResult.Groups("importance").Value)
            ' A record is kept only if its date and adjusted time both parse, its country is
            ' present and its importance is numeric; anything else is dropped without a message.
            ' The name column joins MON, NAME and COMP, for example "*", "CPI", "Mar" gives
            ' "CPI（Mar）".
            If IsDate(strEconomicDate) And IsDate(strEconomicTime) And strCountry <> "" And IsNumeric(strImportance) Then
                line_data = Format(CDate(strEconomicDate), "yyyy/MM/dd") & "," _
                    & Format(CDate(strEconomicTime), "HH:mm:ss") & "," _
                    & strImportance & "," _
                    & strCountry & "," _
                    & strMon & strName & strComp
                getdatacount = getdatacount + 1
                ' The counter is raised before the resize, so the new row lands at the last index
                ' and getdata(0) is never written here.
                ReDim Preserve getdata(getdatacount)
                getdata(getdatacount) = line_data
            End If
            mmRegResult = mmRegResult.NextMatch()
        Loop


    End Sub

    ''' <summary>
    ''' Same role as SetEconomicInd, but it scrapes an HTML monthly table. Only date, time,
    ''' importance, country and name are taken, with HTML converted to text and line breaks removed.
    ''' </summary>
    Private Sub SetEconomicInd2(ByVal yyyyMM As String)
        Dim line_data As String
        Dim token(10) As String
        Dim tokencount As Integer
        Dim strEconomicDate As String
        Dim EconomicDate As Date
        Dim strEconomicTime As String
        Dim strCountry As String
        Dim strName As String
        Dim strImportance As String
        Dim strPattern As String
        Dim regRule As Regex
        Dim mmRegResult As Match

        tokencount = 0
        ' "202405" becomes the query "?y=2024&m=05&d=1&type=month". Mid assumes yyyyMM is six
        ' characters.
        strURI = My.MySettings.Default.EconomicInd2URI & "?y=" & Mid(yyyyMM, 1, 4) & "&m=" & Mid(yyyyMM, 5, 2) & "&d=1&type=month"

        GetoHttp(strURI, "Get_" & yyyyMM & "の経済カレンダー２ ")
        ' The importance group is the two characters right after "tHead" in the row's class name.
        ' The country is the text after the first "br>" inside the area cell.
        strPattern = "tr class=""tHead(?<importance>..)"">.*?" _
                   & "date"">(?<EconomicDate>.*?)</td.*?" _
                   & "time"">(?<EconomicTime>.*?)</td.*?" _
                   & "area""><.*?br>(?<country>.*?)</td.*?" _
                   & "index"">(?<name>.*?)</td"
        regRule = New Regex(strPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        mmRegResult = regRule.Match(ObjWebResponse)
        Do While mmRegResult.Success


            strEconomicDate = spacealldel(mmRegResult.Groups("EconomicDate").Value)
            ' The date cell has no year, so the year is taken from yyyyMM. A cell reading "05/10"
            ' in "202405" gives "2024/05/10", which IsDate can then test.
            strEconomicDate = Mid(yyyyMM, 1, 4) & "/" & fncFromHtmlToText(strEconomicDate)
            strEconomicTime = spacealldel(mmRegResult.Groups("EconomicTime").Value)
            strEconomicTime = fncFromHtmlToText(strEconomicTime)
            EconomicInd_Module1.token(strEconomicTime, ":", token, tokencount)
            'The time 24:00 from now on
            If IsDate(strEconomicDate) And IsNumeric(token(1)) Then
                ' Applies the same hour-24 rollover as SetEconomicInd, but only when the hour
                ' token is numeric and the date parsed.
                If CDbl(token(1)) >= 24 Then
                    EconomicDate = CDate(strEconomicDate)
                    strEconomicDate = Format(EconomicDate.AddDays(+1), "yyyy/MM/dd")
                    strEconomicTime = CDbl(token(1)) - 24 & ":" & token(2)
                End If
            End If
            strCountry = spacealldel(mmRegResult.Groups("country").Value)
            strCountry = fncFromHtmlToText(strCountry)
            ' CR and LF are removed so that a multi-line cell cannot split one CSV row into
            ' several lines in the file.
            strCountry = fncchardel(strCountry, vbCr)
            strCountry = fncchardel(strCountry, vbLf)
            strName = spacealldel(mmRegResult.Groups("name").Value)
            strName = fncFromHtmlToText(strName)
            strName = fncchardel(strName, vbCr)
            strName = fncchardel(strName, vbLf)
            strImportance = spacealldel(mmRegResult.Groups("importance").Value)
            ' Only the first character of the converted class suffix is kept, so it must be a
            ' single digit to pass the IsNumeric check below.
            strImportance = Mid(fncFromHtmlToText(strImportance), 1, 1)
            If IsDate(strEconomicDate) And IsDate(strEconomicTime) And strCountry <> "" And IsNumeric(strImportance) Then
                line_data = Format(CDate(strEconomicDate), "yyyy/MM/dd") & "," _
                    & Format(CDate(strEconomicTime), "HH:mm:ss") & "," _
                    & strImportance & "," _
                    & strCountry & "," _
                    & strName
                getdatacount = getdatacount + 1
                ReDim Preserve getdata(getdatacount)
                getdata(getdatacount) = line_data
            End If
            mmRegResult = mmRegResult.NextMatch()
        Loop

    End Sub

    ''' <summary>
    ''' Rebuilds getdata from the existing calendar file and then rewrites the file. Nothing happens
    ''' if the file is missing.
    ''' </summary>
    Private Sub SortEconomicInd()
        Dim token(10) As String
        Dim tokencount As Integer
        Dim strFile As String
        Dim iFileNo As Integer
        Dim line_data As String

        strFile = apppath & "\経済指標発表カレンダー.txt"
        ' The counter is reset, so the ReDim Preserve calls below truncate getdata to the rows
        ' read back from the file.
        getdatacount = 0
        If IO.File.Exists(strFile) Then
            iFileNo = FreeFile()
            FileOpen(iFileNo, strFile, OpenMode.Input, OpenAccess.Read)
            Do While Not EOF(iFileNo)  ' 読み込み位置がファイル末尾に達するまで繰り返します。
                line_data = LineInput(iFileNo)    ' 1行を読み込んでリストに追加
                EconomicInd_Module1.token(line_data, ",", token, tokencount)
                ' Header lines fail IsDate and are skipped. Rows dated 2000/01/01 and today's
                ' ORG/BODY/WAIT rows are also skipped, because PrintEconomicInd collects them
                ' separately and would otherwise write them twice.
                If IsDate(token(1)) And _
                        token(1) <> "2000/01/01" AndAlso _
                        Not ((token(4) = "ORG" Or token(4) = "BODY" Or token(4) = "WAIT") And token(1) = Format(Now, "yyyy/MM/dd")) Then
                    getdatacount = getdatacount + 1
                    ReDim Preserve getdata(getdatacount)
                    getdata(getdatacount) = line_data
                End If
            Loop
            FileClose(iFileNo)
            ' With no dated rows the file is left untouched.
            If getdatacount > 0 Then
                Call PrintEconomicInd()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the calendar file: fixed header lines, then the special block, then getdata.
    ''' </summary>
    Private Sub PrintEconomicInd()
        Dim strFile As String
        Dim iFileNo As Integer
        Dim line_data As String
        Dim token(10) As String
        Dim tokencount As Integer
        Dim orgdata() As String = Nothing
        Dim strComparer As System.StringComparer
        Dim i As Integer
        Dim k As Integer
        Dim getdatacount2 As Integer = 0

        strComparer = StringComparer.OrdinalIgnoreCase
        ' Because every row begins with "yyyy/MM/dd,HH:mm:ss", an ordinal sort gives chronological
        ' order. Nothing entries, such as the unused slot 0, sort first.
        Array.Sort(getdata, strComparer)

        strFile = apppath & "\経済指標発表カレンダー.txt"
        If IO.File.Exists(strFile) Then
            iFileNo = FreeFile()
            FileOpen(iFileNo, strFile, OpenMode.Input, OpenAccess.Read)
            Do While Not EOF(iFileNo)  ' 読み込み位置がファイル末尾に達するまで繰り返します。
                line_data = LineInput(iFileNo)    ' 1行を読み込んでリストに追加
                EconomicInd_Module1.token(line_data, ",", token, tokencount)
                ' And binds tighter than Or, so this selects every-day rows plus today's ORG, BODY
                ' or WAIT rows.
                If token(1) = "2000/01/01" Or
                    token(1) = Format(Now, "yyyy/MM/dd") And token(4) = "ORG" Or
                    token(1) = Format(Now, "yyyy/MM/dd") And token(4) = "BODY" Or
                    token(1) = Format(Now, "yyyy/MM/dd") And token(4) = "WAIT" Then
                    getdatacount2 = getdatacount2 + 1
                    ReDim Preserve orgdata(getdatacount2)
                    If token(1) = Format(Now, "yyyy/MM/dd") And token(4) = "ORG" _
                                    Or token(1) = Format(Now, "yyyy/MM/dd") And token(4) = "BODY" _
                                    Or token(1) = Format(Now, "yyyy/MM/dd") And token(4) = "WAIT" Then
                        ' Today's special rows are re-dated to 2000/01/01 and their marker is
                        ' doubled, so they sort by time among the every-day rows. For example,
                        ' "today,08:00:00,1,BODY,x" becomes "2000/01/01,08:00:00,1,BODYBODY,x".
                        For i = 1 To tokencount
                            If i = 1 Then
                                line_data = "2000/01/01"
                            ElseIf i = 4 Then
                                If token(i) = "ORG" Then
                                    line_data = line_data & "," & "ORGORG"
                                ElseIf token(i) = "BODY" Then
                                    line_data = line_data & "," & "BODYBODY"
                                Else
                                    line_data = line_data & "," & "WAITWAIT"
                                End If
                            Else
                                line_data = line_data & "," & token(i)
                            End If
                        Next i
                    End If
                    orgdata(getdatacount2) = line_data
                End If
            Loop
            FileClose(iFileNo)
            If getdatacount2 > 0 Then
                ' Slot 0 stays Nothing and sorts to the front, so indexes 1 to getdatacount2 still
                ' hold the rows.
                Array.Sort(orgdata, strComparer)
                For i = 1 To getdatacount2
                    EconomicInd_Module1.token(orgdata(i), ",", token, tokencount)
                    ' A doubled marker identifies a row re-dated above; it gets today's date and
                    ' its single marker back, keeping its sorted position.
                    If token(4) = "ORGORG" Or token(4) = "BODYBODY" Or token(4) = "WAITWAIT" Then
                        For k = 1 To tokencount
                            If k = 1 Then
                                orgdata(i) = Format(Now, "yyyy/MM/dd")
                            ElseIf k = 4 Then
                                If token(k) = "ORGORG" Then
                                    orgdata(i) = orgdata(i) & "," & "ORG"
                                ElseIf token(k) = "BODYBODY" Then
                                    orgdata(i) = orgdata(i) & "," & "BODY"
                                Else
                                    orgdata(i) = orgdata(i) & "," & "WAIT"
                                End If
                            Else
                                orgdata(i) = orgdata(i) & "," & token(k)
                            End If
                        Next k
                    End If
                Next i

            End If
        End If

        iFileNo = FreeFile()
        strFile = apppath & "\経済指標発表カレンダー.txt"
        ' Output mode truncates the file, so everything it should still hold must already be in
        ' orgdata or getdata.
        FileOpen(iFileNo, strFile, OpenMode.Output, OpenAccess.Write)
        ' The header and the explanatory lines that follow are not dates, so the read loops here
        ' and in SortEconomicInd skip them on the next pass.
        line_data = "経済指標発表日,経済指標発表時刻,重要度,経済指標通知国（通貨コード）,主要経済指標等（音声データの内容）,個別通知時刻（何分前に通知するか）,通知曜日,第何曜日,有効月"
        PrintLine(iFileNo, line_data)
        line_data = "経済指標通知国（通貨コード）がORGである場合、音声データの内容をAgentキャラクタで通知することができます。"
        PrintLine(iFileNo, line_data)
        line_data = "経済指標通知国（通貨コード）がBODYである場合、音声データの内容のみを通知し、時刻を通知しないようにすることができます。"
        PrintLine(iFileNo, line_data)
        line_data = "経済指標通知国（通貨コード）がORGまたはBODYであり、かつ、日付が2000/01/01の場合、毎日、音声データの内容を通知することができます。"
        PrintLine(iFileNo, line_data)
        line_data = "個別通知時刻（何分前に通知するか）が指定されてい場合、その時刻に通知します。３０分前と１分前に通知したい場合、３１を指定します。（３１分前に通知するのではありません。）"
        PrintLine(iFileNo, line_data)
        line_data = "個別通知時刻（何分前に通知するか）に０を指定した場合、その時刻丁度に通知します。１００を加えた場合、停止操作をするまで通知処理を継続します。"
        PrintLine(iFileNo, line_data)
        line_data = "通知曜日が指定されてい場合、その曜日のみ通知対象になります。 曜日に対応する数字を指定します。（1:日曜、2:月曜、3:火曜、4:水曜、5:木曜、6:金曜、7:土曜、21:月曜～金曜、22:土曜、日曜 23の場合、火曜～土曜）"
        PrintLine(iFileNo, line_data)
        line_data = "第何曜日が指定されてい場合、その週のみ通知対象になります。その月の第何曜日に対応する数字を指定します。（第二火曜の場合、７桁目を3、８桁目を2にします）"
        PrintLine(iFileNo, line_data)
        line_data = "有効月が指定されてい場合、その月のみ通知対象になります。有効月に２１～２６が指定されている場合、下一桁の倍数の月が通知対象月になります。"
        PrintLine(iFileNo, line_data)
        line_data = "有効月に２３が指定されてい場合、３月、６月、９月、１２月が通知対象月になります。"
        PrintLine(iFileNo, line_data)


        ' The special block is written before the dated rows and keeps its own sorted order.
        For i = 1 To getdatacount2
            line_data = orgdata(i)
            If line_data <> "" Then
                PrintLine(iFileNo, line_data)
            End If
        Next i

        ' This loop starts at 0, but VB compares Nothing as equal to "", so the unused slot is not
        ' written.
        For i = 0 To getdatacount
            line_data = getdata(i)
            If line_data <> "" Then
                PrintLine(iFileNo, line_data)
            End If
        Next i
        FileClose(iFileNo)

    End Sub

End Class
