Namespace My.Resources

    ' The sounds that Timer1_Tick and the check-box handlers play. The project has no recordings
    ' of its own, so each WAV in Resources\ is a short silent placeholder.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("WindowsApplication1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property 重要な経済指標の発表時刻３０分前です() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("重要な経済指標の発表時刻３０分前です")
            End Get
        End Property

        Friend ReadOnly Property 重要な経済指標の発表時刻１０分前です() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("重要な経済指標の発表時刻１０分前です")
            End Get
        End Property

        Friend ReadOnly Property 重要な経済指標の発表時刻５分前です() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("重要な経済指標の発表時刻５分前です")
            End Get
        End Property

        Friend ReadOnly Property 重要な経済指標の発表時刻１分前です() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("重要な経済指標の発表時刻１分前です")
            End Get
        End Property

        Friend ReadOnly Property 重要な経済指標の発表時刻０分前です() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("重要な経済指標の発表時刻０分前です")
            End Get
        End Property

        Friend ReadOnly Property キッチンタイマーアラーム() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("キッチンタイマーアラーム")
            End Get
        End Property

        Friend ReadOnly Property キッチンタイマーアラーム２() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("キッチンタイマーアラーム２")
            End Get
        End Property

        Friend ReadOnly Property キッチンタイマーアラーム３() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("キッチンタイマーアラーム３")
            End Get
        End Property

        Friend ReadOnly Property キッチンタイマーアラーム４() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("キッチンタイマーアラーム４")
            End Get
        End Property

    End Module

End Namespace
