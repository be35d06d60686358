' Runs microphone speech recognition against a grammar built from the o-index word list, and
' drafts that grammar. Loading the form toggles recognition through the shared odwm flag: a load
' while it is 1 disposes the form and reports the stop. Each recognition event rescans o-index.txt
' for the first active entry containing the recognized word, appends the word to a running
' transcript and passes the entry's fourth field to outou. toxml writes the same list as a grammar
' draft to o-index.tmp, and another menu item runs fspk.exe for the later steps its message box
' lists.
Imports System.IO

Public Class Form2xx
    ''' <summary>
    ''' Created on load with the grammar file path; its Recognition event drives the lookup below.
    ''' </summary>
    Private WithEvents Speech As Module5.SKSpeech
    Dim ierr As Integer
    ''' <summary>
    ''' The ll and aaa1 to aaa3 fields hold the record just read from o-index.txt, shared by the
    ''' handler and toxml and overwritten on every record.
    ''' </summary>
    Dim ll1 As Integer
    Dim ll3 As Integer
    Dim aaa1 As String
    Dim aaa2 As String
    Dim aaa3 As String
    Dim ll4 As Integer
    Dim ll5 As Integer
    ''' <summary>
    ''' Transcript of every recognized word since the last load; only Load clears it.
    ''' </summary>
    Dim aaa4 As String


    Private Sub Form2xx_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If odwm = 1 Then
            odwm = 0
            Me.Dispose()
            ftt.TextBox1.Text = ftt.TextBox1.Text & "音声認識停止"
            Exit Sub
        End If
        odwm = 1
        Me.Text = "音声認識"
        aaa4 = ""
        マルコフToolStripMenuItem.Visible = False
        ftt.TextBox1.Text = ftt.TextBox1.Text & "マイクの音声認識 表示すれば、学校、上、右など話しかける" & vbCrLf
        Me.Speech = New Module5.SKSpeech(aa1 & "\o-index.xml")
        Me.Speech.Enabled = True
    End Sub
    Private Sub マルコフToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles マルコフToolStripMenuItem.Click
        ' Clears the display only; aaa4 keeps its text, so the next recognition shows the whole
        ' transcript again.
        TextBox1.Text = ""
    End Sub
    Private Sub SKSpeechRecognitionEventHandler(sender As Object, e As Module5.SKSpeechEventArgs) Handles Speech.Recognition
        ' Records have four fields, or seven when the fourth is not a single space; reading the
        ' extra three keeps the next record aligned. Matching is by substring, so an entry whose
        ' text is 学校/がっこう matches a recognized 学校.
        FileOpen(12, aa1 & "\o-index.txt", OpenMode.Input)
        Do Until EOF(12)
            Input(12, ll1)
            Input(12, ll3)
            Input(12, aaa1)
            Input(12, aaa3)
            If aaa3 <> " " Then
                Input(12, ll4)
                Input(12, aaa2)
                Input(12, ll5)
            End If
            If ll1 <> 0 Then
                If InStr(aaa1, word1) > 0 Then
                    aaa4 = aaa4 & word1
                    TextBox1.Text = aaa4
                    outou(aaa3, word1)
                    ' Stopping at the first match means outou runs at most once per event.
                    Exit Do
                End If
            End If
        Loop
        FileClose(12)
    End Sub
    Private Sub xmlToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles xmlToolStripMenuItem.Click
        toxml()
    End Sub
    Sub toxml()
        On Error GoTo L0
        MsgBox("===o-index.txtからo-index.xmlを作成する。===" & vbCrLf & _
          "１．vb.netのgazour/toxmlより" & aa1 & "\o-index.txtをo-index.tmpに変換する。" & vbCrLf & _
          "　　エラー理由不明なので　 </L> </RULE> </GRAMMAR>の両端にクオーテションつけて３行追加する。" & vbCrLf & _
          "２．aa=aa1上のfortranのfspk.exe 1によりo-index.tmpをo-inex.xml変換後にunicdeに言語変換する。" & vbCrLf & _
          "  　(変換はnotepadでansiのo-index.xmlを読みunicdeのo-index.xmlで保存する。)" & vbCrLf & _
          "３．microsoft speech sdk 5.1/tools/grammar toolsのcompilerでチェックsuccessfullか")
        ' A missing list returns before either file is opened.
        If File.Exists(aa1 & "\o-index.txt") = False Then
            Exit Sub
        End If
        FileOpen(2, aa1 & "\o-index.txt", OpenMode.Input)
        FileOpen(3, aa1 & "\o-index.tmp", OpenMode.Output)
        ' WriteLine encloses each string in quotation marks, so o-index.tmp is not yet valid XML;
        ' the message box above lists the later conversion steps.
        Dim sLine As String = "<GRAMMAR LANGID = " & Chr(34) & 411 & Chr(34) & ">"
        WriteLine(3, sLine)
        ' The top-level rule only references MOVE, whose list receives one phrase per entry.
        sLine = "<RULE NAME=" & Chr(34) & "USBitControl" & Chr(34) & " TOPLEVEL=" & Chr(34) & "ACTIVE" & Chr(34) & ">"
        WriteLine(3, sLine)
        sLine = "<L>"
        WriteLine(3, sLine)
        sLine = "<P>"
        WriteLine(3, sLine)
        sLine = "<RULEREF NAME=" & Chr(34) & "MOVE" & Chr(34) & "/>"
        WriteLine(3, sLine)
        sLine = "</P>"
        WriteLine(3, sLine)
        sLine = "</L>"
        WriteLine(3, sLine)
        sLine = "</RULE>"
        WriteLine(3, sLine)
        MsgBox("ok")
        sLine = "<RULE NAME=" & Chr(34) & "MOVE" & Chr(34) & ">"
        WriteLine(3, sLine)
        sLine = "<L PROPNAME=" & Chr(34) & "MOVECMD" & Chr(34) & ">"
        WriteLine(3, sLine)
        Do Until EOF(2)
            Input(2, ll1)
            Input(2, ll3)
            Input(2, aaa1)
            Input(2, aaa3)
            If aaa3 <> " " Then
                Input(2, ll4)
                Input(2, aaa2)
                Input(2, ll5)
            End If
            If ll1 <> 0 Then
                ' Only entries with nonzero ll1, zero ll3 and no .wav in the text become phrases.
                If ll3 = 0 Then
                    If InStr(aaa1, ".wav") = 0 Then
                        ' Example: ll1 = 5 and text 学校/がっこう give <P VAL="5">/学校/がっこう/ガッコウ;</P>.
                        ' Text without "/" leaves no token(1), and the error jumps to L0.
                        token = Split(aaa1, "/")
                        aaa1 = token(0)
                        aaa3 = token(1)

                        sLine = "<P VAL=" & Chr(34) & ll1 & Chr(34) & ">/" & aaa1 & "/" & aaa3 & "/" & StrConv(aaa3, VbStrConv.Katakana) & ";</P>"
                        WriteLine(3, sLine)
                    End If
                End If
            End If
        Loop
        sLine = "</L>"
        WriteLine(3, sLine)
        sLine = "</RULE>"
        WriteLine(3, sLine)
        sLine = "</GRAMMAR>"
        WriteLine(3, sLine)
        FileClose(2)
        FileClose(3)
        Exit Sub
L0:
        ' Closes both file numbers, so a failed run leaves neither open.
        FileClose(2, 3)
        MsgBox("toxml エラーです。")
    End Sub

    Private Sub XmlToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles XmlToolStripMenuItem1.Click
        toxml()
    End Sub

    Private Sub Xml1ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Xml1ToolStripMenuItem.Click
        With Process1.StartInfo
            ' Runs fspk.exe from folder aa on the word list folder aa1; the user then converts the
            ' output from ANSI to Unicode by hand.
            .FileName = aa & "\fspk.exe"
            .WindowStyle = ProcessWindowStyle.Normal
            ' The folder is quoted, so a path with spaces stays one argument.
            .Arguments = "xml """ & aa1 & """"
        End With
        Process1.Start()
        MsgBox("notepadでansiからunicodeに変換してください。")
    End Sub

    Private Sub 終了ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 終了ToolStripMenuItem.Click
        ' odwm stays 1 here, so the next load of this form takes the stop branch.
        Me.Dispose()
    End Sub
End Class
