''' <summary>
''' Stand-in for AutoCAD's automation object (not AutoCAD), with only the members that the
''' program's acad_Tool calls. Its open drawing is the DXF file that the environment variable
''' EXTRACT_DRAWING names; with it unset no drawing is open. Like AutoCAD it keeps a command line
''' and a text-window history, published through user32's SetWindowTextA (stubs/user32.c), and
''' echoes every command and answer it is sent there and to standard output. Picking selects the
''' drawing's entities. DXFOUT writes the drawing to the file named in the command. LIST and
''' MASSPROP are not computed: they append the listing that goes with the drawing
''' (NAME.list.txt, NAME.massprop.txt beside NAME.dxf). Every other command is only echoed.
''' </summary>
<ProgId("AutoCAD.Application")>
Public Class AcadApplication

    Friend Const MainWindow As Integer = &H1001, TextWindow As Integer = &H1002
    Friend Const CommandLine As Integer = &H1004, HistoryWindow As Integer = &H1005
    Friend Const Idle As String = "コマンド:"
    ' GetAuto reads at most 30000 bytes of the history; older lines drop out, as in AutoCAD.
    Private Const HistoryBytes As Integer = 30000

    Private Declare Function SetWindowTextA Lib "user32.dll" (ByVal hWnd As Integer, ByVal lpString As Byte()) As Integer

    ' One AutoCAD: every automation object shares its history and prompt.
    Private Shared History As New List(Of String)
    Private Shared Prompt As String = Idle

    Public ReadOnly Documents As New List(Of AcadDocument)

    Public Sub New()
        Dim DrawingPath As String = Environment.GetEnvironmentVariable("EXTRACT_DRAWING")
        If Not String.IsNullOrEmpty(DrawingPath) Then Documents.Add(New AcadDocument(DrawingPath))
        Publish(MainWindow, Caption)
        Publish(TextWindow, "AutoCAD テキスト ウィンドウ" & If(Documents.Count > 0, " - " & ActiveDocument.Name, ""))
        Publish(CommandLine, Prompt)
    End Sub

    Public ReadOnly Property HWND As Integer
        Get
            Return MainWindow
        End Get
    End Property

    Public ReadOnly Property Caption As String
        Get
            Return "AutoCAD" & If(Documents.Count > 0, " - [" & ActiveDocument.Name & "]", "")
        End Get
    End Property

    Public ReadOnly Property ActiveDocument As AcadDocument
        Get
            Return Documents(0)
        End Get
    End Property

    Private Shared Sub Publish(ByVal hWnd As Integer, ByVal Text As String)
        SetWindowTextA(hWnd, Encoding.GetEncoding("shift_jis").GetBytes(Text & vbNullChar))
    End Sub

    Friend Shared Sub Echo(ByVal Line As String)
        Console.WriteLine(Line)
        History.Add(Line)
        Dim Sjis As Encoding = Encoding.GetEncoding("shift_jis")
        Do While Sjis.GetByteCount(String.Join(vbCrLf, History)) >= HistoryBytes
            History.RemoveAt(0)
        Loop
        Publish(HistoryWindow, String.Join(vbCrLf, History))
    End Sub

    Friend Shared Sub SetPrompt(ByVal Text As String)
        Prompt = Text
        Publish(CommandLine, Prompt)
    End Sub

End Class

