' A plain stand-in for the Microsoft Agent server (AgentObjects), which this machine lacks.
' It holds only the members that the program calls, and writes each request that it is given
' as one line to standard output, so that a run shows what the character was asked to do.
Imports System.Collections.Generic

Namespace AgentObjects

    Public Interface Agent
        Property Connected As Boolean
        ReadOnly Property Characters As AgentCharacters
    End Interface

    Public Class AgentClass
        Implements Agent

        Private ReadOnly loaded As New AgentCharacters
        Private isConnected As Boolean

        Public Property Connected As Boolean Implements Agent.Connected
            Get
                Return isConnected
            End Get
            Set(value As Boolean)
                isConnected = value
                Console.WriteLine("Agent: Connected = " & value)
            End Set
        End Property

        Public ReadOnly Property Characters As AgentCharacters Implements Agent.Characters
            Get
                Return loaded
            End Get
        End Property
    End Class

    Public Class AgentCharacters
        Private ReadOnly byId As New Dictionary(Of String, AgentCharacter)

        ''' <summary>Loads the character file under the id; fails for a file that does not exist.</summary>
        Public Sub Load(id As String, path As String)
            If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("Agent character file not found", path)
            byId(id) = New AgentCharacter(id)
            Console.WriteLine("Agent: Load " & id & " " & path)
        End Sub

        Public Sub Unload(id As String)
            byId.Remove(id)
            Console.WriteLine("Agent: Unload " & id)
        End Sub

        ''' <summary>The loaded character; fails for an id that is not loaded.</summary>
        Default Public ReadOnly Property Item(id As String) As AgentCharacter
            Get
                If Not byId.ContainsKey(id) Then Throw New KeyNotFoundException("Agent character not loaded: " & id)
                Return byId(id)
            End Get
        End Property
    End Class

    Public Class AgentCharacter
        Private ReadOnly id As String
        Private leftValue, topValue As Short

        Friend Sub New(id As String)
            Me.id = id
        End Sub

        Private Sub Request(text As String)
            Console.WriteLine("Agent " & id & ": " & text)
        End Sub

        Public Property Left As Short
            Get
                Return leftValue
            End Get
            Set(value As Short)
                leftValue = value
                Request("Left = " & value)
            End Set
        End Property

        Public Property Top As Short
            Get
                Return topValue
            End Get
            Set(value As Short)
                topValue = value
                Request("Top = " & value)
            End Set
        End Property

        Public Sub Show()
            Request("Show")
        End Sub

        Public Sub Hide()
            Request("Hide")
        End Sub

        Public Sub Play(animation As String)
            Request("Play " & animation)
        End Sub

        Public Sub Speak(text As String)
            Request("Speak " & text)
        End Sub
    End Class

End Namespace
