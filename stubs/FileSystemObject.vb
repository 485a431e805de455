''' <summary>
''' Stand-in for Windows' Scripting.FileSystemObject (not Windows): OpenTextFile reads a text file
''' as ANSI text, the system's default encoding, as FileSystemObject does by default.
''' </summary>
<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function OpenTextFile(ByVal FileName As String) As TextStream
        Return New TextStream(New StreamReader(FileName, Encoding.Default))
    End Function

End Class

Public Class TextStream

    Private ReadOnly Reader As StreamReader

    Friend Sub New(ByVal Reader As StreamReader)
        Me.Reader = Reader
    End Sub

    Public ReadOnly Property AtEndOfStream As Boolean
        Get
            Return Reader.EndOfStream
        End Get
    End Property

    Public Function ReadLine() As String
        Return Reader.ReadLine()
    End Function

    Public Sub Close()
        Reader.Close()
    End Sub

End Class
