' A partial Windows Forms class that plays or speaks a one-minute warning for the current
' indicator, downloads web pages and decodes them by their declared or guessed character set, and
' turns HTML into plain text lines. It also reads a month ID that triggers a calendar refetch, and
' lets the user pick, load and drive an agent character file. GetoHttp hands its result back
' through the shared ObjWebResponse and oHttpStatus values, not a return value. Economicagentload,
' set only by Agent_init, decides whether Agent_Speak and the speech fallbacks act. The file
' dialog reports a chosen file only through CommonDialogFileOk, which the FileOk handler sets.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.IO
Imports AgentObjects
Partial Public Class EconomicInd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Agent_Command_Click reads this button's Text to pick its action: "停止" stops playback and
    ''' "検索" opens the character file dialog.
    ''' </summary>
    Public WithEvents Agent_Command As System.Windows.Forms.Button

    ''' <summary>
    ''' A right click with Ctrl and Shift held previews the one-minute warning for NowVoice. Any
    ''' other click, including a right click without both keys, only stops the current sound.
    ''' </summary>
    Private Sub CheckTime3_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckTime3.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Right Then
            My.Computer.Audio.Stop()    '//////再生停止 
        Else
            '///マウスの右ボタンが押された場合
            If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then      '///ControlキーとShiftキーが押されている時
                ' An empty NowVoice skips every file lookup and plays the built-in resource sound.
                If NowVoice <> "" Then
                    ' Sets the FixChar and IndexVoice values that the first branch uses to build
                    ' three file names.
                    Call FixCharIndexVoice(NowVoice)
                    ' Dir returns an empty string when the path does not exist, so each branch
                    ' needs all of its wav files present. The branches are tried in order, and the
                    ' first one that matches is the only one that plays.
                    If ThreadSwitch And Not (NowVoice2Switch) And Dir(apppath & "\Voice\" & FixChar & ".wav") <> "" And Dir(apppath & "\Voice\" & IndexVoice & ".wav") <> "" And Dir(apppath & "\Voice\" & "発表時刻の１分前です。.wav") <> "" Then
                        ' Threaded three-part playback: the FixChar clip, the IndexVoice clip,
                        ' then the generic warning clip.
                        Call PreThredVoice(apppath & "\Voice\" & FixChar & ".wav", apppath & "\Voice\" & IndexVoice & ".wav", apppath & "\Voice\" & "発表時刻の１分前です。.wav")
                    ElseIf ThreadSwitch And Not (NowVoice2Switch) And Dir(apppath & "\Voice\" & NowVoice & ".wav") <> "" And Dir(apppath & "\Voice\" & "発表時刻の１分前です。.wav") <> "" Then
                        ' An empty string takes the place of the first part, so only the NowVoice
                        ' clip and the warning clip are passed.
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", apppath & "\Voice\" & "発表時刻の１分前です。.wav")
                    ElseIf ThreadSwitch And NowVoice2Switch And Not (BodyOnly) And Dir(apppath & "\Voice\" & NowVoice & ".wav") <> "" And Dir(apppath & "\Voice\" & "時刻の１分前です。.wav") <> "" Then
                        ' With NowVoice2Switch set, the shorter "時刻の１分前です。" clip follows the
                        ' NowVoice clip, unless BodyOnly is set.
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", apppath & "\Voice\" & "時刻の１分前です。.wav")
                    ElseIf ThreadSwitch And NowVoice2Switch And BodyOnly And Dir(apppath & "\Voice\" & NowVoice & ".wav") <> "" Then
                        ' BodyOnly passes an empty last part, so only the NowVoice clip is given.
                        Call PreThredVoice("", apppath & "\Voice\" & NowVoice & ".wav", "")
                    ElseIf Dir(apppath & "\Voice\" & NowVoice & "の発表時刻１分前です。.wav") <> "" Then
                        ' These branches play one pre-recorded file that already holds the whole
                        ' sentence. They run when threading is off or the part files are missing.
                        My.Computer.Audio.Play(apppath & "\Voice\" & NowVoice & "の発表時刻１分前です。.wav", AudioPlayMode.Background)
                    ElseIf Dir(apppath & "\Voice\" & NowVoice & "時刻の１分前です。.wav") <> "" Then
                        ' The same single-file fallback, using the other sentence ending.
                        My.Computer.Audio.Play(apppath & "\Voice\" & NowVoice & "時刻の１分前です。.wav", AudioPlayMode.Background)
                    Else
                        ' With no matching file, speech needs NowVoice2Switch and a loaded agent.
                        ' Every other case falls back to the embedded resource sound.
                        If NowVoice2Switch Then
                            '####################################################################
                            '#####音声ファイルが無い場合   　　　　　　　　　　　　　　　　 ####
                            '#####品目＋時刻+１分前ですを読み上げ　　　　　　　　　　　　　####
                            '####################################################################
                            '////チェックボックスがONの場合
                            If (BodyOnly) And Economicagentload Then
                                '////品目のみを読み上げ
                                Call Agent_Speak(NowVoice)
                            ElseIf (Not (BodyOnly)) And Economicagentload Then
                                '////品目+時刻+１分前ですを読み上げ
                                Call Agent_Speak(NowVoice & "時刻の１分前です。")
                            Else
                                '//「重要な経済指標の発表時刻１分前です」再生
                                My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻１分前です, AudioPlayMode.Background)
                            End If
                        Else
                            '//「重要な経済指標の発表時刻１分前です」再生
                            My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻１分前です, AudioPlayMode.Background)
                        End If
                    End If
                Else
                    '//「重要な経済指標の発表時刻１分前です」再生
                    My.Computer.Audio.Play(My.Resources.重要な経済指標の発表時刻１分前です, AudioPlayMode.Background)
                End If
            Else
                ' A right click without both Ctrl and Shift only stops playback.
                My.Computer.Audio.Stop()    '//////再生停止 
            End If
        End If
    End Sub

    '****************************************************************
    ' * 機能: HTTPからデータを取得する
    ' * 返値: つつがなく取得できればTrue
    ' * 備考:
    ' ****************************************************************
    Private Sub GetoHttp(ByRef strURI As String, ByRef statusid As String)
        ' Both outputs are reset first. A caller must check oHttpStatus before using
        ' ObjWebResponse, which holds either the page text or the error text.
        oHttpStatus = False
        ObjWebResponse = ""
        Dim GetPostError As String = ""
        'SSL通信を扱うための設定。「TLS 1.2」を扱うための設定
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        '前回のステータスと一致した場合、Trueを返さないで、抜け出す
        If BeforeStatusid = statusid Then
            ' The counter counts consecutive calls that repeat the previous statusid. Any
            ' different statusid resets it to 0.
            SameBeforeStatusidCount += 1
            ' At 10000 repeats the application is asked to exit. There is no Exit Sub in this
            ' branch, so the request below still runs during this call.
            If SameBeforeStatusidCount >= 10000 Then
                Application.Exit()
            ElseIf SameBeforeStatusidCount >= 1000 Then
                ' From 1000 to 9999 consecutive repeats, the call returns without a request,
                ' leaving oHttpStatus False and ObjWebResponse empty.
                Exit Sub
            End If
        Else
            SameBeforeStatusidCount = 0
        End If

        ' Declared outside the Try so the Finally block can close a response that was received
        ' even when reading it fails.
        Dim objhttpRes As HttpWebResponse = Nothing
        Try
            'strURIに対して要求を行うHttpWebRequest作成
            'WebRequestは抽象クラスのため、Createで作成する。
            'Createの戻り値をHttpWebRequestにキャストする
            Dim objhttpReq As HttpWebRequest
            ' A malformed strURI raises UriFormatException here, which the second Catch records.
            objhttpReq = CType(WebRequest.Create(strURI), HttpWebRequest)

            With objhttpReq
                'UserAgentプロパティを設定する
                .UserAgent = "Mozilla/5.0 (Windows NT 10.0; WOW64; Trident/7.0; rv:11.0) like Gecko"
                'Method プロパティを"GET"に設定(データを取得するため)
                .Method = "GET"
                'Cookie情報設定
                .CookieContainer = Cookie
            End With

            ' Counts attempts made, not successes, and is shown zero-padded to seven digits in the
            ' error text.
            GetPostoHttpCount = GetPostoHttpCount + 1
            'サーバからの応答を受信するためのHttpWebResponseを取得する
            objhttpRes = CType(objhttpReq.GetResponse, HttpWebResponse)

            '//文字エンコードを判定
            Dim char_enc As String
            Dim resStream As Stream
            Dim bytes As Byte()
            resStream = objhttpRes.GetResponseStream()
            ' The whole body is buffered first so it can be checked for its encoding and then
            ' decoded from the same bytes.
            bytes = fncWebReadAllBytes(resStream)
            ' A charset declared in the page wins. A byte-level guess is used only when none is
            ' found.
            char_enc = fncWebGetEncodingFromMeta(bytes)
            If char_enc = "" Then
                ' An encoding name that Encoding.GetEncoding does not recognise throws on the
                ' decode below, and the general Catch records it.
                char_enc = fncWebGuessEncoding(bytes)
            End If

            ' A new MemoryStream over the buffered bytes replaces the network stream, which has
            ' already been read to its end.
            resStream = New MemoryStream(bytes)
            ObjWebResponse = (New StreamReader(resStream, System.Text.Encoding.GetEncoding(char_enc))).ReadToEnd()

        Catch webexcp As WebException
            ' Each Catch only builds text. It goes into ObjWebResponse after the Try only if no
            ' body was read.
            GetPostError = "  " & "GetPostカウント:" & Format(GetPostoHttpCount, "0000000") & vbCrLf & _
                                                "  " & "strURI:" & strURI & vbCrLf & _
                                                "  " & "WebExcp:Message - " & webexcp.Message & vbCrLf & _
                                                "  " & "WebExcp:HelpLink - " & webexcp.HelpLink & vbCrLf & _
                                                "  " & "WebExcp:Source - " & webexcp.Source & vbCrLf & _
                                                "  " & "WebExcp:StackTrace - " & webexcp.StackTrace & vbCrLf & _
                                                "  " & "WebExcp:TargetSite - " & webexcp.TargetSite.ToString
        Catch uriexcp As UriFormatException
            GetPostError = "  " & "GetPostカウント:" & Format(GetPostoHttpCount, "0000000") & vbCrLf & _
                                                "  " & "strURI:" & strURI & vbCrLf & _
                                                "  " & "UriExcp:Message - " & uriexcp.Message & vbCrLf & _
                                                "  " & "UriExcp:HelpLink - " & uriexcp.HelpLink & vbCrLf & _
                                                "  " & "UriExcp:Source - " & uriexcp.Source & vbCrLf & _
                                                "  " & "UriExcp:StackTrace - " & uriexcp.StackTrace & vbCrLf & _
                                                "  " & "UriExcp:TargetSite - " & uriexcp.TargetSite.ToString
        Catch excp As Exception
            GetPostError = "  " & "GetPostカウント:" & Format(GetPostoHttpCount, "0000000") & vbCrLf & _
                                                "  " & "strURI:" & strURI & vbCrLf & _
                                                "  " & "Excp:Message - " & excp.Message & vbCrLf & _
                                                "  " & "Excp:HelpLink - " & excp.HelpLink & vbCrLf & _
                                                "  " & "Excp:Source - " & excp.Source & vbCrLf & _
                                                "  " & "Excp:StackTrace - " & excp.StackTrace & vbCrLf & _
                                                "  " & "Excp:TargetSite - " & excp.TargetSite.ToString
        Finally
            ' Closed whether or not the body could be read, so a failure does not hold the connection.
            If objhttpRes IsNot Nothing Then objhttpRes.Close()
        End Try

        ' Recorded only on paths that reach here. An early exit above already has an equal
        ' BeforeStatusid.
        BeforeStatusid = statusid

        ' An empty body counts as failure even without an exception. In that case GetPostError is
        ' also empty, so ObjWebResponse stays "".
        If Len(ObjWebResponse) = 0 Then
            ObjWebResponse = GetPostError
        Else
            oHttpStatus = True
        End If

    End Sub

    ''' <summary>
    ''' Reads the stream to its end into a buffer that doubles as needed, then trims it to the bytes
    ''' actually read. An empty stream gives a zero-length array.
    ''' </summary>
    Private Function fncWebReadAllBytes(ByVal strm As System.IO.Stream) As Byte()
        '４Ｋバイトずつ読む
        Dim bytes As Byte() = New Byte(4095) {}
        Dim idx As Integer = 0
        Dim Rsize As Integer = 0
        ' Each read asks for at most 4096 bytes at offset idx, so the buffer must keep at least
        ' 4096 free bytes past idx.
        Rsize = strm.Read(bytes, idx, 4096)
        While Rsize > 0
            idx += Rsize
            ' Example: the first read fills 4096 bytes, so idx=4096, and 4096+4096 >= 4096 doubles
            ' the buffer to 8192. If the next read brings 4096 more, idx=8192 and it doubles to
            ' 16384.
            If idx + 4096 >= bytes.Length Then
                ' ReDim Preserve keeps the bytes already read, and Length*2-1 is the new upper
                ' bound, which doubles the length.
                ReDim Preserve bytes(bytes.Length * 2 - 1)
            End If
            Rsize = strm.Read(bytes, idx, 4096)
        End While

        '読み込んだサイズにする
        ReDim Preserve bytes(idx - 1)
        ' After the trim to idx-1, the length equals the total bytes read.
        Return bytes
    End Function

    ''' <summary>
    ''' Looks only at the first 1024 bytes, read as ASCII. It returns the HTML charset value, or
    ''' else an XML encoding attribute, or "" when neither is found.
    ''' </summary>
    Private Function fncWebGetEncodingFromMeta(ByVal data As Byte()) As String
        Dim size As Integer = Math.Min(1024, data.Length)
        ' ASCII decoding is enough because the declaration keywords and names are ASCII. Other
        ' bytes cannot form part of a match.
        Dim headText As String = Encoding.ASCII.GetString(data, 0, size)
        Dim ret As String
        ' Example: "<meta charset=windows-31j>" captures "windows-31j". The letters, digits, "-"
        ' and "_" after "=" are kept.
        Dim m As Match = Regex.Match(headText, "charset\s*=\s*([-_\w]+)", RegexOptions.IgnoreCase)
        If m.Success Then
            ret = m.Result("$1")
            ' Spaces are removed and the name is upper-cased only for the comparison. Example:
            ' "Windows-31J" becomes "Shift_JIS", while an unlisted name such as "utf-8" is
            ' returned as written.
            Select Case UCase(spacealldel(ret))
                Case "WINDOWS-31J", "ISO-2022-CN"
                    ret = "Shift_JIS"
                Case "ENC50229"
                    ret = "Shift_JIS"
            End Select
        Else
            ret = ""
        End If

        ' The XML pattern is tried only when no charset was found, so a page with both uses the
        ' charset.
        If ret = "" Then
            'たぶんXMLならきっとココを通るはず。
            m = Regex.Match(headText, "encoding=""(?<Encoding>.*?)""", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

            If m.Success Then
                ' The lazy group stops at the first closing quote. Example: encoding="EUC-JP"
                ' gives "EUC-JP", which goes through the same alias mapping.
                ret = m.Groups("Encoding").Value
                Select Case UCase(spacealldel(ret))
                    Case "WINDOWS-31J", "ISO-2022-CN"
                        ret = "Shift_JIS"
                    Case "ENC50229"
                        ret = "Shift_JIS"
                End Select
            Else
                ret = ""
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Guesses an encoding by round-tripping: it decodes the first 1024 bytes, re-encodes them, and
    ''' counts how many leading bytes match the original.
    ''' </summary>
    Private Function fncWebGuessEncoding(ByVal data As Byte()) As String
        Dim size As Integer = Math.Min(1024, data.Length)

        ' Holds five slots, 0 to 4, which the loop tries in index order.
        Dim Encodings As String() = New String(4) {}
        Dim bestcompare As Integer = 0
        Dim bestindex As Integer = 0

        ' Tried in this order.
        Encodings(0) = "EUC-JP"
        Encodings(1) = "ISO-2022-JP"
        Encodings(2) = "UTF-8"
        Encodings(3) = "Shift_JIS"
        Encodings(4) = "EUC-JP"

        For i = 0 To Encodings.Length - 1

            Dim enc As Encoding = Encoding.GetEncoding(Encodings(i))

            ' Bytes that an encoding cannot map usually re-encode differently, so the matching
            ' prefix ends at the first such byte.
            Dim str As String = enc.GetString(data, 0, size)
            Dim data2 As Byte() = enc.GetBytes(str)
            ' The score is the length of the matching prefix against the full data, capped by the
            ' re-encoded length.
            Dim compare As Integer = fncWebCompareData(data2, data)
            ' A strict greater-than keeps the earliest candidate on a tie. If every score is 0,
            ' bestindex stays 0 and "EUC-JP" is returned.
            If compare > bestcompare Then
                bestcompare = compare
                bestindex = i
            End If
        Next
        Return Encodings(bestindex)
    End Function

    ''' <summary>
    ''' Returns the index of the first differing byte, or the shorter length when one array is a
    ''' prefix of the other. Example: {1,2,3} and {1,2,9} give 2.
    ''' </summary>
    Private Function fncWebCompareData(ByVal b1 As Byte(), ByVal b2 As Byte()) As Integer
        Dim minlength As Integer = Math.Min(b1.Length, b2.Length)
        For i As Integer = 0 To minlength - 1
            If b1(i) <> b2(i) Then
                Return i
            End If
        Next

        Return minlength
    End Function

    '******************************************
    ' *　全てのスペースを削除する
    '******************************************
    Private Function spacealldel(ByRef text As String) As String

        ' Splits on the half-width space and rejoins, then does the same with the full-width
        ' space. Example: "Shift _ JIS" becomes "Shift_JIS". The pieces are read from data(1) to
        ' data(wdt).
        Dim data() As String = New String(1000) {}
        Dim i As Integer
        Dim wdt As Integer
        Dim joined As String

        '///空白を削除
        joined = "" : Call token(text, " ", data, wdt)
        ' The pieces are joined with no separator, so every half-width space disappears.
        For i = 1 To wdt : joined = joined & data(i) : Next i

        '全角スペースを削除
        Call token(joined, "　", data, wdt)
        ' Reset before the second join because joined was the input of the second split.
        joined = ""
        For i = 1 To wdt
            joined = joined & data(i)
        Next i
        spacealldel = joined
    End Function

    '****************************************************************
    ' * 機能: Http形式のtextを指定文字列で分割する
    ' * 返値:
    ' * 備考: "<"との間にtextがあった場合　その間のtextを抽出append
    ' *     "&" + "nbsp;"の場合　"nbsp;"を除去
    ' *     "&" + "text"の場合　textをappend
    ' ****************************************************************
    Private Function fncFromHtmlToText(ByRef inputdata As String) As String

        ' For each input line, keeps the text that lies after a ">" and before the next "<", with
        ' spaces, tabs and "&" removed. Each line that yields text is written with a trailing
        ' CRLF. Example: "<td>1 2</td>" gives "12".
        Dim i As Integer
        Dim j As Integer       '///move between "<" and ">" tokens
        Dim k As Integer       '///move between ">" and "<" tokens
        Dim l As Integer       '///move & token index
        Dim n As Integer       '///loop count
        Dim o As Integer       '///move & token index
        Dim wdt As Integer
        Dim linetext As String
        Dim piecetext As String
        Dim data(100000) As String
        Dim firstdata(1000) As String
        Dim seconddata(1000) As String
        Dim thirddata(1000) As String

        ' Splitting on LF alone leaves any CR at line ends. Those CRs are kept in the text that
        ' lies outside the tags.
        fncFromHtmlToText = "" : Call token(inputdata, vbLf, data, wdt)
        For i = 1 To wdt
            linetext = ""
            '///"<"、">"に囲まれた文字を抽出  firstdataにはtoken">"、seconddataにはtoken"<"　
            '///between "<" and ">" tokens
            Call token(data(i), ">", firstdata, j)
            ' Each piece split at ">" runs from after one ">" to the next. Only seconddata(1), the
            ' part before its first "<", is kept, so tag bodies are dropped.
            For o = 1 To j
                '///between ">" and "<" tokens
                Call token(firstdata(o), "<", seconddata, k)
                '///between "&" tokens
                Call token(fncchardel(spacealldel(seconddata(1)), vbTab), "&", thirddata, l)
                ' Half-width spaces, full-width spaces and tabs are removed before the "&" split,
                ' so words inside a cell are joined with no gap.
                piecetext = ""
                For n = 1 To l
                    ' Only a leading "nbsp;" is dropped. Other entity names stay in the output
                    ' without their "&". Example: "1&nbsp;000" gives "1000".
                    If Mid(thirddata(n), 1, 5) = "nbsp;" Then
                        If Len(thirddata(n)) > 5 Then piecetext = piecetext & Mid(thirddata(n), 6, Len(thirddata(n)) - 5)
                    Else
                        piecetext = piecetext & thirddata(n)
                    End If
                Next n
                '///分割した文字を連結
                linetext = linetext & piecetext
            Next o
            ' Lines with only markup, or only blanks, add nothing, so there are no empty output
            ' lines.
            If linetext <> "" Then fncFromHtmlToText = fncFromHtmlToText & linetext & vbCrLf
        Next i
    End Function

    ''' <summary>
    ''' Maps a three-letter currency code to a Japanese country or region name. Any code not listed
    ''' is returned unchanged. Example: "EUR" gives "ユーロ" and "XYZ" stays "XYZ".
    ''' </summary>
    Private Function fnccountry(ByRef country As String) As String

        ' Starts with the input so that an unlisted code falls through. The checks are independent
        ' and at most one can match.
        fnccountry = country
        If country = "USD" Then fnccountry = "米国"
        If country = "CNY" Then fnccountry = "中国"
        If country = "GBP" Then fnccountry = "英国"
        If country = "JPY" Then fnccountry = "日本"
        If country = "AUD" Then fnccountry = "オーストラリア"
        If country = "FRF" Then fnccountry = "フランス"
        If country = "DEM" Then fnccountry = "ドイツ"
        If country = "EUR" Then fnccountry = "ユーロ"
        If country = "NZD" Then fnccountry = "ニュージーランド"
        If country = "CHF" Then fnccountry = "スイス"
        If country = "BRL" Then fnccountry = "ブラジル"
        If country = "CAD" Then fnccountry = "カナダ"
        If country = "INR" Then fnccountry = "インド"
        If country = "HKD" Then fnccountry = "香港"
        If country = "SGD" Then fnccountry = "シンガポール"
        If country = "ZAR" Then fnccountry = "南アフリカ"
        If country = "RUB" Then fnccountry = "ロシア"
    End Function


    '******************************************
    ' *　全ての指定文字を削除する
    '******************************************
    Private Function fncchardel(ByRef text As String, ByRef delchar As String) As String
        ' The pieces are read from data(1) to data(wdt) and joined with nothing between them.
        Dim data(1000) As String
        Dim i As Integer
        Dim wdt As Integer
        fncchardel = ""
        ' Joining the pieces split at delchar removes every occurrence of it.
        Call token(text, delchar, data, wdt)
        For i = 1 To wdt
            fncchardel = fncchardel & data(i)
        Next i
    End Function

    '****************************************************
    '///月ーID対応
    '****************************************************
    Private Sub Notice_Time_Label_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Notice_Time_Label.MouseDown
        '///マウスの右ボタンが押された場合
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Only a right click with both Ctrl and Shift held opens the month-ID prompt. Other
            ' clicks do nothing here.
            If Control.ModifierKeys = (Keys.Control Or Keys.Shift) Then      '///ControlキーとShiftキーが押されている時
                Dim monthid As String
                ' The default answer is "2". Cancelling returns "", which the check below ignores.
                monthid = InputBox("取得する経済指標月のＩＤを入力してください。" & vbCrLf & vbCrLf & _
                             "例１）0場合、今月(0)のみ" & vbCrLf & _
                             "例２）1の場合、今月(0)、来月(1)" & vbCrLf & _
                             "例３）-2の場合、先々月(-2)、先月(-1)、今月(0)" & vbCrLf & _
                             "例４）999の場合、全区間再取得" & vbCrLf & _
                             "例５）-999の場合、有効経済指標発表再作成" & vbCrLf & _
                             "例６）絶対値が2000以上の場合、野村ネット", "重要経済指標発表通知", "2")
                ' CInt rounds a fractional entry to even. Example: "1.5" and "2.5" both become 2.
                If monthid <> "" And IsNumeric(monthid) Then
                    Dim rangeerror As Boolean
                    Dim siteid As Integer
                    '////野村ネットダウンロード指定か確認
                    If CInt(monthid) >= 2000 Then
                        ' An absolute value of 2000 or more selects site 2 and removes the 2000
                        ' offset. Example: 2001 becomes month 1 on site 2, and -2003 becomes -3.
                        siteid = 2
                        monthid = CStr(CInt(monthid) - 2000)
                    ElseIf CInt(monthid) <= -2000 Then
                        ' Adding 2000 keeps the sign. Example: -2999 becomes -999 on site 2.
                        monthid = CStr(CInt(monthid) + 2000)
                        siteid = 2
                    Else
                        siteid = 1
                    End If
                    ' Only the range checks below set rangeerror. The 999 and -999 values bypass
                    ' them.
                    rangeerror = False
                    ' -999 fetches nothing, but it still reaches the date rebuild below with -1.
                    If CInt(monthid) <> -999 Then
                        ' 999 skips the range check and passes 999 straight to GetEconomicInd.
                        If CInt(monthid) = 999 Then
                            Call GetEconomicInd(CInt(monthid), siteid)
                        Else
                            ' The allowed ranges are -12 to 2 for site 1 and -24 to 1 for site 2.
                            If (CInt(monthid) > 2 Or CInt(monthid) < -12) And siteid = 1 Then
                                MsgBox("指定できる範囲は－１２～２までです。", MsgBoxStyle.Exclamation, "重要経済指標発表通知")
                                rangeerror = True
                            ElseIf (CInt(monthid) > 1 Or CInt(monthid) < -24) And siteid = 2 Then
                                MsgBox("指定できる範囲は－２４～１までです。", MsgBoxStyle.Exclamation, "重要経済指標発表通知")
                                rangeerror = True
                            Else
                                Call GetEconomicInd(CInt(monthid), siteid)
                            End If
                        End If
                    End If
                    ' Out-of-range values skip both the date rebuild and the success message.
                    ' Example: 5 on site 1 only shows the range warning.
                    If rangeerror = False Then
                        If CInt(monthid) = 999 Then
                            ' 999 and every negative month rebuild with -1, and months 0 or above
                            ' rebuild with 1.
                            Call EconomicInd_Date(-1)
                        ElseIf CInt(monthid) >= 0 Then
                            Call EconomicInd_Date(1)
                        Else
                            Call EconomicInd_Date(-1)
                        End If
                        MsgBox("最新の経済指標発表カレンダーを取得しました。", MsgBoxStyle.Exclamation, "重要経済指標発表通知")
                    End If
                End If
            End If
        End If
    End Sub

    '******************************************
    ' * Agent検索ボタンが押されたとき
    '******************************************
    Private Sub Agent_Command_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent_Command.Click
        ' The button's Text acts as a two-state switch. Any other Text does nothing.
        Dim i As Integer
        Dim wdt As Integer
        Dim data1(100) As String
        Dim data2(100) As String
        If Agent_Command.Text = "停止" Then
            My.Computer.Audio.Stop()    '//////再生停止 
            Agent_Command.Text = "検索"
            Agent_Command.ForeColor = System.Drawing.SystemColors.ControlText
        ElseIf Agent_Command.Text = "検索" Then
            Dim basepath As String
            ' Cleared before the dialog opens, so a cancel leaves it False. Only the FileOk
            ' handler sets it to True.
            CommonDialogFileOk = False              '///初期化
            OpenFileDialog1.Filter = "エージェントキャラクタファイル|*.acs"
            OpenFileDialog1.Title = "エージェントキャラクタファイル"
            OpenFileDialog1.Multiselect = False

            '///フォルダー名とファイル名を取得
            Call token(AgentFullPath, IO.Path.DirectorySeparatorChar, data1, wdt)
            '///フォルダー名+区切り文字の文字列を生成
            basepath = ""
            ' Rejoins every piece except the last one, each followed by the separator. Example:
            ' "C:\a\m.acs" gives "C:\a\" as the folder and "m.acs" as the file.
            For i = 1 To wdt - 1
                basepath = basepath & data1(i) & IO.Path.DirectorySeparatorChar
            Next i

            OpenFileDialog1.InitialDirectory = basepath
            '///存在するファイル名であること！
            If basepath <> "" Then
                ' The file name is prefilled only when a folder was found.
                OpenFileDialog1.FileName = data1(wdt)
            Else
                OpenFileDialog1.FileName = ""
            End If
            ' ShowDialog's result is not read. The choice is detected through CommonDialogFileOk
            ' instead.
            OpenFileDialog1.ShowDialog()   '//ファイル名選択

            If CommonDialogFileOk = True Then
                Call token(OpenFileDialog1.FileName, IO.Path.DirectorySeparatorChar, data1, wdt)
                ' The text box shows the part of the file name before its first ".". Example:
                ' "merlin.v2.acs" shows "merlin".
                Call token(data1(wdt), ".", data2, wdt)
                Agent_Text.Text = data2(1)
                AgentFullPath = OpenFileDialog1.FileName
                If Economicagentload Then
                    ' The character loaded under "Agentid" is unloaded before Agent_init loads the
                    ' new file under the same ID.
                    Economic_Agent.Characters.Unload("Agentid")
                End If
                Call Agent_init()
            End If
        End If


    End Sub

    '******************************************
    ' *　ファイル名(txt)が入力されたとき
    ' *　ファイルオープン
    '******************************************
    Private Sub Agent_Text_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent_Text.Leave
        ' Whatever was typed into the box is replaced by the name taken from AgentFullPath, and
        ' the character is then reloaded from that same path.
        Dim data1(100) As String
        Dim data2(100) As String
        Dim wdt As Integer
        Call token(AgentFullPath, IO.Path.DirectorySeparatorChar, data1, wdt)
        ' The last path piece is split at ".", and the box gets the part before the first dot.
        Call token(data1(wdt), ".", data2, wdt)
        Agent_Text.Text = data2(1)
        If Economicagentload Then
            Economic_Agent.Characters.Unload("Agentid")     '/////Agent close
        End If
        Call Agent_init()
    End Sub

    Private Sub Agent_Text_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Agent_Text.DoubleClick

        ' Runs the same pick-and-reload steps as the "検索" branch of Agent_Command_Click.
        Dim i As Integer
        Dim wdt As Integer
        Dim data1(100) As String
        Dim data2(100) As String
        Dim basepath As String
        CommonDialogFileOk = False              '///初期化
        OpenFileDialog1.Filter = "エージェントキャラクタファイル|*.acs"
        OpenFileDialog1.Title = "エージェントキャラクタファイル"
        OpenFileDialog1.Multiselect = False

        '///フォルダー名とファイル名を取得
        Call token(AgentFullPath, IO.Path.DirectorySeparatorChar, data1, wdt)
        '///フォルダー名+区切り文字の文字列を生成
        basepath = ""
        For i = 1 To wdt - 1
            basepath = basepath & data1(i) & IO.Path.DirectorySeparatorChar
        Next i

        OpenFileDialog1.InitialDirectory = basepath
        '///存在するファイル名であること！
        If basepath <> "" Then
            OpenFileDialog1.FileName = data1(wdt)
        Else
            OpenFileDialog1.FileName = ""
        End If
        OpenFileDialog1.ShowDialog()                         '//ファイル名選択

        If CommonDialogFileOk = True Then
            Call token(OpenFileDialog1.FileName, IO.Path.DirectorySeparatorChar, data1, wdt)
            Call token(data1(wdt), ".", data2, wdt)
            Agent_Text.Text = data2(1)

            AgentFullPath = OpenFileDialog1.FileName

            If Economicagentload Then
                Economic_Agent.Characters.Unload("Agentid")
            End If
            Call Agent_init()
        End If
    End Sub

    '******************************************
    ' * エージェントの初期化
    ' * ファイル名(.acsのみ)が存在する場合は 
    ' * ロード  グローバルフラグEconomicagentload=Ture
    ' * ロードに失敗した場合 Economicagentload=false
    '******************************************
    Private Sub Agent_init()
        ' Loads the file named by AgentFullPath as the "Agentid" character. It does this only when
        ' the file exists and its extension is exactly "acs" or "ACS".
        Dim data1(100) As String
        Dim datacount As Integer
        Dim tmppath As String

        ' Cleared first, so a missing file, a non-acs extension or a failed Load leaves the agent
        ' disabled. The flag is set only after Load returns.
        Economicagentload = False
        tmppath = AgentFullPath
        If tmppath <> "" And Dir(tmppath) <> "" Then                                                        '///接続ファイル名が存在するならば
            ' The whole path is split, so the last piece is the extension even if folder names
            ' contain dots. Example: "C:\a.b\m.acs" gives "acs".
            Call token(tmppath, ".", data1, datacount)                                                     '例えば、testfile.acsを"."で(フォルダー,ファイル名,"acs")分離
            ' Mixed-case extensions such as "Acs" are not loaded, so the flag stays False.
            If data1(datacount) = "acs" Or data1(datacount) = "ACS" Then '///拡張子で判断(acs)
                Try
                    ' Any exception from Load is discarded, and the flag stays False.
                    Economic_Agent.Characters.Load("Agentid", tmppath)
                    Economicagentload = True                                                                        '///aganet
                Catch
                End Try
            End If
        End If
    End Sub
    '******************************************
    ' *　エージェントの読み上げ
    '******************************************
    Private Sub Agent_Speak(ByRef Speaktext As String)
        ' Does nothing unless Agent_init has loaded the character. It places the character at the
        ' form's own Left and Top, then shows it, plays Announce, speaks, plays Wave and hides it.
        If Economicagentload Then
            ' The form coordinates are converted to Short for the character's position properties.
            Economic_Agent.Characters.Item("Agentid").Left = CShort(Left)
            Economic_Agent.Characters.Item("Agentid").Top = CShort(Top)
            Economic_Agent.Characters.Item("Agentid").Show()
            Economic_Agent.Characters.Item("Agentid").Play("Announce")
            ' Empty text skips only the speech. The animations and Hide still run.
            If Speaktext <> "" Then
                Economic_Agent.Characters.Item("Agentid").Speak(Speaktext)
            End If
            Economic_Agent.Characters.Item("Agentid").Play("Wave")
            Economic_Agent.Characters.Item("Agentid").Hide()
        End If
    End Sub

    ''' <summary>
    ''' Records that the user confirmed a file, because the dialog callers check this flag and not
    ''' ShowDialog's result.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        CommonDialogFileOk = True
    End Sub
End Class
