''' <summary>
''' The three clip paths that PreThredVoice hands to ThredVoiceTask on the thread pool.
''' </summary>
Public Class VoiceObj
    Public Voice1 As String
    Public Voice2 As String
    Public Voice3 As String
End Class
