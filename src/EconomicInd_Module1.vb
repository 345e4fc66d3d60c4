''' <summary>
''' Provides two helpers: one splits a string at every occurrence of a separator string into a
''' one-based array, and one finds the date of the nth given weekday of a month.
''' </summary>
Module EconomicInd_Module1

    '****************************************************************
    ' * 機能: textをseparatorの位置ごとに分割する
    ' * 返値: data(1)～data(count)に各項目、countに項目数
    ' * 備考: separatorを含まないtextは１項目。data(0)とcountより後ろは変更しない
    ' ****************************************************************
    Public Sub token(ByVal text As String, ByVal separator As String, ByRef data() As String, ByRef count As Integer)
        Dim start As Integer = 1
        Dim found As Integer
        If text Is Nothing Then text = ""
        count = 0
        Do
            found = InStr(start, text, separator, CompareMethod.Binary)
            count = count + 1
            ' The array grows one slot per item, so a caller may pass a small array. For "a,,b"
            ' with ",", data(1) to data(3) become "a", "", "b".
            If count > UBound(data) Then ReDim Preserve data(count)
            If found = 0 Then
                data(count) = Mid(text, start)
                Exit Do
            End If
            data(count) = Mid(text, start, found - start)
            ' Skips the whole separator, so separators longer than one character work.
            start = found + Len(separator)
        Loop
    End Sub

    '****************************************************************
    ' * 機能: 指定年月の第n weekday（1:日曜～7:土曜）の日付を求める
    ' * 備考: その月に無い第５週は翌月の日付になる
    ' ****************************************************************
    Public Function getDateWeekNum(ByVal year As Integer, ByVal month As Integer, ByVal weekday As Integer, ByVal n As Integer) As Date
        Dim firstday As Date = DateSerial(year, month, 1)
        ' The +7 keeps the dividend non-negative, because VB Mod keeps its sign. If the first is
        ' Thursday (5) and weekday is Tuesday (3), (3-5+7) Mod 7 = 5 gives day 6, and n=2 gives
        ' day 13.
        Return firstday.AddDays((weekday - Microsoft.VisualBasic.Weekday(firstday) + 7) Mod 7 + 7 * (n - 1))
    End Function

End Module