Public Class AcadDocument

    Private ReadOnly DrawingPath As String
    Public ReadOnly SelectionSets As New AcadSelectionSets(Me)
    Public ReadOnly Utility As New AcadUtility

    Friend Sub New(ByVal DrawingPath As String)
        Me.DrawingPath = DrawingPath
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(DrawingPath)
        End Get
    End Property

    ''' <summary>
    ''' The entities of the drawing's ENTITIES section; vertices, attributes and sequence ends
    ''' belong to the entity before them.
    ''' </summary>
    Friend Function EntityCount() As Integer
        Dim Lines() As String = File.ReadAllLines(DrawingPath)
        Dim InEntities As Boolean
        For i As Integer = 0 To Lines.Length - 2 Step 2
            Dim Code As String = Lines(i).Trim(), Value As String = Lines(i + 1).Trim()
            If Code <> "0" And Code <> "2" Then Continue For
            If Code = "2" Then
                If Value = "ENTITIES" Then InEntities = True
            ElseIf Value = "ENDSEC" Then
                InEntities = False
            ElseIf InEntities And Not {"VERTEX", "ATTRIB", "SEQEND"}.Contains(Value) Then
                EntityCount += 1
            End If
        Next
    End Function

    ''' <summary>
    ''' Runs what is typed at the command line: commands and answers separated by CR, Esc ending
    ''' the prompt that is open.
    ''' </summary>
    Public Sub SendCommand(ByVal Text As String)
        If Text = Chr(27) Then
            AcadApplication.Echo("*キャンセル*")
            AcadApplication.SetPrompt(AcadApplication.Idle)
            Exit Sub
        End If
        Dim Words As List(Of String) = Text.Split(CChar(vbCr)).ToList()
        ' What follows the last CR is not entered yet.
        Words.RemoveAt(Words.Count - 1)
        AcadApplication.SetPrompt(AcadApplication.Idle)
        Dim First As Boolean = True
        Do While Words.Count > 0
            Dim Word As String = Take(Words)
            AcadApplication.Echo(If(First, AcadApplication.Idle & " ", "") & Word)
            First = False
            Select Case Word.ToUpper()
                Case "LIST"
                    EndSelection(Words)
                    AppendListing(".list.txt")
                Case "MASSPROP"
                    EndSelection(Words)
                    AppendListing(".massprop.txt")
                    AcadApplication.SetPrompt("ファイルに書き出しますか? [はい(Y)/いいえ(N)] <いいえ>:")
                Case "DXFOUT"
                    DxfOut(Words)
            End Select
        Loop
    End Sub

    Private Shared Function Take(ByVal Words As List(Of String)) As String
        Take = Words(0)
        Words.RemoveAt(0)
    End Function

    ' Object selection goes on until an empty answer.
    Private Shared Sub EndSelection(ByVal Words As List(Of String))
        Do While Words.Count > 0
            Dim Word As String = Take(Words)
            AcadApplication.Echo(Word)
            If Word = "" Then Exit Do
        Loop
    End Sub

    Private Sub AppendListing(ByVal Extension As String)
        For Each Line As String In File.ReadAllLines(Path.ChangeExtension(DrawingPath, Extension))
            AcadApplication.Echo(Line)
        Next
    End Sub

    ' DXFOUT: file name, then options (Version, Objects) until the decimal places, which write it.
    Private Sub DxfOut(ByVal Words As List(Of String))
        Dim FileName As String = Take(Words)
        AcadApplication.Echo(FileName)
        Do While Words.Count > 0
            Dim Word As String = Take(Words)
            AcadApplication.Echo(Word)
            Select Case Word.ToUpper()
                Case "V"
                    AcadApplication.Echo(Take(Words))
                Case "O"
                    EndSelection(Words)
                Case Else
                    File.Copy(DrawingPath, FileName, True)
                    Exit Sub
            End Select
        Loop
    End Sub

End Class

Public Class AcadSelectionSets

    Private ReadOnly Document As AcadDocument

    Friend Sub New(ByVal Document As AcadDocument)
        Me.Document = Document
    End Sub

    Public Function Add(ByVal Name As String) As AcadSelectionSet
        Return New AcadSelectionSet(Document)
    End Function

End Class

''' <summary>
''' A pick selects every entity of the drawing, or the first one for a pick at a point.
''' </summary>
Public Class AcadSelectionSet

    Private ReadOnly Document As AcadDocument
    Public Count As Integer

    Friend Sub New(ByVal Document As AcadDocument)
        Me.Document = Document
    End Sub

    Public Sub SelectOnScreen()
        Count = Document.EntityCount()
    End Sub

    Public Sub SelectAtPoint(ByVal Point As Object)
        Count = Math.Min(1, Document.EntityCount())
    End Sub

    Public Sub Delete()
    End Sub

End Class

Public Class AcadUtility

    Public Function GetPoint(Optional ByVal Point As Object = Nothing, Optional ByVal Prompt As String = "") As Double()
        Return {0, 0, 0}
    End Function

End Class
