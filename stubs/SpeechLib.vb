' Stand-in for SAPI's SpeechLib (the shared speech recogniser), which is not to be had here.
' In place of the microphone it reads typed phrases from standard input, one a line. Each line is
' matched against the <P VAL="n">/display/reading/kana;</P> phrases of the loaded grammar file: a
' match raises Recognition on the window's thread with the display text, VAL as property 0 (named
' as the grammar's PROPNAME) and the grammar's rule names; a line that matches nothing raises
' FalseRecognition. Results implement the project's own ISpeechPhraseInfo.
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Global.SpeechLib
    Public Enum SpeechRecognitionType
        SRTStandard = 0
    End Enum
    Public Enum SpeechLoadOption
        SLOStatic = 0
        SLODynamic = 1
    End Enum
    Public Enum SpeechRuleState
        SGDSInactive = 0
        SGDSActive = 1
    End Enum

    Public Interface ISpeechRecoResult
        ReadOnly Property PhraseInfo As ISpeechPhraseInfo
    End Interface
    Public Interface ISpeechPhraseRule
        ReadOnly Property Name As String
        ReadOnly Property Children As ISpeechPhraseRules
    End Interface
    Public Interface ISpeechPhraseRules
        ReadOnly Property Count As Integer
        Function Item(ByVal Index As Integer) As ISpeechPhraseRule
    End Interface
    Public Interface ISpeechPhraseProperty
        ReadOnly Property Name As String
        ReadOnly Property Value As Object
    End Interface
    Public Interface ISpeechPhraseProperties
        ReadOnly Property Count As Integer
        Function Item(ByVal Index As Integer) As ISpeechPhraseProperty
    End Interface
    Public Interface ISpeechRecoGrammar
        Sub CmdLoadFromFile(ByVal FileName As String, Optional ByVal LoadOption As SpeechLoadOption = SpeechLoadOption.SLOStatic)
        Sub CmdSetRuleIdState(ByVal RuleId As Integer, ByVal State As SpeechRuleState)
    End Interface

    Public Class SpSharedRecoContext
        Public Event Recognition(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal RecognitionType As SpeechRecognitionType, ByVal Result As ISpeechRecoResult)
        ''' <summary>
        ''' Hypothesis is declared but never raised by this stub; SAPI raises it with interim
        ''' guesses while a phrase is still being heard.
        ''' </summary>
        Public Event Hypothesis(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal Result As ISpeechRecoResult)
        Public Event FalseRecognition(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal Result As ISpeechRecoResult)

        Private Shared ReadOnly contexts As New List(Of SpSharedRecoContext)
        Private Shared reader As Thread
        Private ReadOnly uiContext As SynchronizationContext = SynchronizationContext.Current
        Private ReadOnly grammars As New List(Of Grammar)

        Public Sub New()
            SyncLock contexts
                contexts.Add(Me)
                If reader Is Nothing Then
                    reader = New Thread(AddressOf ReadPhrases)
                    reader.IsBackground = True
                    reader.Start()
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' GrammarId is ignored here; SAPI keeps it as the grammar's identifier.
        ''' </summary>
        Public Function CreateGrammar(Optional ByVal GrammarId As Object = 0) As ISpeechRecoGrammar
            Dim g As New Grammar
            grammars.Add(g)
            Return g
        End Function

        Private Shared Sub ReadPhrases()
            Dim line As String = Console.In.ReadLine()
            Do While line IsNot Nothing
                line = line.Trim()
                If line <> "" Then
                    SyncLock contexts
                        For Each c As SpSharedRecoContext In contexts
                            c.Hear(line)
                        Next
                    End SyncLock
                End If
                line = Console.In.ReadLine()
            Loop
        End Sub

        Private Sub Hear(ByVal spoken As String)
            Dim result As ISpeechRecoResult = Nothing
            For Each g As Grammar In grammars
                If result Is Nothing Then result = g.Match(spoken)
            Next
            Dim raise As SendOrPostCallback =
                Sub(state)
                    If result IsNot Nothing Then
                        ' StreamNumber and StreamPosition are fixed at 1 and 0 here; SAPI reports
                        ' the input stream and the phrase's position in it.
                        RaiseEvent Recognition(1, 0, SpeechRecognitionType.SRTStandard, result)
                    Else
                        RaiseEvent FalseRecognition(1, 0, New Result(spoken, Nothing, New List(Of ISpeechPhraseProperty)))
                    End If
                End Sub
            If uiContext IsNot Nothing Then uiContext.Post(raise, Nothing) Else raise(Nothing)
        End Sub
    End Class

    Friend Class Grammar
        Implements ISpeechRecoGrammar
        Private ReadOnly phrases As New List(Of String())
        Private topRule As String = ""
        Private propName As String = ""
        Private active As Boolean

        ''' <summary>
        ''' LoadOption is ignored: in SAPI SLODynamic gives a grammar that can be changed after
        ''' loading, which this stub does not offer.
        ''' </summary>
        Public Sub CmdLoadFromFile(ByVal FileName As String, Optional ByVal LoadOption As SpeechLoadOption = SpeechLoadOption.SLOStatic) Implements ISpeechRecoGrammar.CmdLoadFromFile
            Dim rule As String = ""
            For Each line As String In IO.File.ReadAllLines(FileName)
                Dim m As Match = Regex.Match(line, "<RULE NAME=""([^""]*)""")
                If m.Success Then
                    rule = m.Groups(1).Value
                    If topRule = "" Then topRule = rule
                End If
                m = Regex.Match(line, "<L PROPNAME=""([^""]*)""")
                If m.Success Then propName = m.Groups(1).Value
                m = Regex.Match(line, "<P VAL=""(-?\d+)"">/([^/]*)/([^/]*)/([^;]*);</P>")
                If m.Success Then phrases.Add(New String() {m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value, m.Groups(4).Value, rule})
            Next
        End Sub

        ''' <summary>
        ''' RuleId is ignored and any call turns the whole grammar on or off; SAPI applies the state
        ''' to the rule with that ID, or to all top-level rules when it is 0.
        ''' </summary>
        Public Sub CmdSetRuleIdState(ByVal RuleId As Integer, ByVal State As SpeechRuleState) Implements ISpeechRecoGrammar.CmdSetRuleIdState
            active = (State = SpeechRuleState.SGDSActive)
        End Sub

        Friend Function Match(ByVal spoken As String) As ISpeechRecoResult
            If Not active Then Return Nothing
            For Each p As String() In phrases
                If spoken = p(1) Or spoken = p(2) Or spoken = p(3) Then
                    Dim props As New List(Of ISpeechPhraseProperty) From {New PhraseProperty(propName, CInt(p(0)))}
                    Return New Result(p(1), New Rule(topRule, New Rule(p(4), Nothing)), props)
                End If
            Next
            Return Nothing
        End Function
    End Class

    Friend Class Result
        Implements ISpeechRecoResult, ISpeechPhraseInfo, ISpeechPhraseProperties
        Private ReadOnly text As String
        Private ReadOnly topRule As ISpeechPhraseRule
        Private ReadOnly props As List(Of ISpeechPhraseProperty)

        Friend Sub New(ByVal text As String, ByVal topRule As ISpeechPhraseRule, ByVal props As List(Of ISpeechPhraseProperty))
            Me.text = text
            Me.topRule = topRule
            Me.props = props
        End Sub

        Public ReadOnly Property PhraseInfo As ISpeechPhraseInfo Implements ISpeechRecoResult.PhraseInfo
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property Rule As ISpeechPhraseRule Implements ISpeechPhraseInfo.Rule
            Get
                Return topRule
            End Get
        End Property
        Public ReadOnly Property Properties As ISpeechPhraseProperties Implements ISpeechPhraseInfo.Properties
            Get
                Return Me
            End Get
        End Property
        ' The phrase is one element: the display text.
        Public Function GetText(Optional ByVal StartElement As Integer = 0, Optional ByVal Elements As Integer = -1, Optional ByVal UseReplacements As Boolean = True) As String Implements ISpeechPhraseInfo.GetText
            If StartElement = 0 And Elements <> 0 Then Return text
            Return ""
        End Function
        Public ReadOnly Property Count As Integer Implements ISpeechPhraseProperties.Count
            Get
                Return props.Count
            End Get
        End Property
        Public Function Item(ByVal Index As Integer) As ISpeechPhraseProperty Implements ISpeechPhraseProperties.Item
            Return props(Index)
        End Function
    End Class

    Friend Class Rule
        Implements ISpeechPhraseRule, ISpeechPhraseRules
        Private ReadOnly ruleName As String
        Private ReadOnly child As ISpeechPhraseRule

        Friend Sub New(ByVal ruleName As String, ByVal child As ISpeechPhraseRule)
            Me.ruleName = ruleName
            Me.child = child
        End Sub

        Public ReadOnly Property Name As String Implements ISpeechPhraseRule.Name
            Get
                Return ruleName
            End Get
        End Property
        Public ReadOnly Property Children As ISpeechPhraseRules Implements ISpeechPhraseRule.Children
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property Count As Integer Implements ISpeechPhraseRules.Count
            Get
                Return If(child Is Nothing, 0, 1)
            End Get
        End Property
        Public Function Item(ByVal Index As Integer) As ISpeechPhraseRule Implements ISpeechPhraseRules.Item
            If Index <> 0 Or child Is Nothing Then Throw New ArgumentOutOfRangeException("Index")
            Return child
        End Function
    End Class

    Friend Class PhraseProperty
        Implements ISpeechPhraseProperty
        Private ReadOnly propName As String
        Private ReadOnly propValue As Object

        Friend Sub New(ByVal propName As String, ByVal propValue As Object)
            Me.propName = propName
            Me.propValue = propValue
        End Sub

        Public ReadOnly Property Name As String Implements ISpeechPhraseProperty.Name
            Get
                Return propName
            End Get
        End Property
        Public ReadOnly Property Value As Object Implements ISpeechPhraseProperty.Value
            Get
                Return propValue
            End Get
        End Property
    End Class
End Namespace
