Partial Public Class EconomicInd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the notice queues from text files in apppath. It reads the watch list, scans the
    ''' calendar file once for watched currencies and once for ORG and BODY lines, may add one fixed
    ''' BODY line, then writes the collected lines, sorted, to a separate file. The first queue uses
    ''' noticecount and the notice arrays, and the second uses noticecount2 and the arrays ending in
    ''' 2. Every collected line also goes to noticecountall and the arrays ending in all. All of
    ''' them fill from index 1. newid -1 keeps past lines, and only -1, 0 or 1 lets the file be
    ''' written.
    ''' </summary>
    Private Sub EconomicInd_Date(ByVal newid As Integer)
        Dim fileNum As Integer
        Dim fileName As String
        Dim line_data As String
        ' After token splits a line, indexes 1 to 9 are read as fields. The calendar columns
        ' follow the header written at the end: date, time, importance, currency code, voice text,
        ' per-item notice minutes, weekday, week ordinal and month.
        Dim item(10) As String
        ' itempoint receives a count from token and is only tested in the 日銀 check near the end.
        Dim itempoint As Integer
        ' Each of these holds at most 3000 entries, so the settings file and the collected
        ' calendar lines must stay within that.
        Dim importance(3000) As String
        Dim countryname(3000) As String
        Dim data(3000) As String
        Dim i As Integer
        ' Starts True for each calendar line, and any weekday, week-of-month or month rule that
        ' fails clears it, which keeps the line out of every list.
        Dim noticeableflg As Boolean
        ' Set when a voice text in the first queue contains 日銀. Together with
        ' administratorpasscheck, it adds the fixed BODY line.
        Dim administratorpassflg As Boolean

        ' Used only by the Array.Sort before the output file is written.
        Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase

        '通知した内容の記憶数リセット
        noticecount = 0
        ' All counters restart at zero, so each call rebuilds the queues and the output list from
        ' the files.
        noticecountall = 0
        ' noticecount2 counts the second queue, which holds ORG and BODY lines and the fixed line
        ' added near the end.
        noticecount2 = 0

        ' i ends as the number of watch entries. If the settings file exists but has no valid
        ' line, i stays 0, the For g loop never runs and nothing is collected in the first
        ' calendar pass.
        i = 0
        administratorpassflg = False

        '経済指標有効発表確認（通知国、重要度から確認する）
        fileName = apppath & "\経済指標通知国（通貨コード）および重要度.txt"
        If Dir(fileName) <> "" Then
            fileNum = FreeFile()
            FileOpen(fileNum, fileName, OpenMode.Input, OpenAccess.Read)
            Do While Not EOF(fileNum)
                line_data = LineInput(fileNum)
                token(line_data, ",", item, itempoint)
                ' A watch line needs a currency code and a numeric importance, otherwise it is
                ' ignored.
                If item(1) <> "" And IsNumeric(item(2)) = True Then
                    i += 1
                    ' countryname and importance are parallel arrays filled from index 1, so entry
                    ' g pairs a currency code with its minimum importance.
                    countryname(i) = item(1)
                    importance(i) = item(2)
                End If
            Loop
            FileClose(fileNum)
        Else
            ' With no settings file, only USD releases of importance 2 or more are watched.
            i = 1
            ' Example: with this default, a USD line of importance 3 passes because "2" <= "3",
            ' while importance 1 fails.
            countryname(i) = "USD"
            importance(i) = "2"
        End If

        ' The calendar is read in full by two separate passes. Neither pass changes it, and the
        ' sorted output goes to a different file.
        fileName = apppath & "\経済指標発表カレンダー.txt"
        If Dir(fileName) <> "" Then
            fileNum = FreeFile()
            FileOpen(fileNum, fileName, OpenMode.Input, OpenAccess.Read)
            Do While Not EOF(fileNum)
                line_data = LineInput(fileNum)
                ' Reset for each line, so a rejection never carries over to the next line.
                noticeableflg = True
                ' Fields are cleared before each parse, so no value from the previous line is
                ' tested if token leaves a field unset.
                item(1) = ""
                item(2) = ""
                item(3) = ""
                item(4) = ""
                item(5) = ""
                item(6) = ""
                item(7) = ""
                item(8) = ""
                item(9) = ""
                token(line_data, ",", item, itempoint)

                '有効月の動的判定
                If IsNumeric(item(7)) = True And ((item(7) >= "1" And item(7) <= "7") Or (item(7) >= "21" And item(7) <= "23")) Then
                    If item(7) >= "21" And item(7) <= "23" Then
                        If item(7) = "21" Then
                            ' Codes 21 to 23 stand for a group of weekdays, with Sunday = 1. 21
                            ' allows Monday to Friday (2-6), 22 allows only Saturday and Sunday,
                            ' and 23 allows Tuesday to Saturday (3-7).
                            If Weekday(Now) < 2 Or Weekday(Now) > 6 Then
                                ' Example: code 21 on a Saturday, where Weekday(Now) is 7, clears
                                ' the flag.
                                noticeableflg = False
                            End If
                        ElseIf item(7) = "22" Then
                            If Weekday(Now) >= 2 And Weekday(Now) <= 6 Then
                                noticeableflg = False
                            End If
                        ElseIf item(7) = "23" Then
                            If Weekday(Now) < 3 Or Weekday(Now) > 7 Then
                                noticeableflg = False
                            End If
                        End If
                        ' Once the day group has passed, the code is replaced by today's weekday,
                        ' so the week-of-month check below tests today itself.
                        item(7) = Weekday(Now)
                    End If

                    '日が異なれば、現在登録を表示しない
                    If IsNumeric(item(8)) = True And item(8) >= "1" And item(8) <= "5" Then
                        ' getDateWeekNum receives the year, month, weekday and ordinal, and its
                        ' result is compared with Today. Example: item(7) "2" and item(8) "3" keep
                        ' the line only when today is the date it gives for the third Monday.
                        If getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), item(8)) <> Today Then
                            noticeableflg = False
                        End If
                    Else
                        ' With no valid week ordinal, the line matches if today is the 1st to 5th
                        ' occurrence of that weekday in the current month.
                        If getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "1") <> Today AndAlso
                            getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "2") <> Today AndAlso
                            getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "3") <> Today AndAlso
                            getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "4") <> Today AndAlso
                            getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "5") <> Today Then
                            ' Example: item(7) "6" with item(8) blank keeps the line on any Friday
                            ' of the month.
                            noticeableflg = False
                        End If
                    End If

                    ' The month rule is skipped once an earlier rule has failed, since the line is
                    ' already rejected.
                    If noticeableflg = True Then
                        '有効月の動的判定
                        If IsNumeric(item(9)) = True And ((Val(item(9)) >= 1 And Val(item(9)) <= 12) Or (Val(item(9)) >= 21 And Val(item(9)) <= 26)) Then
                            If Val(item(9)) >= 21 Then
                                '月が３区分の中に含まれなければ、新表示しない
                                If CInt(Format(Now, "MM")) Mod (CInt(item(9)) - 20) <> 0 Then
                                    noticeableflg = False
                                End If
                            Else
                                '現在月と異なれば、現在登録を表示しない
                                If CInt(Format(Now, "MM")) <> CInt(item(9)) Then
                                    noticeableflg = False
                                End If
                            End If
                        End If
                    End If
                End If

                ' Watch entries are tried in order. Each collecting branch ends in Exit For, so
                ' the first entry that matches the currency and importance decides what happens to
                ' the line.
                For g = 1 To i
                    ' Importance is compared as text against the watched minimum, which orders
                    ' correctly only for single-digit values.
                    If IsDate(item(1)) = True And IsDate(item(2)) = True And countryname(g) = item(4) And importance(g) <= item(3) And item(5) <> "" And noticeableflg = True Then
                        '当日で対象時刻（９時台までは前日を含める）の場合は通知する
                        If Format(CDate(item(1)), "yyyy/MM/dd") = Format(Today(), "yyyy/MM/dd") And Format(CDate(item(2)), "HH") >= "00" And Format(CDate(item(2)), "HH") <= "23" Then
                            ' The hour test admits every hour, so any of today's lines goes to the
                            ' first queue and also to the all-list. Example: a line for today at
                            ' 21:30 is queued.
                            noticecount = noticecount + 1
                            noticedate(noticecount) = CDate(item(1) & " " & item(2))
                            noticeimportance(noticecount) = item(3)
                            noticevoice(noticecount) = item(5)
                            noticecountry(noticecount) = item(4)
                            noticetime(noticecount) = item(6)
                            ' Each new first-queue entry starts with its skip flag cleared.
                            noticeskip(noticecount) = False
                            noticecountall = noticecountall + 1
                            noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
                            noticevoiceall(noticecountall) = item(5)
                            ' The notice arrays start at 1, but data starts at 0, so each line is
                            ' stored at count minus 1.
                            data(noticecountall - 1) = line_data
                            ' Exit For stops a line that matches several watched entries from
                            ' being queued more than once.
                            Exit For
                        ElseIf Format(CDate(item(1)), "yyyy/MM/dd") = Format(Today().AddDays(1), "yyyy/MM/dd") And Format(CDate(item(2)), "HH") >= "00" And Format(CDate(item(2)), "HH") <= "09" Then
                            ' Tomorrow's lines from 00:00 to 09:59 are queued together with
                            ' today's. Example: tomorrow at 08:30 is queued, while tomorrow at
                            ' 10:00 falls through to the Else branch.
                            noticecount = noticecount + 1
                            noticedate(noticecount) = CDate(item(1) & " " & item(2))
                            noticeimportance(noticecount) = item(3)
                            noticevoice(noticecount) = item(5)
                            noticecountry(noticecount) = item(4)
                            noticetime(noticecount) = item(6)
                            noticeskip(noticecount) = False
                            noticecountall = noticecountall + 1
                            noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
                            noticevoiceall(noticecountall) = item(5)
                            data(noticecountall - 1) = line_data
                            Exit For
                        Else
                            ' This compares zero-padded yyyy/MM/dd strings, so text order matches
                            ' date order. Today's and future lines are written to the file without
                            ' being announced.
                            If Format(CDate(item(1)), "yyyy/MM/dd") >= Format(Today(), "yyyy/MM/dd") Then
                                noticecountall = noticecountall + 1
                                noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
                                noticevoiceall(noticecountall) = item(5)
                                data(noticecountall - 1) = line_data
                            Else
                                ' Past releases are kept in the output file only when newid is -1.
                                If newid = -1 Then
                                    ' Any other newid drops past lines entirely, so they are
                                    ' absent from the rewritten file.
                                    noticecountall = noticecountall + 1
                                    noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
                                    noticevoiceall(noticecountall) = item(5)
                                    data(noticecountall - 1) = line_data
                                End If
                            End If
                            ' This Exit For also runs when a past line is dropped, so later watch
                            ' entries are not tried for it.
                            Exit For

                        End If
                    End If
                Next
            Loop
            FileClose(fileNum)
        End If

        'ORG,BODYの通知限定の追加
        fileName = apppath & "\経済指標発表カレンダー.txt"
        ' The second pass repeats the first pass's weekday, week-ordinal and month rules line for
        ' line, so a change to those rules has to be made in both loops.
        If Dir(fileName) <> "" Then
            fileNum = FreeFile()
            FileOpen(fileNum, fileName, OpenMode.Input, OpenAccess.Read)
            Do While Not EOF(fileNum)
                line_data = LineInput(fileNum)
                noticeableflg = True
                item(1) = ""
                item(2) = ""
                item(3) = ""
                item(4) = ""
                item(5) = ""
                item(6) = ""
                item(7) = ""
                item(8) = ""
                item(9) = ""
                token(line_data, ",", item, itempoint)

                '有効月の動的判定
                If IsNumeric(item(7)) = True And ((item(7) >= "1" And item(7) <= "7") Or (item(7) >= "21" And item(7) <= "23")) Then
                    If item(7) >= "21" And item(7) <= "23" Then
                        If item(7) = "21" Then
                            If Weekday(Now) < 2 Or Weekday(Now) > 6 Then
                                noticeableflg = False
                            End If
                        ElseIf item(7) = "22" Then
                            If Weekday(Now) >= 2 And Weekday(Now) <= 6 Then
                                noticeableflg = False
                            End If
                        ElseIf item(7) = "23" Then
                            If Weekday(Now) < 3 Or Weekday(Now) > 7 Then
                                noticeableflg = False
                            End If
                        End If
                        item(7) = Weekday(Now)
                    End If

                    '日が異なれば、現在登録を表示しない
                    If IsNumeric(item(8)) = True And item(8) >= "1" And item(8) <= "5" Then
                        If getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), item(8)) <> Today Then
                            noticeableflg = False
                        End If
                    Else
                        If getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "1") <> Today AndAlso
                            getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "2") <> Today AndAlso
                            getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "3") <> Today AndAlso
                            getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "4") <> Today AndAlso
                            getDateWeekNum(Format(Now, "yyyy"), Format(Now, "MM"), item(7), "5") <> Today Then
                            noticeableflg = False
                        End If
                    End If

                    If noticeableflg = True Then
                        '有効月の動的判定
                        If IsNumeric(item(9)) = True And ((Val(item(9)) >= 1 And Val(item(9)) <= 12) Or (Val(item(9)) >= 21 And Val(item(9)) <= 26)) Then
                            If Val(item(9)) >= 21 Then
                                '月が３区分の中に含まれなければ、新表示しない
                                If CInt(Format(Now, "MM")) Mod (CInt(item(9)) - 20) <> 0 Then
                                    noticeableflg = False
                                End If
                            Else
                                '現在月と異なれば、現在登録を表示しない
                                If CInt(Format(Now, "MM")) <> CInt(item(9)) Then
                                    noticeableflg = False
                                End If
                            End If
                        End If
                    End If
                End If

                ' ORG and BODY lines go to the second queue. They are not checked against the
                ' watched currency list or its importance.
                If IsDate(item(1)) = True And IsDate(item(2)) = True And (item(4) = "ORG" Or item(4) = "BODY") And item(5) <> "" And noticeableflg = True Then
                    '当日で対象時刻（９時台までは前日を含める）の場合は通知する
                    '無作為日時のため、条件から外した。->また、作為が必要なので１行上に追加する
                    If (Format(CDate(item(1)), "yyyy/MM/dd") = Format(Today(), "yyyy/MM/dd") Or Format(CDate(item(1)), "yyyy/MM/dd") = "2000/01/01") And Format(CDate(item(2)), "HH") >= "00" And Format(CDate(item(2)), "HH") <= "23" Then
                        ' Date 2000/01/01 works as every day. Such a line passes the today test on
                        ' any date, and its queued time is today's date joined to item(2).
                        ' Example: "2000/01/01,11:00:00" becomes today at 11:00.
                        noticecount2 = noticecount2 + 1
                        If Format(CDate(item(1)), "yyyy/MM/dd") = "2000/01/01" Then
                            noticedate2(noticecount2) = CDate(Format(Today(), "yyyy/MM/dd") & " " & item(2))
                        Else
                            noticedate2(noticecount2) = CDate(item(1) & " " & item(2))
                        End If
                        noticevoice2(noticecount2) = item(5)
                        noticecountry2(noticecount2) = item(4)
                        noticetime2(noticecount2) = item(6)
                        noticeskip2(noticecount2) = False
                        noticecountall = noticecountall + 1
                        If Format(CDate(item(1)), "yyyy/MM/dd") = "2000/01/01" Then
                            noticedateall(noticecountall) = CDate(Format(Today(), "yyyy/MM/dd") & " " & item(2))
                        Else
                            noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
                        End If
                        noticevoiceall(noticecountall) = item(5)
                        data(noticecountall - 1) = line_data
                    ElseIf (Format(CDate(item(1)), "yyyy/MM/dd") = Format(Today().AddDays(1), "yyyy/MM/dd") Or Format(CDate(item(1)), "yyyy/MM/dd") = "2000/01/01") And Format(CDate(item(2)), "HH") >= "00" And Format(CDate(item(2)), "HH") <= "09" Then
                        noticecount2 = noticecount2 + 1
                        If Format(CDate(item(1)), "yyyy/MM/dd") = "2000/01/01" Then
                            noticedate2(noticecount2) = CDate(Format(Today(), "yyyy/MM/dd") & " " & item(2))
                        Else
                            noticedate2(noticecount2) = CDate(item(1) & " " & item(2))
                        End If
                        noticevoice2(noticecount2) = item(5)
                        noticecountry2(noticecount2) = item(4)
                        noticetime2(noticecount2) = item(6)
                        noticeskip2(noticecount2) = False
                        noticecountall = noticecountall + 1
                        If Format(CDate(item(1)), "yyyy/MM/dd") = "2000/01/01" Then
                            noticedateall(noticecountall) = CDate(Format(Today(), "yyyy/MM/dd") & " " & item(2))
                        Else
                            noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
                        End If
                        noticevoiceall(noticecountall) = item(5)
                        data(noticecountall - 1) = line_data
                    Else
                        ' A 2000/01/01 line never reaches here, since the first branch always
                        ' takes it. Other future lines go to the all-list only, and past ones need
                        ' newid -1.
                        If Format(CDate(item(1)), "yyyy/MM/dd") >= Format(Today(), "yyyy/MM/dd") Then
                            noticecountall = noticecountall + 1
                            noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
                            noticevoiceall(noticecountall) = item(5)
                            data(noticecountall - 1) = line_data
                        Else
                            If newid = -1 Then
                                noticecountall = noticecountall + 1
                                noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
                                noticevoiceall(noticecountall) = item(5)
                                data(noticecountall - 1) = line_data
                            End If
                        End If
                    End If
                End If
            Loop
            FileClose(fileNum)
        End If

        '弊社だけ通知する（試供品用）「日銀」
        For j = 1 To noticecount
            ' Only first-queue entries are scanned, so 日銀 in an ORG or BODY line does not set the
            ' flag. An itempoint above 1 is taken to mean the text was split at that word.
            token(noticevoice(j), "日銀", item, itempoint)
            If itempoint > 1 Then
                administratorpassflg = True
                Exit For
            End If
        Next

        ' The fixed line is parsed with the same token call as calendar lines and appended once,
        ' to the second queue and to the all-list.
        If administratorpasscheck = True And administratorpassflg = True Then
            line_data = "2000/01/01,11:00:00,1,BODY,金融政策決定会合の結果発表日です。為替、株価の変動に注意してください。,146"
            item(1) = ""
            item(2) = ""
            item(3) = ""
            item(4) = ""
            item(5) = ""
            item(6) = ""
            item(7) = ""
            item(8) = ""
            item(9) = ""
            token(line_data, ",", item, itempoint)
            noticecount2 = noticecount2 + 1
            ' Here the date is not swapped for today, so this entry keeps 2000/01/01 11:00 as its
            ' queued time.
            noticedate2(noticecount2) = CDate(item(1) & " " & item(2))
            noticevoice2(noticecount2) = item(5)
            noticecountry2(noticecount2) = item(4)
            noticetime2(noticecount2) = item(6)
            noticeskip2(noticecount2) = False
            noticecountall = noticecountall + 1
            noticedateall(noticecountall) = CDate(item(1) & " " & item(2))
            noticevoiceall(noticecountall) = item(5)
            ' The raw line, dated 2000/01/01, is what reaches the output file. After sorting, it
            ' comes before lines dated in later years.
            data(noticecountall - 1) = line_data
        End If

        ' The file is rewritten only for newid -1, 0 or 1, and only when at least one line was
        ' collected.
        If (newid = 1 Or newid = 0 Or newid = -1) And noticecountall >= 1 Then
            ' Trimming to the filled count keeps the unused empty slots out of the sort and the
            ' loop below.
            ReDim Preserve data(noticecountall - 1)
            ' Lines begin with the release date, so this case-insensitive ordinal sort orders them
            ' by date when dates are written yyyy/MM/dd.
            Array.Sort(data, comparer)

            ' The calendar file is closed by now, so FreeFile can hand out a number again.
            fileNum = FreeFile()
            fileName = apppath & "\有効経済指標発表カレンダー.txt"
            ' OpenMode.Output replaces the previous file each time.
            FileOpen(fileNum, fileName, OpenMode.Output, OpenAccess.Write)
            ' The header row is written first, and its column names are the calendar fields 1 to 9
            ' in order.
            line_data = "経済指標発表日,経済指標発表時刻,重要度,経済指標通知国（通貨コード）,主要経済指標等（音声データの内容）,個別通知時刻（何分前に通知するか）,通知曜日,第何曜日,有効月"
            PrintLine(fileNum, line_data)
            ' After the ReDim, data holds exactly noticecountall entries, indexed from 0.
            For j = 0 To noticecountall - 1
                line_data = data(j)
                ' Empty entries are skipped, so the file holds only the header and the collected
                ' lines.
                If line_data <> "" Then
                    PrintLine(fileNum, line_data)
                End If
            Next
            FileClose(fileNum)
        End If

    End Sub

End Class
