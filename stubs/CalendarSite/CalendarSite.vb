' Stand-in for the two calendar web sites that the program downloads from, which this machine
' cannot reach: a small HTTP server on 127.0.0.1 that answers from a data file of release events.
' Usage: mono CalendarSite.exe port [data file]   (default: calendar-sample.txt beside the .exe)
' The data file (UTF-8) holds one event a line:
'   yyyy/MM/dd,HH:mm,importance,currency code,country name,name[,COMP[,MON]]
' where a time may be 24:00 or later for after midnight. Other lines are ignored. The file is read
' again for each request.
'   site 1: …keizai_calendar_all_yyyyMM.xml → the month's events as XML (UTF-8); 404 when it has none
'   site 2: …/nomurajoy/?y=yyyy&m=MM&d=1&type=month → the month's events as HTML rows (Shift_JIS)
' Any other path answers 404.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Public Module CalendarSite

    Public Sub Main(ByVal args() As String)
        Dim dataFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "calendar-sample.txt")
        If args.Length > 1 Then dataFile = args(1)
        Start(CInt(args(0)), dataFile)
        Console.WriteLine("CalendarSite: http://127.0.0.1:" & args(0) & "/ " & dataFile)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Listens on 127.0.0.1:port and answers on a background thread until Stop.</summary>
    Public Function Start(ByVal port As Integer, ByVal dataFile As String) As HttpListener
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim worker As New Threading.Thread(Sub() Serve(listener, dataFile))
        worker.IsBackground = True
        worker.Start()
        Return listener
    End Function

    Private Sub Serve(ByVal listener As HttpListener, ByVal dataFile As String)
        Do While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When Not listener.IsListening
                Exit Do
            End Try
            Dim body As Byte() = Answer(context.Request, dataFile)
            If body Is Nothing Then
                context.Response.StatusCode = 404
            Else
                context.Response.ContentLength64 = body.Length
                context.Response.OutputStream.Write(body, 0, body.Length)
            End If
            context.Response.Close()
        Loop
    End Sub

    Private Function Answer(ByVal request As HttpListenerRequest, ByVal dataFile As String) As Byte()
        Dim site1 As Match = Regex.Match(request.Url.AbsolutePath, "keizai_calendar_all_(\d{4})(\d{2})\.xml$")
        If site1.Success Then
            Dim events As List(Of String()) = EventsOf(dataFile, site1.Groups(1).Value, CInt(site1.Groups(2).Value))
            If events.Count = 0 Then Return Nothing
            Return Site1Xml(events)
        End If
        Dim y As String = request.QueryString("y")
        Dim m As String = request.QueryString("m")
        If request.Url.AbsolutePath.EndsWith("/nomurajoy/") And IsNumeric(y) And IsNumeric(m) Then
            Return Site2Html(EventsOf(dataFile, y, CInt(m)))
        End If
        Return Nothing
    End Function

    ''' <summary>The data file's events whose date falls in the month, as their fields.</summary>
    Private Function EventsOf(ByVal dataFile As String, ByVal year As String, ByVal month As Integer) As List(Of String())
        Dim events As New List(Of String())
        Dim prefix As String = year & "/" & Format(month, "00") & "/"
        For Each line As String In File.ReadAllLines(dataFile, Encoding.UTF8)
            Dim fields() As String = line.Split(","c)
            If fields.Length >= 6 AndAlso fields(0).StartsWith(prefix) Then events.Add(fields)
        Next
        Return events
    End Function

    ''' <summary>Field i of an event, or "*" where the site marks an empty column.</summary>
    Private Function FieldOrEmpty(ByVal fields() As String, ByVal i As Integer) As String
        If fields.Length <= i OrElse fields(i) = "" Then Return "*"
        Return fields(i)
    End Function

    Private Function Site1Xml(ByVal events As List(Of String())) As Byte()
        Dim xml As New StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & "<CALENDAR>" & vbLf)
        For i As Integer = 0 To events.Count - 1
            Dim e() As String = events(i)
            xml.Append("<ITEM><NO>" & (i + 1) & "</NO><DATE>" & e(0) & "</DATE><TIME>" & e(1) & "</TIME>" _
                     & "<CUR>" & e(3) & "</CUR><NAME>" & e(5) & "</NAME><COMP>" & FieldOrEmpty(e, 6) & "</COMP>" _
                     & "<MON>" & FieldOrEmpty(e, 7) & "</MON><IMPORTANCE>" & e(2) & "</IMPORTANCE></ITEM>" & vbLf)
        Next
        xml.Append("</CALENDAR>" & vbLf)
        Return Encoding.UTF8.GetBytes(xml.ToString())
    End Function

    Private Function Site2Html(ByVal events As List(Of String())) As Byte()
        Dim html As New StringBuilder("<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=Shift_JIS"">" _
                                    & "<title>経済指標カレンダー</title></head><body><table>" & vbLf)
        For i As Integer = 0 To events.Count - 1
            Dim e() As String = events(i)
            ' The row's class is "tHead" with the importance and an odd/even row letter.
            html.Append("<tr class=""tHead" & e(2) & If(i Mod 2 = 0, "o", "e") & """>" _
                      & "<td class=""date"">" & Mid(e(0), 6) & "</td><td class=""time"">" & e(1) & "</td>" _
                      & "<td class=""area""><span>" & e(3) & "</span><br>" & e(4) & "</td>" _
                      & "<td class=""index"">" & e(5) & "</td></tr>" & vbLf)
        Next
        html.Append("</table></body></html>" & vbLf)
        Return Encoding.GetEncoding("Shift_JIS").GetBytes(html.ToString())
    End Function

End Module
