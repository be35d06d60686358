' Turns recognized speech into robot actions and replies, and wraps a SAPI shared recognizer that
' produces that speech. SKSpeech loads a grammar file and, once Enabled is True, stores each
' recognized phrase in the module field word1 and raises Recognition with the phrase's semantic
' properties. outou takes a phrase and a "|"-separated response string and acts on each token
' according to its first character. A "/" token plays a wave file through MCI, "\" maps a movement
' word to ilebel3, and "#" speaks and displays text. playsound and StopSound build the same quoted
' path, so closing a sound needs the same file name that was used to play it.
Imports System.Runtime.InteropServices
Imports SpeechLib


Module Module5

    Public word1 As String
    Public token() As String

    Private Declare Ansi Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal LpstrCommand As String, ByVal LpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

    ''' <summary>
    ''' The word1 parameter hides the module field of the same name. The demo1r checks run once per
    ''' token whatever the marker, so a three-token response with word1 "はい" calls demo1r(4) three
    ''' times. For example, "/hi.wav|#こんにちは" plays hi.wav and then speaks "こんにちは".
    ''' </summary>
    Public Sub outou(ByVal aaa3 As String, ByVal word1 As String)
        Dim c As Integer

        On Error GoTo L0

        ReDim token(10)
        token = Split(aaa3, "|")

        For c = 0 To UBound(token)
            aaa3 = token(c)
            ' Takes the token without its one-character marker; an empty token gives "".
            filenamez = Mid(aaa3, 2)

            If word1 = "今日は" Then
                demo1r(1)
            End If
            If word1 = "分かりません" Then
                demo1r(2)
            End If
            If word1 = "分かります" Then
                demo1r(3)
            End If
            If word1 = "はい" Then
                demo1r(4)
            End If
            If word1 = "いいえ" Then
                demo1r(5)
            End If
            If word1 = "有難う" Then
                demo1r(6)
            End If
            If word1 = "助けて" Then
                demo1r(7)
            End If
            If word1 = "なんでやねん" Then
                demo1r(8)
            End If
            If word1 = "さよなら" Then
                demo1r(9)
            End If

            ' Tokens starting with "*", and tokens whose first character is none of "/", "\" or
            ' "#", do nothing here apart from the demo1r checks above.
            If Mid(aaa3, 1, 1) <> "*" Then
                If Mid(aaa3, 1, 1) = "/" Then
                    playsound(filenamez)
                ElseIf Mid(aaa3, 1, 1) = "\" Then
                    n = 0
                    If n = 0 Then
                        ' Matching is by exact string equality, and a word not listed leaves
                        ' ilebel3 unchanged. "上" and "下" set the same ilebel3 values as "右" and
                        ' "左", but they also call ue and mae, in opposite orders.
                        If word1 = "歩く" Or word1 = "前に進んで" Or word1 = "前" Then
                            ilebel3 = 1
                        ElseIf word1 = "さがって" Or word1 = "後" Then
                            ilebel3 = 2
                        ElseIf word1 = "ストップ" Then
                            ilebel3 = 3
                        ElseIf word1 = "右" Or word1 = "右向いて" Then
                            ilebel3 = 4
                        ElseIf word1 = "左" Or word1 = "左向いて" Then
                            ilebel3 = 5
                        ElseIf word1 = "上" Then
                            ilebel3 = 4
                            ue(15)
                            mae(15)
                        ElseIf word1 = "下" Then
                            ilebel3 = 5
                            mae(15)
                            ue(15)
                        End If
                    End If
                ElseIf Mid(aaa3, 1, 1) = "#" Then
                    ' The token text after the "#" is spoken, then shown with a fixed prefix.
                    Computer.Speak(filenamez)
                    ftt.TextBox3.Text = " 音声応答：" & filenamez
                End If
            End If
        Next

        Exit Sub
L0:
        ' Any error in the loop lands here, so the remaining tokens are not processed and the
        ' message shows the current value of n.
        MsgBox("outouエラーです" & n, MsgBoxStyle.OkOnly, Nothing)
    End Sub

    ''' <summary>
    ''' Embedded quotes are stripped and the whole path is wrapped in quotes, so a folder or file
    ''' name containing spaces still reaches MCI as a single name. The return codes are ignored, so
    ''' a failed open or play goes unnoticed.
    ''' </summary>
    Public Sub playsound(ByVal waveFile As String)
        waveFile = Replace(waveFile, """", "")
        mciSendString("open """ & aa1 & "\" & waveFile & """", "", 0, 0)
        mciSendString("play """ & aa1 & "\" & waveFile & """", "", 0, 0)
    End Sub

    Public Sub StopSound(ByVal waveFile As String)
        waveFile = Replace(waveFile, """", "")
        ' MCI identifies the device by this exact quoted path, so it must match the one built in
        ' playsound.
        mciSendString("close """ & aa1 & "\" & waveFile & """", "", 0, 0)
    End Sub

    ''' <summary>
    ''' ReDim with Count gives each array Count + 1 slots, for example n = 2 gives indexes 0 to 2.
    ''' Only 0 to n - 1 are filled, so the last slot keeps its default value.
    ''' </summary>
    Public Class SKSpeechEventArgs
        Inherits System.EventArgs
        Public RecoCount As Integer = 0
        Public RuleName As String = ""
        Public values() As Integer
        Public Words() As String
        Public ItemName() As String

        Public Sub New(ByVal Count As Integer)
            ReDim values(Count)
            ReDim Words(Count)
            ReDim ItemName(Count)
            RecoCount = Count
        End Sub

    End Class

    Public Class SKSpeech

        Dim objRecoContext As SpSharedRecoContext
        Dim grammar As ISpeechRecoGrammar
        ''' <summary>
        ''' Starts False, so recognitions are dropped until the caller sets Enabled to True.
        ''' </summary>
        Dim RecoEnabled As Boolean
        Public Event Recognition(ByVal sender As Object, ByVal e As SKSpeechEventArgs)

        ''' <summary>
        ''' Creates the shared recognition context, hands its events to the three handlers below,
        ''' and loads and activates the grammar file.
        ''' </summary>
        Public Sub New(ByVal GrammarFile As String)
            objRecoContext = New SpSharedRecoContext
            AddHandler objRecoContext.Recognition, AddressOf RecoContext_Recognition
            AddHandler objRecoContext.Hypothesis, AddressOf RecoContext_Hypothesis
            AddHandler objRecoContext.FalseRecognition, AddressOf RecoContext_FalseReco
            grammar = objRecoContext.CreateGrammar(0)
            grammar.CmdLoadFromFile(GrammarFile, SpeechLoadOption.SLOStatic)
            grammar.CmdSetRuleIdState(0, SpeechRuleState.SGDSActive)
        End Sub

        Public Property Enabled() As Boolean
            Get
                Return RecoEnabled
            End Get
            Set(ByVal Value As Boolean)
                RecoEnabled = Value
            End Set
        End Property

        ''' <summary>
        ''' Hypothesis and false-recognition events are subscribed but have no effect.
        ''' </summary>
        Public Sub RecoContext_Hypothesis(ByVal streamNumber As Integer, _
                                         ByVal streamPosition As Object, ByVal Result As SpeechLib.ISpeechRecoResult)

        End Sub
        Public Sub RecoContext_FalseReco(ByVal StreamNumber As Integer, _
                                     ByVal StreamPosition As Object, ByVal Result As SpeechLib.ISpeechRecoResult)

        End Sub

        Public Sub RecoContext_Recognition(ByVal StreamNumber As Integer, _
                                            ByVal StreamPosition As Object, _
                                            ByVal RecognitionType As SpeechLib.SpeechRecognitionType, _
                                            ByVal Result As SpeechLib.ISpeechRecoResult)


            Dim Text As String
            Dim RuleName As String
            Dim RecoItemName As String
            Dim i As Integer

            If RecoEnabled <> True Then
                Exit Sub
            End If

            ' Returns the whole phrase, from element 0 to the end, with display attributes
            ' applied.
            Text = Result.PhraseInfo.GetText(0, -1, True)
            Dim w As Integer
            ' Reading Properties.Item(0) and Rule.Children.Item(0) needs the phrase to carry at
            ' least one semantic property and one child rule.
            w = CInt(Result.PhraseInfo.Properties.Item(0).Value)
            RecoItemName = Result.PhraseInfo.Properties.Item(0).Name


            Dim n As Integer

            RuleName = Result.PhraseInfo.Rule.Children.Item(0).Name
            n = Result.PhraseInfo.Properties.Count

            Dim Args As New SKSpeechEventArgs(n)
            Args.RuleName = Result.PhraseInfo.Rule.Children.Item(0).Name
            ' This sets the shared module field, not anything inside Args.
            word1 = Text

            For i = 0 To n - 1

                Args.values(i) = CInt(Result.PhraseInfo.Properties.Item(i).Value)
                Args.ItemName(i) = Result.PhraseInfo.Properties.Item(i).Name
                ' Pairs property i with phrase element i by position, so one word is taken per
                ' property.
                Args.Words(i) = Result.PhraseInfo.GetText(i, 1, True)

            Next
            RaiseEvent Recognition(Me, Args)

        End Sub

    End Class

End Module
