''' <summary>
''' Checks template recognition, moving-object extraction and template scaling on generated bitmaps.
''' Each recognition test writes its pictures into the folder that Start returns, lists templates in
''' g-index.txt and frames in study.txt, and sets the counters through Run. It then chooses 画像認識 and
''' reads the log and the rewritten index. Blocks gives seeded patterns of random 8-pixel squares,
''' so a template cut from one pattern is compared both with its own frame and with a picture from
''' another seed. The scaling test instead fills yimg2 directly and calls shuku1x.
''' </summary>
Public Class ImageTests
    Private Shared Function Blocks(ByVal seed As Integer) As Func(Of Integer, Integer, Color)
        Dim r As New Random(seed)
        ' 41 × 31 cells of 8 pixels cover 328 × 248 pixels, enough for every 320 × 240 frame drawn
        ' from them.
        Dim cells(40, 30) As Boolean
        For y = 0 To 30
            For x = 0 To 40
                cells(x, y) = r.Next(2) = 1
            Next
        Next
        ' x \ 8 picks the cell, so each 8 × 8 square has one colour, and the same seed gives the
        ' same pattern to the frame and the template.
        Return Function(x, y) If(cells(x \ 8, y \ 8), Color.FromArgb(255, 200, 100), Color.Navy)
    End Function

    <Fact>
    Public Sub RecognitionFindsTheTemplateOnlyInItsFrameAndCountsIt()
        Dim folder As String = Start()
        Dim frame = Blocks(1)
        Make.Picture(Path.Combine(folder, "frame.bmp"), 320, 240, frame)
        Make.Picture(Path.Combine(folder, "other.bmp"), 320, 240, Blocks(2))
        ' The template is the 40 × 32 part of the frame at (96, 64); both offsets are multiples of
        ' 8, so it lines up with whole cells.
        Make.Picture(Path.Combine(folder, "templ.bmp"), 40, 32, Function(x, y) frame(x + 96, y + 64))
        ' Both index entries name the same template, so each frame is logged twice; the last field
        ' of the second entry goes from 0 to 1 for the single match in frame.bmp, while the first
        ' entry is left unchanged.
        Make.Lines(Path.Combine(folder, "g-index.txt"), "2,-1,""templ.bmp"","" """, "1,-1,""templ.bmp"",""x"",0,""y"",0")
        Make.Lines(Path.Combine(folder, "study.txt"), """0/frame.bmp""", """0/other.bmp""")
        Run(Sub()
                kenshutsu = 0 : kenshutsu1 = 0 : gcou = 0 : iopsw1 = 0
            End Sub)
        Menu("画像認識")
        Dim text As String = Log()
        Assert.Equal(2, Regex.Matches(text, Regex.Escape(folder & "\frame.bmp テンプレートtempl.bmp) 認識1個")).Count)
        Assert.Equal(2, Regex.Matches(text, Regex.Escape(folder & "\other.bmp テンプレートtempl.bmp) 認識0個")).Count)
        Assert.Equal({"2,-1,""templ.bmp"","" """, "1,-1,""templ.bmp"",""x"",0,""y"",1"}, File.ReadAllLines(Path.Combine(folder, "g-index.txt")))
    End Sub

    <Fact>
    Public Sub LargerFramesAndPlainAreasAreMatched()
        Dim folder As String = Start()
        Dim frame = Blocks(1)
        ' The frame fills the top-left 320 × 240 of a 400 × 300 picture and the rest is navy, so
        ' the template must still be found exactly once.
        Make.Picture(Path.Combine(folder, "big.bmp"), 400, 300, Function(x, y) If(x < 320 And y < 240, frame(x, y), Color.Navy))
        Make.Picture(Path.Combine(folder, "plain.bmp"), 400, 300, Function(x, y) Color.Navy)
        Make.Picture(Path.Combine(folder, "templ.bmp"), 40, 32, Function(x, y) frame(x + 96, y + 64))
        Make.Picture(Path.Combine(folder, "navy.bmp"), 16, 16, Function(x, y) Color.Navy)
        Make.Lines(Path.Combine(folder, "g-index.txt"), "1,-1,""templ.bmp"","" """, "2,-1,""navy.bmp"","" """)
        Make.Lines(Path.Combine(folder, "study.txt"), """0/big.bmp""", """0/plain.bmp""")
        ' An output size over 320 x 240; the plain frame matches navy.bmp at well over 100 places.
        Run(Sub()
                kenshutsu = 0 : kenshutsu1 = 0 : gcou = 0 : iopsw1 = 0 : kuhan1 = 400 : kuhan2 = 300
            End Sub)
        Menu("画像認識")
        Dim text As String = Log()
        Assert.Contains(folder & "\big.bmp テンプレートtempl.bmp) 認識1個", text)
        ' [1-9] requires the count to begin with a non-zero digit, so any number of matches passes
        ' but zero does not.
        Assert.Matches(Regex.Escape(folder & "\plain.bmp テンプレートnavy.bmp) 認識") & "[1-9]", text)
    End Sub

    <Fact>
    Public Sub MovingObjectIsCutOut()
        Dim folder As String = Start()
        ' An orange bar stands in every frame; b adds a white square, which has a template.
        Dim still As Func(Of Integer, Integer, Color) = Function(x, y) If(x >= 200 And x < 260 And y >= 150 And y < 170, Color.Orange, Color.Gray)
        ' The white square covers x 100–139 and y 60–99; the 48 × 48 template taken from (96, 56)
        ' holds it with four gray pixels on each side.
        Dim moved As Func(Of Integer, Integer, Color) = Function(x, y) If(x >= 100 And x < 140 And y >= 60 And y < 100, Color.White, still(x, y))
        Make.Picture(Path.Combine(folder, "a.bmp"), 320, 240, still)
        Make.Picture(Path.Combine(folder, "a2.bmp"), 320, 240, still)
        Make.Picture(Path.Combine(folder, "b.bmp"), 320, 240, moved)
        Make.Picture(Path.Combine(folder, "templ.bmp"), 48, 48, Function(x, y) moved(x + 96, y + 56))
        Make.Lines(Path.Combine(folder, "g-index.txt"), "1,-1,""templ.bmp"","" """)
        Make.Lines(Path.Combine(folder, "study.txt"), """0/a.bmp""", """0/a2.bmp""", """0/b.bmp""")
        Run(Sub()
                kenshutsu = 0 : kenshutsu1 = 1 : j3 = 1 : j4x = 0 : iopsw1 = 0 : gcou = 0
            End Sub)
        Menu("画像認識")
        Run(Sub()
                kenshutsu1 = 0 : j3 = 1
            End Sub)
        ' a to a2 changes nothing and a2 to b adds the square, so the extraction counts come out 0
        ' and then 1.
        Assert.Equal({"抽出0個", "抽出1個"}, Regex.Matches(Log(), "動体抽出\(.*\) (抽出\d個)").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        Using crop As New Bitmap(Path.Combine(folder, "tmp", "b+0.bmp"))
            ' The cut-out may be up to four pixels wider than the 40-pixel square, and its centre
            ' must be white.
            Assert.InRange(crop.Width, 40, 44)
            Assert.Equal(Color.White.ToArgb(), crop.GetPixel(crop.Width \ 2, crop.Height \ 2).ToArgb())
        End Using
        Assert.Contains(folder & "\b.bmp テンプレートtempl.bmp) 認識1個", Log())
    End Sub

    <Fact>
    Public Sub ScaledTemplatesKeepTheirBlackAndWhite()
        Start()
        Run(Sub()
                For y = 0 To 29
                    For x = 0 To 19
                        ' A 20 × 30 picture of stripes three rows high: black on rows 0–2, white
                        ' on 3–5, and so on.
                        yimg2(4, x, y) = If((y \ 3) Mod 2 = 0, 0, 255)
                    Next
                Next
                pninte = 20 : pn1inte = 30 : l = 0
                For Each scale As Single In {1.2, 0.8}
                    k1 = 1 : v1 = scale : v2 = scale
                    shuku1x()
                    For y = 0 To pn1a - 2
                        Dim source As Single = y / scale
                        ' Output row y comes from source row y / scale; rows whose source lies
                        ' within 0.1 of a half are skipped, because rounding could go either way
                        ' there. For scale 1.2, row 5 gives 4.17, so source row 4, stripe 4 \ 3 =
                        ' 1, which is white.
                        If Math.Abs(source - Math.Floor(source) - 0.5) < 0.1 Then Continue For
                        Dim expected As Integer = yimg2(4, 0, CInt(Math.Round(source)))
                        For x = 0 To pna - 2
                            ' Pixels are compared as black or white at 128, so blended values from
                            ' scaling still count; the last row and column are not checked.
                            Assert.Equal(expected, If(yimg1(1, x, y) >= 128, 255, 0))
                        Next
                    Next
                Next
            End Sub)
    End Sub
End Class
