''' <summary>
''' Prepares image folders and list files for neural-network training and runs stored weight files
''' against single pictures or whole lists, with every procedure passing data through shared
''' variables instead of parameters. Paths travel in aaa5, a165, filename and filename5, and pixels
''' travel in the rimg, gimg and bimg planes with their width and height in pn and pn1. Success
''' comes back in ret or ret1. Resizing works by drawing one PictureBox image onto another
''' PictureBox's bitmap under a transform (shuku2, shukur) and reading the pixels back, so the
''' matching picture must be loaded into the source PictureBox before each call. Recognition goes
''' from nurala or nurals through w11set to nuralba, nuralbb, nuralb1 or nuralb2, each adding its
''' outputs into w11 before SORT2Rs ranks them; autostudy and autostudy2 score series of weight
''' files, and draw4 charts the counts.
''' </summary>
Module Module11
    ''' <summary>
    ''' Class number read as the second field of each list.txt pair; dirread2 option 7 uses it to
    ''' index iw9, which is reset for 0 to 9, and nurals compares it with the zero-based winner
    ''' x1m(1) - 1.
    ''' </summary>
    Dim ic2 As Integer
    ''' <summary>
    ''' Builds an image set from a folder tree: filename lists one subfolder name per entry, each
    ''' subfolder under a200 is scanned, and every file goes through caltech11. Kept files are
    ''' recorded in a165\list.txt as (stored name, folder number) pairs, while rejections and
    ''' per-folder totals go to aaa5(4)\deli.txt. filename, a200, a165 and aaa5(4) must be set by
    ''' the caller, and dlenx and dleny must already hold the target size that caltech11 hands to
    ''' shuku2.
    ''' </summary>
    Sub caltech1r()

        'caltech1フォルダなし実行
        On Error GoTo ERR1
        MsgBox("caltech1r 画像と画像リスト作成")

        FileOpen(2, filename, OpenMode.Input)
        FileOpen(3, a165 & "\list.txt", OpenMode.Output)
        FileOpen(4, a165 & "\list1.txt", OpenMode.Output)
        FileOpen(5, aaa5(4) & "\deli.txt", OpenMode.Output)
        ' Starts at -1 so the first folder is number 0; this number is the class label written
        ' beside each stored name and is also built into that name by caltech11, so cat.jpg in the
        ' fourth folder is stored as cat-3.bmp.
        l = -1

        Do While Not EOF(2)
        Application.DoEvents()
        l = l + 1
        ftt2.TextBox2.Text = l
        l1 = 0
        ' Reads the next subfolder name; aaa5(2) then becomes its full path, which caltech11 uses
        ' as the source folder.
        Input(2, aaa5(1))

        'ファイル検索
        aaa5(2) = a200 & "\" & aaa5(1)
        ' Dir with a pattern starts a new search and returns the first name, or an empty string
        ' when nothing matches; Dir() without arguments continues that same search. caltech11 and
        ' shuku2 make no Dir calls, so the enumeration survives the processing of each file.
        aaa5(3) = Dir(aaa5(2) & "\*.*", FileAttribute.Normal)
            l1 = l1 + 1
            ftt2.TextBox1.Text = l1

            '白黒or1200x900over
            Call caltech11()

        ' ret1 = 0 means caltech11 saved both copies. The folder name reaches list1.txt only in
        ' this branch, once per folder and only when the first file is kept; nuralba and its
        ' siblings read list1.txt line by line as labels 0, 1, 2 and so on, so line order is what
        ' ties a folder number to its name.
        If ret1 = 0 Then
        WriteLine(3, aaa5(5))           '画像保管名
        WriteLine(3, l)                 '図番号
        WriteLine(4, aaa5(1))           '画像ファイル名
        Else

        WriteLine(5, aaa5(5) & "削除")
       
        End If


        ' Moves to the second file of the folder; the loop below handles the rest until Dir
        ' returns an empty string.
        aaa5(3) = Dir()
        ' l1 ends one above the number of names Dir returned, so l1 - 1 is the count of files
        ' tried, kept or not. With three files l1 ends at 4 and 3 is logged; an empty folder still
        ' logs 1, because caltech11 was called once with an empty name.
        l1 = l1 + 1

        Do Until aaa5(3) = ""
        ftt2.TextBox1.Text = l1

            '白黒 or 1200-900over
            Call caltech11()

        If ret1 = 0 Then
        WriteLine(3, aaa5(5))           '画像保管名
        WriteLine(3, l)                 '図番号
        Else
        WriteLine(5, aaa5(5) & "白黒 or 1200-900over削除")
        End If

        aaa5(3) = Dir() 'フォルダ内の
        l1 = l1 + 1

        Loop
        WriteLine(5, aaa5(1) & l1 - 1 & "件登録")

        Loop


        FileClose(2)
        FileClose(3)
        FileClose(4)
        FileClose(5)
        MsgBox("caltech1r終了 画像と画像リストlist.txt,list1.txt" & a165 & "に作成")
        Exit Sub
' Any run-time error in the loop lands here; all four channels are closed so a later run can open
' them again, and the message shows the folder number reached and the folder path.
ERR1:
        FileClose(2, 3, 4, 5)
        MsgBox("caltech1rエラー: " & l & " " & aaa5(2))
    End Sub


    ''' <summary>
    ''' Processes one file, named by aaa5(3) inside folder aaa5(2), for caltech1r. A .bmp or .jpg no
    ''' larger than 1200 by 900 that is not entirely grayscale is cropped to a centred square, saved
    ''' to aaa5(4), scaled by shuku2 to dlenx by dleny and saved again to a165, both times under the
    ''' name in aaa5(5). ret1 = 0 is set only on that path; every rejection falls through into the
    ''' ERR1 label and so leaves ret1 = 1, just as a run-time error does.
    ''' </summary>
    Sub caltech11()
        Dim fromimage As Bitmap
        '白黒画像作成
        On Error GoTo ERR1

        ' The last three characters are compared as written, so upper-case extensions such as JPG
        ' are rejected, and so is the empty name from an exhausted Dir search. For accepted files
        ' the stored name drops a dot and three-letter extension and appends the folder number l,
        ' so equal file names in different folders stay distinct.
        If Microsoft.VisualBasic.Right(aaa5(3), 3) = "bmp" Or Microsoft.VisualBasic.Right(aaa5(3), 3) = "jpg" Then
            
            '画像複写保管ファイル名
            aaa5(5) = Microsoft.VisualBasic.Left(aaa5(3), Len(aaa5(3)) - 4) & "-" & l & ".bmp"
            aaa5(6) = aaa5(2) & "\" & aaa5(3)           '画像ファイル名
            fromimage = New Bitmap(aaa5(6))         'ファイル取込
            pn = fromimage.Width
            pn1 = fromimage.Height

            '１２００ｘ９００以下の場合作成
            If pn <= 1200 And pn1 <= 900 Then
                '白黒画像化
                k = 0
                ' Counts pixels whose hue is 0. Color.GetHue returns 0 whenever R, G and B are
                ' equal, so a grayscale picture gives k = pn * pn1 and is skipped; a pure red
                ' pixel also has hue 0 and is counted the same way.
                For y1 = 0 To pn1 - 1
                Application.DoEvents()
                    For x1 = 0 To pn - 1
                        flevc = fromimage.GetPixel(x1, y1)          'rgb値取り込み
                        v = flevc.GetHue                            '黒0
                        If v = 0 Then k = k + 1
                    Next
                Next

                '白黒画像でない場合
                If k <> pn * pn1 Then

                    '白黒画像作成＆表示
                    k = 0
                    ' Copies the whole picture into the shared planes; the cropping below works in
                    ' place on these arrays, so fromimage is not read again.
                    For y1 = 0 To pn1 - 1
                        For x1 = 0 To pn - 1
                            flevc = fromimage.GetPixel(x1, y1)          'rgb値取り込み
                            rimg(x1, y1) = flevc.R
                            gimg(x1, y1) = flevc.G
                            bimg(x1, y1) = flevc.B
                        Next
                    Next
                  
                    '正方画像作成
                    If pn < pn1 Then
                        ' Crops rows so the height matches the width, keeping the middle. For 300
                        ' x 400 the difference 100 gives j = 50, j1 = 51 and j2 = 350, so rows 50
                        ' to 349 are kept; for 300 x 401 the odd difference also gives j2 = 350,
                        ' and the extra row goes to the bottom margin.
                        j = Math.Floor((pn1 - pn) / 2)
                        If j * 2 = (pn1 - pn) Then
                            j1 = j + 1
                            j2 = pn1 - j
                        Else
                            j1 = j + 1
                            j2 = pn1 - 1 - j
                        End If


                        For x1 = 0 To pn - 1
                            i1 = 0
                            ' Row y1 moves up to row y1 - j; since the destination never lies
                            ' below the source and rows are visited top-down, no row is
                            ' overwritten before it has been read.
                            For y1 = j1 - 1 To j2 - 1
                                flevc = Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1))
                                rimg(x1, i1) = flevc.R
                                gimg(x1, i1) = flevc.G
                                bimg(x1, i1) = flevc.B
                                i1 = i1 + 1
                            Next
                        Next
                        ' After the loop i1 equals the number of rows kept, which is pn, so the
                        ' square size is taken from the count.
                        pn1 = i1 '正方化 pn1
                    ElseIf pn <> pn1 Then
                        ' Same crop along the width for wide pictures. For 500 x 375 the
                        ' difference 125 gives j = 62, j1 = 63 and j2 = 437, so columns 62 to 436,
                        ' 375 of them, are kept. Square pictures skip both branches.
                        j = Math.Floor((pn - pn1) / 2)
                        If j * 2 = (pn - pn1) Then
                            j1 = j + 1
                            j2 = pn - j
                        Else
                            j1 = j + 1
                            j2 = pn - j - 1
                        End If

                        For y1 = 0 To pn1 - 1
                            i1 = 0
                            For x1 = j1 - 1 To j2 - 1
                                flevc = Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1))
                                rimg(i1, y1) = flevc.R
                                gimg(i1, y1) = flevc.G
                                bimg(i1, y1) = flevc.B
                                i1 = i1 + 1
                            Next
                        Next
                        pn = i1 '正方化 pn
                    End If


                    pninte = pn
                    pn1inte = pn1
                    Dim side1img As New Bitmap(pninte, pn1inte)      '白黒正方処理画像

                    For y1 = 0 To pn1 - 1
                        For x1 = 0 To pn - 1
                            side1img.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))
                        Next
                    Next
                    'ファイル名
                    filename = aaa5(4) & "\" & aaa5(5)
                    ' First saved copy: the square crop at full resolution, in folder aaa5(4).
                    side1img.Save(filename)

                    '縮小拡大
                    filename5 = filename
                    ' shuku2 draws PictureBox4.Image, so it must hold the square picture first.
                    ' Image.FromFile keeps that file open while the image is shown; the one before is
                    ' released.
                    Dim img0 As Image = ftt.PictureBox4.Image
                    ftt.PictureBox4.Image = Image.FromFile(filename)      '修正画像
                    If img0 IsNot Nothing Then img0.Dispose()
                    ' shuku2 takes its scale from the size of the file in filename5, set above to
                    ' this same square file, and scales to kuhan1 by kuhan2. dlenx and dleny are
                    ' among the header values that autostudy and the nuralb routines load with
                    ' Input, so they hold whatever header was read last.
                    kuhan1 = dlenx '縮小範囲Ｘ
                    kuhan2 = dleny
                    Call shuku2()

                    ' shuku2 has replaced pn, pn1 and the three planes with the scaled picture, so
                    ' the second bitmap is built at the new size; shuku2's ret flag is not
                    ' consulted here.
                    pninte = pn
                    pn1inte = pn1
                    Dim side2img As New Bitmap(pninte, pn1inte)      '白黒正方処理画像

                    For y1 = 0 To pn1 - 1
                        For x1 = 0 To pn - 1
                            side2img.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))
                        Next
                    Next
                    'ファイル名
                    filename = a165 & "\" & aaa5(5)
                    ' Second copy, scaled, in a165 under the same name; the list.txt entries
                    ' written by caltech1r refer to this file.
                    side2img.Save(filename)
                    fromimage.Dispose()
                    side1img.Dispose()
                    side2img.Dispose()
                    ret1 = 0
                    Exit Sub
                End If

            End If


        End If

' Reached on error and also by falling through from every rejection test above; fromimage is still
' Nothing when the extension test failed before the Bitmap was created.
ERR1:
        If fromimage IsNot Nothing Then fromimage.Dispose()

        ret1 = 1
        Exit Sub

    End Sub

    ''' <summary>
    ''' Scales the picture to kuhan1 by kuhan2 and leaves it in rimg, gimg and bimg, with its size
    ''' in pn and pn1; ret = 1 signals failure. The drawing source is PictureBox4.Image while the
    ''' scale factors come from the size of the file in filename5, so both must hold the same
    ''' picture. Example: a 300 x 300 file with a 32 x 32 target gives v1 = v2 = 32 / 300, about
    ''' 0.107, and pn = pn1 = 32 afterwards.
    ''' </summary>
    Sub shuku2()
        '縮小拡大
        ret = 0
        On Error GoTo ERR1

        Dim fromImage As Bitmap = New Bitmap(filename5)   'ファイル取込'縮小拡大画像作成

        pn = fromImage.Width
        pn1 = fromImage.Height

        v1 = kuhan1 / pn
        v2 = kuhan2 / pn1

        '拡大の場合640x480size
        If ftt.PictureBox3.Image IsNot Nothing Then ftt.PictureBox3.Image.Dispose()
        ' When either factor enlarges, a fixed 640 x 480 canvas is used; when both shrink, a copy
        ' of the source gives a canvas at least as large as the result. In both cases only the
        ' top-left pn * v1 by pn1 * v2 area holds the drawing, and the rest is the cleared form
        ' colour.
        If v1 > 1 Or v2 > 1 Then
            ftt.PictureBox3.Width = 640
            ftt.PictureBox3.Height = 480
            ftt.PictureBox3.Image = New Bitmap(ftt.PictureBox3.Width, ftt.PictureBox3.Height)
        Else
            ftt.PictureBox3.Image = New Bitmap(filename5)          '縮小画像
        End If

        g = Graphics.FromImage(ftt.PictureBox3.Image)
        g.Clear(ftt.BackColor)
        g.ResetTransform()
        g.ScaleTransform(v1, v2)
        ' Drawing at 0, 0 under the scale transform puts the scaled picture in the top-left corner
        ' of the canvas.
        g.DrawImage(ftt.PictureBox4.Image, 0, 0)
        g.Dispose()

        ' A separate Bitmap copy is read with GetPixel, so the PictureBox image is not touched
        ' during the pixel loop.
        Dim fromImage5 As Bitmap = New Bitmap(ftt.PictureBox3.Image)

        pn = pn * v1
        pn1 = pn1 * v2
        ' The size check comes after drawing: a result wider than 640 or taller than 480 is
        ' refused with ret = 1, the planes keep their earlier contents, and pn and pn1 are left at
        ' the oversize values.
        If pn > 640 Or pn1 > 480 Then
            ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(shuku2): " & "縮小拡大画像は配列640x480より大きくできません。" & vbCrLf
            fromImage.Dispose()
            fromImage5.Dispose()
            ret = 1
            Exit Sub
        End If

        For y1 = 0 To pn1 - 1
        Application.DoEvents()
            For x1 = 0 To pn - 1
                flevc = fromImage5.GetPixel(x1, y1)          'rgb値取り込み
                rimg(x1, y1) = flevc.R
                gimg(x1, y1) = flevc.G
                bimg(x1, y1) = flevc.B

            Next
        Next

        fromImage.Dispose()
        fromImage5.Dispose()
        Exit Sub

' Any error, such as a missing file, ends here with ret = 1 and a note appended to TextBox1.
ERR1:
        ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(shuku2): " & "画像ファイルがない等のエラーです。" & vbCrLf
        If fromImage IsNot Nothing Then fromImage.Dispose()
        ret = 1
        Exit Sub

    End Sub
    ''' <summary>
    ''' Makes altered copies of the images listed in cifar10tr\list.txt, choosing the operation by
    ''' the number typed into the InputBox. Options below 7 read each (name, class) pair, save the
    ''' changed image as &lt;name&gt;s.bmp in cifar10-2x and copy the pair, with the new name, into
    ''' that folder's list.txt. Option 7 only writes a list capped per class, and option 8 only
    ''' creates the cifar10-4x and cifar10-3x folders. aa1 must hold the base folder.
    ''' </summary>
    Sub dirread2()

        'cifar10 と listを読んで転送
        a200 = InputBox("0:左右反転 1:上下反転 2:白黒反転  5:縮小 6:拡大後元に 7:list作成 8:２個分け作成")
        '半角数値 入力
        l1 = Val(a200)
        On Error GoTo ERR1

        If l1 <= 7 Then
            aaa5(0) = aa1 & "\cifar\cifar10tr\"
            a165 = aa1 & "\cifar\cifar10-2x"

            If System.IO.Directory.Exists(a165) = False Then
                MkDir(a165)                                ' ディレクトリが存在しない場合に作成する 
            End If

            MsgBox(a165 & "作成")
            aaa5(1) = a165 & "\"
        End If


        If l1 = 8 Then
            aaa5(0) = aa1 & "\cifar\cifar10tr\"

            a165 = aa1 & "\cifar\cifar10-4x"

            If System.IO.Directory.Exists(a165) = False Then
                MkDir(a165)                                ' ディレクトリが存在しない場合に作成する 
            End If
            MsgBox(a165 & "作成")
            aaa5(1) = a165 & "\"


            a165 = aa1 & "\cifar\cifar10-3x"

            If System.IO.Directory.Exists(a165) = False Then
                MkDir(a165)                                ' ディレクトリが存在しない場合に作成する 
            End If
            MsgBox(a165 & "作成")
            aaa5(2) = a165 & "\"

        End If
        l = 0

        If l1 < 7 Then      '転送のあり

        FileOpen(3, aaa5(0) & "list.txt", OpenMode.Input)
        FileOpen(4, aaa5(1) & "list.txt", OpenMode.Output)

        Do While Not EOF(3)
            Application.DoEvents()
            l = l + 1
            ftt2.TextBox1.Text = l
            Input(3, filename5)
            Input(3, ic2)
            ' The new name drops the last four characters and adds s, so a12.png becomes a12s.bmp;
            ' Trim removes surrounding spaces.
            a165 = Microsoft.VisualBasic.Left(filename5, Len(filename5) - 4) & "s" & ".bmp" '転送ファイル名

            a165 = Trim(a165)
            WriteLine(4, a165)
            WriteLine(4, ic2)
            filename = aaa5(0) & filename5      '入力ファイル

            Dim img1 As New Bitmap(filename)
            pninte = img1.Width
            pn1inte = img1.Height

            Dim img13 As New Bitmap(pninte, pn1inte)

            ' Mirror: column x1 goes to column width - 1 - x1, so in a 32-wide picture column 0
            ' becomes 31. For the second record only, pset receives the original pixel and its
            ' mirrored copy one picture height lower.
            If l1 = 0 Then
                '左右反転処理
                For y1 = 0 To pn1inte - 1
                    For x1 = 0 To pninte - 1

                        flevc = img1.GetPixel(x1, y1)          'rgb値取り込み
                        j1 = pninte - 1 - x1
                        img13.SetPixel(j1, y1, Color.FromArgb(flevc.R, flevc.G, flevc.B))
                        If l = 2 Then
                            pset(x1, y1, Color.FromArgb(flevc.R, flevc.G, flevc.B))
                            pset(j1, y1 + pn1inte, Color.FromArgb(flevc.R, flevc.G, flevc.B))
                        End If
                    Next
                Next
            ElseIf l1 = 1 Then
                '上下反転
                For x1 = 0 To pninte - 1
                    ' Upside-down flip: row y1 goes to height - 1 - y1; the loop runs column by
                    ' column, but the mapping does not depend on the order.
                    For y1 = 0 To pn1inte - 1

                        flevc = img1.GetPixel(x1, y1)          'rgb値取り込み
                        j1 = pn1inte - 1 - y1
                        img13.SetPixel(x1, j1, Color.FromArgb(flevc.R, flevc.G, flevc.B))
                        If l = 2 Then
                            pset(x1, y1, Color.FromArgb(flevc.R, flevc.G, flevc.B))
                            pset(x1, j1 + pn1inte, Color.FromArgb(flevc.R, flevc.G, flevc.B))
                        End If
                    Next
                Next
            ElseIf l1 = 2 Then
                '白黒反転処理
                For x1 = 0 To pninte - 1
                    For y1 = 0 To pn1inte - 1

                        flevc = img1.GetPixel(x1, y1)          'rgb値取り込み
                        ' GetBrightness is (max + min) / 2 of the channels on a 0 to 1 scale, so
                        ' 255 * (1 - h) turns white into 0, black into 255 and a mid-gray of 0.5
                        ' into about 127; the value is written as a gray pixel. The pset preview
                        ' here is for the first record.
                        h = flevc.GetBrightness              '白1 -> 0
                        rlev = 255 * (1 - h)             '黒255 -> 0

                        rimg(x1, y1) = rlev
                        img13.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), rimg(x1, y1), rimg(x1, y1)))
                        If l = 1 Then
                            pset(x1, y1, Color.FromArgb(rimg(x1, y1), rimg(x1, y1), rimg(x1, y1)))
                            pset(x1, y1 + pn1inte, Color.FromArgb(rimg(x1, y1), rimg(x1, y1), rimg(x1, y1)))
                        End If
                    Next
                Next
            ElseIf l1 = 5 Then
                '縮小拡大
                'size変更する場合
                Dim img0 As Image = ftt.PictureBox4.Image
                ' Scaling option: the picture goes into PictureBox4 and its path into filename5
                ' because shuku2 reads both; the target size is whatever kuhan1 and kuhan2 already
                ' hold, since nothing in this procedure sets them.
                ftt.PictureBox4.Image = Image.FromFile(filename)      '修正画像
                If img0 IsNot Nothing Then img0.Dispose()
                filename5 = filename
                Call shuku2()
                pninte = pn
                pn1inte = pn1
                Dim img133 As New Bitmap(pninte, pn1inte)

                For x1 = 0 To pn - 1
                    For y1 = 0 To pn1 - 1

                        img133.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))
                        pset(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))
                    Next
                Next
                filename = aaa5(1) & a165
                img133.Save(filename)

                ' Jumps past the common save, so the blank img13 does not overwrite the scaled
                ' file that has the same name.
                GoTo Label0


            ElseIf l1 = 6 Then
                '拡大後元に
                'size変更する場合
                Dim img0 As Image = ftt.PictureBox1.Image
                ftt.PictureBox1.Image = Image.FromFile(filename)      '修正画像
                If img0 IsNot Nothing Then img0.Dispose()
              
                ' Enlarges by 1.1 through shuku, then cuts a window of the original size out of
                ' the middle, a slight zoom-in. i1 and j1 are that window's top-left offset,
                ' computed from whatever size shuku leaves in pn and pn1.
                kuhan1 = pninte * 1.1 '縮小範囲Ｘ
                kuhan2 = pn1inte * 1.1
                Call shuku()
                i1 = (pn - pninte) / 2 + 1
                j1 = (pn1 - pn1inte) / 2 + 1


                For y1 = 0 To pn1inte - 1
                    For x1 = 0 To pninte - 1
                        ' In-place move toward the origin: the source index i1 + x1 is never below
                        ' x1 while the offsets are not negative, and rows go top-down, so each
                        ' source pixel is read before it can be overwritten.
                        rimg(x1, y1) = rimg(i1 + x1, j1 + y1)
                        gimg(x1, y1) = gimg(i1 + x1, j1 + y1)
                        bimg(x1, y1) = bimg(i1 + x1, j1 + y1)

                    Next
                Next
                For y1 = 0 To pn1inte - 1
                    For x1 = 0 To pninte - 1

                        img13.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))
                    Next
                Next

            End If
            ' Common save for options 0, 1, 2 and 6: img13 goes to the output folder under the new
            ' name held in a165.
            filename = aaa5(1) & a165
            img13.Save(filename)

Label0:
            img1.Dispose()
            img13.Dispose()
        Loop
        ElseIf l1 = 7 Then
            'list作成only
            FileOpen(3, aaa5(0) & "list.txt", OpenMode.Input)
            FileOpen(4, aaa5(1) & "list.txt", OpenMode.Output)

            ' Option 7: iw9 counts entries per class 0 to 9, and at most i2 = 1000 per class are
            ' listed. This For loop also leaves l at 10, and from here l1 counts the files
            ' actually listed.
            For l = 0 To 9
                iw9(l) = 0
            Next
            i2 = 1000
            l1 = 0
            Do While Not EOF(3)
                Application.DoEvents()
                Input(3, filename5)
                Input(3, ic2)

                ' The class count is raised before the existence test, so a listed file that is
                ' missing still uses up one of its class's 1000 places.
                iw9(ic2) = iw9(ic2) + 1
                If iw9(ic2) <= i2 Then

                    filename = aaa5(0) & filename5

                    If System.IO.File.Exists(filename) Then
                        l1 = l1 + 1
                    Else
                        ' Missing files are left out of the new list and skip the progress
                        ' display.
                        GoTo Label1
                    End If

                    ftt2.TextBox1.Text = l1
                    a165 = Microsoft.VisualBasic.Left(filename5, Len(filename5) - 4) & "s" & ".bmp" '転送ファイル名

                    a165 = Trim(a165)
                    WriteLine(4, a165)
                    WriteLine(4, ic2)

                End If
Label1:
                Loop

        End If

        FileClose(3)
        FileClose(4)
        FileClose(5)


    MsgBox("dirread2 正常終了 " & i & "＋" & j & "個")

        Exit Sub

' Only channels 3 and 4 are closed on the error path.
ERR1:
        FileClose(3, 4)
        MsgBox("dirread2 エラー終了")

    End Sub

    ''' <summary>
    ''' Builds rotated copies of up to 20000 images listed in cifar10\list.txt into cifar10-5x, with
    ''' a matching list.txt. Each image is rotated by a random angle through shukur with rotation
    ''' and cropping on, saved to aa1\tmp, then reloaded and passed through shukur again with both
    ''' off to bring it back to 32 x 32 before the final save. rimgx, gimgx and bimgx are shukur's
    ''' working planes; they are sized here and erased at the end of the normal path.
    ''' </summary>
    Sub dirread2r()
        'ランダム cifar10 と listを読んで転送５倍
        ReDim rimgx(0 To 560, 0 To 480)
        ReDim gimgx(0 To 560, 0 To 480)
        ReDim bimgx(0 To 560, 0 To 480)
       
        Dim men As Single

        ' men approximates pi; w8(0) = ido1 / 180 * men turns the angle into radians, so 10
        ' degrees gives about 0.1745.
        men = 3.1415926

        On Error GoTo ERR1

        aaa5(0) = aa1 & "\cifar\cifar10\"


        aaa5(1) = aa1 & "\cifar\cifar10-5x"

        If System.IO.Directory.Exists(aaa5(1)) = False Then
            MkDir(aaa5(1))                                ' ディレクトリが存在しない場合に作成する 
        End If
        MsgBox(aaa5(1) & "作成")
        aaa5(1) = aaa5(1) & "\"


        ' Target size for both shukur passes.
        kuhan1 = 32  '縮小範囲Ｘ
        kuhan2 = 32


        ' Randomize seeds Rnd from the system timer, so each run draws different angles.
        Randomize()
        l = 0
        FileOpen(3, aaa5(0) & "list.txt", OpenMode.Input)
        FileOpen(4, aaa5(1) & "list.txt", OpenMode.Output)

        Do While Not EOF(3)
            Application.DoEvents()
            l = l + 1
            ftt2.TextBox1.Text = l
            If l > 20000 Then Exit Do
            ' Rnd returns a value in [0, 1), so the angle lies in [-20, 20) degrees, one fresh
            ' angle per record.
            ido1 = (Rnd() * 2 - 1) * 20 '回転角度
            Input(3, filename5)
            Input(3, ic2)

            a165 = Microsoft.VisualBasic.Left(filename5, Len(filename5) - 4) & "s" & ".bmp" '転送ファイル名

            a165 = Trim(a165)
            WriteLine(4, a165)
            WriteLine(4, ic2)
            filename = aaa5(0) & filename5

            Dim img0 As Image = ftt.PictureBox1.Image
            ftt.PictureBox1.Image = Image.FromFile(filename)      '修正画像
            If img0 IsNot Nothing Then img0.Dispose()


            '縮小拡大処理
            'PictureBox3に表示
            w8(0) = ido1 / 180 * men
            ' shukur recomputes w8(1), w8(2), w8(4) and w8(5) from the freshly read size whenever
            ' i6 = 1, while pn and pn1 here still hold the previous picture's size, so only w8(0)
            ' reaches shukur as set. w8(4) is half the diagonal and w8(5) the diagonal's angle;
            ' for 32 x 32 with no rotation they are 22.63 and pi / 4, and the offsets cx and cy
            ' both come out 0.
            w8(4) = Math.Sqrt((pn * pn) / 4 + (pn1 * pn1 / 4))
            w8(5) = Math.Atan(pn1 / pn)
            'cx
            w8(1) = pn / 2 - Math.Cos(w8(5) + w8(0)) * w8(4)
            'cy
            w8(2) = pn1 / 2 - Math.Sin(w8(5) + w8(0)) * w8(4)
            ' i6 = 1 makes shukur add the translation by w8(1), w8(2), and j6 = 1 makes it crop
            ' the rotated result to an inner window. i6 also selects the network mode in nurala
            ' and w11set, and this procedure leaves it at 0.
            i6 = 1 '回転指示
            j6 = 1
            

            Call shukur()

            pninte = pn
            pn1inte = pn1
            Dim img133 As New Bitmap(pninte, pn1inte)

            For x1 = 0 To pn - 1
                For y1 = 0 To pn1 - 1

                    img133.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))
                Next
            Next
            ' The rotated, cropped intermediate goes to aa1\tmp under the output name; shukur
            ' takes its size from filename and draws PictureBox1.Image, so both are pointed at
            ' this file before the second pass.
            filename5 = aa1 & "\tmp\" & a165
            img133.Save(filename5)
            img133.Dispose()
            filename = filename5

            img0 = ftt.PictureBox1.Image
            ftt.PictureBox1.Image = Image.FromFile(filename)      '修正画像
            img0.Dispose()
            ' With the angle at 0 and i6 = j6 = 0, the second pass only scales the cropped picture
            ' back to 32 x 32 and copies the x planes into rimg unchanged.
            ido1 = 0
            w8(0) = ido1 / 180 * men  '0にして縮小拡大


            i6 = 0 '縮小拡大
            j6 = 0

            Call shukur()

            pninte = pn
            pn1inte = pn1

            Dim img134 As New Bitmap(pninte, pn1inte)

            For x1 = 0 To pn - 1
                For y1 = 0 To pn1 - 1

                    img134.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))

                Next
            Next
            filename = aaa5(1) & a165
            img134.Save(filename)
            img134.Dispose()


        Loop

        FileClose(3)
        FileClose(4)
        Erase rimgx
        Erase gimgx
        Erase bimgx
        MsgBox("dirread2r 正常終了")

        Exit Sub

ERR1:
        MsgBox("dirread2r エラー終了")

    End Sub
    ''' <summary>
    ''' Draws PictureBox1.Image onto PictureBox2's bitmap, rotated by ido1 degrees, shifted by
    ''' w8(1), w8(2) when i6 = 1, and scaled to kuhan1 by kuhan2, with the scale factors taken from
    ''' the size of the file in filename. The pixels go into rimgx, gimgx and bimgx, then into rimg,
    ''' gimg and bimg, either whole (j6 = 0) or as a centred window that trims the corners a
    ''' rotation leaves empty (j6 = 1). pn and pn1 end as the size copied, and ret = 1 reports an
    ''' oversize result or an error.
    ''' </summary>
    Sub shukur()
        '縮小拡大
        ret = 0
        On Error GoTo ERR1

        Dim fromImage As Bitmap = New Bitmap(filename)   'ファイル取込'縮小拡大画像作成

        pn = fromImage.Width
        pn1 = fromImage.Height

        v1 = kuhan1 / pn
        v2 = kuhan2 / pn1

        '拡大の場合640x480size
        If ftt.PictureBox2.Image IsNot Nothing Then ftt.PictureBox2.Image.Dispose()
        If v1 > 1 Or v2 > 1 Then
            ftt.PictureBox2.Width = 640
            ftt.PictureBox2.Height = 480
            ftt.PictureBox2.Image = New Bitmap(ftt.PictureBox2.Width, ftt.PictureBox2.Height)
        Else
            ftt.PictureBox2.Image = New Bitmap(filename)          '縮小画像
        End If

        g = Graphics.FromImage(ftt.PictureBox2.Image)
        g.Clear(ftt.BackColor)
        g.ResetTransform()

        ' RotateTransform takes degrees, while the cosine terms below use the radian value in
        ' w8(0); both must describe the same angle.
        g.RotateTransform(ido1)
        If i6 = 1 Then
            w8(4) = Math.Sqrt((pn * pn) / 4 + (pn1 * pn1 / 4))
            w8(5) = Math.Atan(pn1 / pn)
            'cx
            w8(1) = pn / 2 - Math.Cos(w8(5) + w8(0)) * w8(4)
            'cy
            w8(2) = pn1 / 2 - Math.Sin(w8(5) + w8(0)) * w8(4)
            g.TranslateTransform(w8(1), w8(2))

        End If
        ' GDI+ prepends each new transform by default, so with rotate, translate and scale set in
        ' that order, each point is scaled first, then shifted, then rotated about the canvas
        ' origin.
        g.ScaleTransform(v1, v2)
        g.DrawImage(ftt.PictureBox1.Image, 0, 0)
        g.Dispose()

        Dim fromImage5 As Bitmap = New Bitmap(ftt.PictureBox2.Image)

        pn = pn * v1
        pn1 = pn1 * v2
        If pn > 640 Or pn1 > 480 Then
            ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(shuku): " & "縮小拡大画像は配列640x480より大きくできません。" & vbCrLf
            fromImage.Dispose()
            fromImage5.Dispose()
            ret = 1
            Exit Sub
        End If

        ' The scaled area is first copied into the x planes so that the crop below can read from
        ' them while it writes rimg.
        For y1 = 0 To pn1 - 1
            Application.DoEvents()
            For x1 = 0 To pn - 1
                flevc = fromImage5.GetPixel(x1, y1)          'rgb値取り込み
                rimgx(x1, y1) = flevc.R
                gimgx(x1, y1) = flevc.G
                bimgx(x1, y1) = flevc.B

            Next
        Next


        ' Crop for a rotated picture. For a positive angle w8(6) = 0.5 * pn1 / cos(w8(5) - w8(0)),
        ' and the half-widths w8(7), w8(8) are w8(6) / w8(4) times pn / 2 and pn1 / 2. With pn =
        ' pn1 = 32 and 10 degrees, w8(5) = pi / 4, w8(6) is about 19.5 and w8(7) = w8(8) about
        ' 13.8, so x and y run from about 2 to 30. With no rotation the window runs 0 to 32, both
        ' bounds inclusive.
        If j6 = 1 Then
            'ある
            '座標変換４ r=√(pn*pn/4+pn1*pn1/4)
            w8(4) = Math.Sqrt((pn * pn) / 4 + (pn1 * pn1 / 4))
            'atan判断
            w8(5) = Math.Atan(pn / pn1)

            'sin判断
            If ido1 >= 0 Then
                w8(6) = 0.5 * pn1 / Math.Cos(w8(5) - w8(0))
                w8(7) = w8(6) / w8(4) * pn / 2
                w8(8) = w8(6) / w8(4) * pn1 / 2

                i1 = pn / 2 - w8(7)
                i2 = pn / 2 + w8(7)
                j1 = pn1 / 2 - w8(8)
                j2 = pn1 / 2 + w8(8)
                'length横
                w8(9) = Math.Cos(w8(5) - w8(0)) / Math.Cos(w8(5))
            Else

                ' A negative angle uses w8(5) + w8(0), which equals the positive case for the same
                ' magnitude, so the window depends only on the size of the angle.
                w8(6) = 0.5 * pn1 / Math.Cos(w8(5) + w8(0))
                w8(7) = w8(6) / w8(4) * pn / 2
                w8(8) = w8(6) / w8(4) * pn1 / 2

                i1 = pn / 2 - w8(7)
                i2 = pn / 2 + w8(7)
                j1 = pn1 / 2 - w8(8)
                j2 = pn1 / 2 + w8(8)
                'length横
                w8(9) = Math.Cos(w8(5) + w8(0)) / Math.Cos(w8(5))
            End If
            'length縦
            w8(10) = w8(4) / w8(6)
            ' i and j count written columns and rows from 0, so the crop starts at the origin of
            ' rimg and its size is i + 1 by j + 1 after the loops.
            j = -1
            For y1 = j1 To j2
                j = j + 1
                Application.DoEvents()
                i = -1
                For x1 = i1 To i2      '座標小数点だが近似整数
                    i = i + 1  '座標変換
                    rimg(i, j) = rimgx(x1, y1)
                    gimg(i, j) = gimgx(x1, y1)
                    bimg(i, j) = bimgx(x1, y1)
                Next
            Next
            pn = i + 1
            pn1 = j + 1
        Else
            ' Without cropping, the planes are copied as they are, at the scaled size pn by pn1.
            For y1 = 0 To pn1 - 1
                Application.DoEvents()
                For x1 = 0 To pn - 1
                    rimg(x1, y1) = rimgx(x1, y1)
                    gimg(x1, y1) = gimgx(x1, y1)
                    bimg(x1, y1) = bimgx(x1, y1)
                Next
            Next

        End If

        fromImage.Dispose()
        fromImage5.Dispose()
        Exit Sub

' Any error ends here with ret = 1 and a note appended to TextBox1.
ERR1:
        ftt.TextBox1.Text = ftt.TextBox1.Text & "ERR(shukur): " & "画像ファイルがない等のエラーです。" & vbCrLf
        If fromImage IsNot Nothing Then fromImage.Dispose()
        ret = 1
        Exit Sub

    End Sub

    ''' <summary>
    ''' Converts two binary files into bitmaps plus a list: filename5 supplies 28 x 28 pixel bytes
    ''' per picture and filename11 one label byte per picture, read in step. Each picture k is saved
    ''' as &lt;k&gt;-&lt;label&gt;.bmp in a165 with its values inverted, and the name and label are
    ''' written as a pair to list.txt. j2 must be set and both files must exist; the readers are
    ''' closed only after the last picture.
    ''' </summary>
    Sub mnist()
        i3 = 1
        ' j2 = 0 writes 60000 images to \mnist\mnist; j2 = 1 writes 10000 to \mnist\mnisttr, the
        ' folders that autostudy reads for dlenz 0. Any other value keeps the previous a165 and i2.
        If j2 = 0 Then
            a165 = aa1 & "\mnist\mnist"
            i2 = 60000
        ElseIf j2 = 1 Then
            a165 = aa1 & "\mnist\mnisttr"
            i2 = 10000
        End If


        If System.IO.Directory.Exists(a165) = False Then
            MkDir(a165)
        End If


        FileOpen(3, a165 & "\list.txt", OpenMode.Output)

        Dim fs As New System.IO.FileStream(filename5, System.IO.FileMode.Open)
        Dim br As New System.IO.BinaryReader(fs)

        Dim fs2 As New System.IO.FileStream(filename11, System.IO.FileMode.Open)
        Dim br2 As New System.IO.BinaryReader(fs2)
        j1 = 1
        ' The header words are read and byte-swapped by rivhex but not kept; reading them moves
        ' the image stream past its 16 header bytes and, below, the label stream past its 8.
        i1 = br.ReadInt32
        j = rivhex()
        i1 = br.ReadInt32
        j = rivhex()
        i1 = br.ReadInt32
        j = rivhex()
        i1 = br.ReadInt32
        j = rivhex()

        i1 = br2.ReadInt32
        j = rivhex()
        i1 = br2.ReadInt32
        j = rivhex()


        j1 = 0

        pn1a = 28
        pna = 28
        For k = i3 To i2
        Application.DoEvents()
        ftt2.TextBox1.Text = k

            ' One label byte per picture; for a single byte rivhex returns the value unchanged,
            ' because its hex text has at most two digits.
            i1 = br2.ReadByte
            k1 = rivhex()
            ' Names come from the running number and the label, so picture 5 with label 7 becomes
            ' 5-7.
            a200 = Val(k) & "-" & Val(k1)
            For y1 = 0 To pn1a - 1
                For x1 = 0 To pna - 1
                    ' Pixel bytes arrive row by row, 28 per row; storing 255 - b inverts them, so
                    ' byte 0 becomes white 255 and byte 255 becomes black 0.
                    i1 = br.ReadByte
                    rimg(x1, y1) = 255 - rivhex()


                Next
            Next

            WriteLine(3, a200 & ".bmp")
            WriteLine(3, k1)

            pninte = pna
            pn1inte = pn1a
            Dim side2img As New Bitmap(pninte, pn1inte)

            For y1 = 0 To pn1a - 1
                For x1 = 0 To pna - 1
                    side2img.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), rimg(x1, y1), rimg(x1, y1)))
                Next
            Next
            'ファイル名
            
            side2img.Save(a165 & "\" & a200 & ".bmp")


            side2img.Dispose()
        
        Next k
        MsgBox(a165 & "に画像(" & i2 & "個) とminist.txtを作成しました。")
        br.Close()
        br2.Close()
        FileClose(3)
    End Sub
    ''' <summary>
    ''' Reverses the byte order of the 32-bit value in the shared i1 and returns it, also leaving
    ''' the hex length in the shared j. &amp;H12345678 has 8 hex digits and comes back as
    ''' &amp;H78563412; a 7-digit value such as &amp;H1234567 is treated as 01234567 and becomes
    ''' &amp;H67452301. Values with fewer than 7 hex digits come back unchanged.
    ''' </summary>
    Function rivhex() As Integer

        'hex文字列に変換
        Dim d As String
        d = Hex(i1)

        'hex文字列を逆読みする
        Dim d1 As String
        d1 = d
        j = Len(d)
        '1234567 -> 123467000
        If j = 7 Then
            d1 = Microsoft.VisualBasic.Mid(d, 6, 2) & Microsoft.VisualBasic.Mid(d, 4, 2) & Microsoft.VisualBasic.Mid(d, 2, 2) & "0" & Microsoft.VisualBasic.Mid(d, 1, 1)

        ElseIf j = 8 Then
            d1 = Microsoft.VisualBasic.Mid(d, 7, 2) & Microsoft.VisualBasic.Mid(d, 5, 2) & Microsoft.VisualBasic.Mid(d, 3, 2) & Microsoft.VisualBasic.Mid(d, 1, 2)

        End If

       
        'i  12345678 or 1234567 -> 78563412
        '16進数文字列を、数値に変換します。
        rivhex = Val("&h" & d1)
        Exit Function

    End Function

    ''' <summary>
    ''' Scores every weight file listed in a training log. filename names a data file X.ext; X + o +
    ''' .ext must exist and lists weight file names after five header lines, and its copy X + oo +
    ''' .ext receives one result line per weight file plus a closing summary. The data file's header
    ''' is read first; then each weight file from the folder chosen by dlenz is loaded into w0m and
    ''' w1m and copied to omomi.txt there, after which nural is called with the data file reopened
    ''' on channel 2 and its results are read from j20 and l. draw4 finally plots the counts; when
    ''' tsui is 0 the run falls into ERR1.
    ''' </summary>
    Sub autostudy()
        '繰返 自動学習

        On Error GoTo ERR1
        a165 = filename
        j = Len(filename)

        ' Scans backwards for the last dot: for C:\d\ep.txt the names become C:\d\epo.txt and
        ' C:\d\epoo.txt. A name without a dot leaves j = 0, and Mid then raises an error, which
        ' ERR1 catches.
        Do While j >= 1

            If Mid(filename, j, 1) = "." Then
                Exit Do
            End If
            j = j - 1

        Loop
        filename1 = Mid(filename, 1, j - 1) & "o" & Microsoft.VisualBasic.Right(filename, Len(filename) - j + 1)   '元の重み
        If System.IO.File.Exists(filename1) = False Then
            'ファイルがない場合
            MsgBox("エラー(autostudy) " & filename1 & "が見つからない。")
            End
        End If
        aaa5(3) = Mid(filename, 1, j - 1) & "oo" & Microsoft.VisualBasic.Right(filename, Len(filename) - j + 1) 'op

        ' FileCopy replaces any older oo file, so each run starts its log from the o file's
        ' content and appends to it through channel 4 until the end.
        FileCopy(filename1, aaa5(3))        'get

        FileOpen(4, aaa5(3), OpenMode.Append) 'op

        isnap = 1 'スナップなし
        kei2 = 0
        aaa5(2) = " "

        ' The header fields come in a fixed order shared with nuralba, nuralbb, nuralb1 and
        ' nuralb2; gcou1 extra name fields follow only when dset = -1.
        FileOpen(2, filename, OpenMode.Input)
        Input(2, cnu)            'ニューロに戻す
        Input(2, singl)             'ニューロに戻す
        Input(2, dlenz)             'ニューロに戻す

        Input(2, dleny)             'ニューロに戻す
        Input(2, dlenx)             'ニューロに戻す

        Input(2, ipnum)             'ニューロに戻す
        Input(2, jhnum)             'ニューロに戻す
        Input(2, kout)             'ニューロに戻す
        Input(2, dset)              'ニューロに戻す、  0読込画像、-1入力層数
        Input(2, gcou1)            'ニューロに戻す

        Input(2, I4)
        Input(2, omom)              'ニューロに戻す
        Input(2, tsui)              'ニューロに戻す

        Input(2, ido1)              'ニューロに戻す
        Input(2, ido2)              'ニューロに戻す
        Input(2, j4)              'ニューロに戻す

        Dim kcount As Integer

        If dset = -1 Then
            '特別な名前
            For i = 0 To gcou1 - 1
                Input(2, y1m(i))             'ニューロに戻す

            Next
        End If

        If tsui <> 0 Then

            FileClose(2)
  
            ' dlenz picks the folder pair; aaa5(4) is where the listed weight files must lie, and
            ' aaa5(5) is not read in this procedure. Any other dlenz leaves both unchanged.
            If dlenz = 0 Then
                '2-2入力
                '2-2入力、2-2入力
                aaa5(4) = aa1 & "\mnist\mnist\"             '文字列の長さは１２５文字まで
         
                aaa5(5) = aa1 & "\mnist\mnisttr\"
            ElseIf dlenz = 1 Then
                '2-2入力
                '2-2入力、2-2入力
        
                aaa5(4) = aa1 & "\caltech\caltech\"
                aaa5(5) = aa1 & "\caltech\caltechtr\"

            ElseIf dlenz = 2 Then
                '2-3入力
                '2-3入力、2-3入力
      
                aaa5(4) = aa1 & "\cifar\cifar10\"
                aaa5(5) = aa1 & "\cifar\cifar10tr\"

            ElseIf dlenz = 3 Then
                '2-3入力
                '4-4入力
                aaa5(4) = aa1 & "\iris\iris\"
                aaa5(5) = aa1 & "\iris\iristr\"

            ElseIf dlenz = 4 Then
                '2-3入力
                '4-4入力
                aaa5(4) = aa1 & "\iris\credit\"
                aaa5(5) = aa1 & "\iris\creditr\"

            End If



            ' ReDim bounds are inclusive, so w0m holds (jhnum + 1) x (ipnum + 1) values and w1m
            ' (kout + 1) x (jhnum + 1), matching the loops below.
            ReDim w0m(jhnum, ipnum)
            ReDim w1m(kout, jhnum)


            FileOpen(5, filename1, OpenMode.Input)

            ' The first five lines of the o file are skipped as header; every field after them is
            ' taken as one weight file name.
            For j = 1 To 5
                aaa5(1) = LineInput(5)
            Next j


            kcount = 0

            Do While Not EOF(5)
            Application.DoEvents()

            Input(5, aaa5(1))


            ' The scan stops at the first listed name not present in aaa5(4), even if later ones
            ' exist.
            If System.IO.File.Exists(aaa5(4) & aaa5(1)) = False Then Exit Do
            kcount = kcount + 1
            ftt2.TextBox2.Text = kcount

            FileOpen(1, aaa5(4) & aaa5(1), OpenMode.Input)       'op
            Application.DoEvents()

            ' A weight file is the whole w0 block (i outer, j inner) followed by the w1 block (j
            ' outer, k from 1); if a file holds more than one such block, the last one read is
            ' kept. The same order is used to write omomi.txt and to fill the caches in the nuralb
            ' routines.
            Do While Not EOF(1)
                For i = 0 To ipnum
                    For j = 0 To jhnum
                        Input(1, w0m(j, i))          'ニューロに戻す

                    Next
                Next
                For j = 0 To jhnum
                    For k = 1 To kout
                        Input(1, w1m(k, j))          'ニューロに戻す

                    Next
                Next

            Loop
            FileClose(1)

            FileOpen(1, aaa5(4) & "omomi.txt", OpenMode.Output)        'op
            For i = 0 To ipnum
                For j = 0 To jhnum
                    WriteLine(1, w0m(j, i))

                Next
            Next
            For j = 0 To jhnum
                For k = 1 To kout
                    WriteLine(1, w1m(k, j))

                Next
            Next

            FileClose(1)
            '検証入力指定
            j2 = 1
            FileOpen(2, a165, OpenMode.Input)        'op
            nural()
            ' draw4 parses this line: the text between the first '-' and '.txt' must be a number
            ' no greater than 200, the count follows the five characters after '.txt', and the
            ' total follows '/'. Weight file names such as omomi-12.txt fit this.
            WriteLine(4, "trial 正常終了 omomiファイル" & aaa5(1) & "の正解件数" & j20 & "/" & l)
            ' Strictly greater, so among equal counts the earlier weight file stays the best.
            If kei2 < j20 Then
                kei2 = j20
                aaa5(2) = aaa5(1)
            End If

            FileClose(2)

            Loop

            FileClose(5)

            WriteLine(4, "最大正解数ファイル(" & aaa5(2) & ")の 正解件数" & kei2)
            FileClose(4)

            Call draw4()
            MsgBox("連続連続trial 正常終了　最大正解数ファイル(" & aaa5(2) & ")の 正解件数" & kei2)
            Exit Sub

        End If

' Any error, and the tsui = 0 case, ends here; Stop halts execution after the message.
ERR1:
        MsgBox("エラー(autostudy) 重み係数ファイル、指定繰返し番号あるか　調べて下さい。 ")
        Stop
    End Sub

    ''' <summary>
    ''' Recognises the single picture in filename. The weight caches are reallocated and all four
    ''' load flags cleared, the picture is tested for being grayscale, the user picks the mode that
    ''' nurala and w11set read from i6, and nurala reports the result. The colour mode 1 stops while
    ''' ipassword is 0. The caches are erased at the end, so each call reads the weight files again.
    ''' </summary>
    Sub nurals30()

        ReDim w11(10, 1)
        ReDim w0am(0 To 200, 0 To 2592)
        ReDim w1am(10, 0 To 200)


        ReDim w0bm(0 To 200, 0 To 2592)
        ReDim w1bm(10, 0 To 200)


        ReDim w0m(0 To 200, 0 To 2592)
        ReDim w1m(10, 0 To 200)
        ReDim w2m(0 To 200, 0 To 2592)
        ReDim w3m(10, 0 To 200)

        ' The nuralb routines load their weights only while their flag is 0, so clearing all four
        ' makes them fill the newly allocated caches.
        passa = 0
        passb = 0
        pass = 0
        pass1 = 0
        ' ohan is nurala's threshold; with 0 any positive top score is reported as a match.
        ohan = 0
        pass = 0


        ' nurala reads its picture from filename5.
        filename5 = filename
        'ファイル
        Dim img1 As New Bitmap(filename)      '入力ファイル


        pn = img1.Width
        pn1 = img1.Height
        k = 0
        ' Same test as in caltech11: if every pixel has hue 0, R, G and B are equal throughout,
        ' apart from pure red pixels, which also count.
        For y1 = 0 To pn1 - 1
            For x1 = 0 To pn - 1
                flevc = img1.GetPixel(x1, y1)
                v = flevc.GetHue            '黒0
                If v = 0 Then k = k + 1
            Next
        Next
        img1.Dispose()

        If k = pn * pn1 Then


            ' i6 = -1 sends nurala to a 28 x 28 size and the mnistdatar network, 0 to 32 x 32 and
            ' the caltechdatar network.
            a200 = InputBox("白黒画像の照合です。　-1:白黒数字 0:顔検出")
            i6 = Val(a200)
            Call nurala()


        Else

            'カラー画像処理
            a200 = InputBox("カラー画像の照合です。　0:顔検出 1:動物乗り物")
            i6 = Val(a200)

            If i6 = 0 Then
                Call nurala()
                ' Mode 0 shows aaa5(6) a second time here, after nurala's own message box.
                MsgBox(aaa5(6))
            Else
                'パスワードいる
                If ipassword = 0 Then
                    MsgBox("動物乗り物はパスワードが必要です。")
                    Stop
                Else
                    Call nurala()
                End If

            End If

        End If

        Erase w11
        Erase w0am
        Erase w1am
        Erase w0bm
        Erase w1bm
        Erase w0m
        Erase w1m
        Erase w2m
        Erase w3m
       
    End Sub
    ''' <summary>
    ''' Plots accuracy against the number in each weight file name, taken from the log named by
    ''' aaa5(3), onto PictureBox2. Lines containing omomiファイル are parsed in the layout autostudy
    ''' writes; the x axis covers 0 to 200 over 320 pixels and the y axis 0 to 100 % over 210
    ''' pixels, both with a 10-pixel margin. A number above 200, like any error, ends the program
    ''' through ERR1.
    ''' </summary>
    Sub draw4()
        Dim r, x1, y1, ymin As Single
        Dim pen2all As New Pen(Color.Red)
        Dim pen5 As New Pen(Color.Blue)
        Dim pen5b As New Pen(Color.Green)
        Dim font1 As New Font("ＭＳ 明朝", 8)
        Dim btr As New SolidBrush(Color.Blue)
        Dim n(200) As Single
        Dim an(200) As Single

        pen2all.Width = 1.0F    '点の太さ
        pen5.Width = 1.0F    '点の太さ

        '入力グラフ定義

        ymin = 240

        i2 = 200
        xmin1 = 0

        xmax1 = 200
        ymin1 = 0
        ymax1 = 100
        ftt.PictureBox2.Height = 245

        g = ftt.PictureBox2.CreateGraphics
        g.Clear(Color.White)   ''白で一度消す
        On Error GoTo ERR1
        For i = 1 To xmax1
            n(i) = 0
        Next i

        FileOpen(4, aaa5(3), OpenMode.Input)
        Do While Not EOF(4)
            Application.DoEvents()
            Input(4, aaa5(1))

            If InStr(aaa5(1), "omomiファイル") <> 0 Then
                ' For '... omomiファイルomomi-12.txtの正解件数850/1000' the number 12 lies between the
                ' first '-' and '.txt', j + 8 lands on the last character before 850, and 1000
                ' follows '/'. The total in j2 is taken from the last parsed line and used for
                ' every point.
                i = InStr(aaa5(1), "-")
                j = InStr(aaa5(1), ".txt")
                k = InStr(aaa5(1), "/")
                j1 = Val(Mid(aaa5(1), i + 1, j - 1 - i))
                If j1 > i2 Then GoTo ERR1
                ' n(k) only records k for entries found in the log; the others stay 0.
                n(j1) = j1

                j = j + 8

                an(j1) = Val(Mid(aaa5(1), j + 1, k - 1 - j))
                j2 = Val(Mid(aaa5(1), k + 1, Len(aaa5(1)) - k))
            End If
        Loop
        FileClose(4)

        'X方向変換
        
        r = 320 / (xmax1 - xmin1)
        For i = 1 To i2
            ' X pixel = number * 1.6 + 10, so 12 maps to 29.2 and 200 to 330.
            n(i) = ((n(i) - xmin1) * r) + 10
        Next i

        '正解率百分率
        r = 210 / (ymax1 - ymin1)
        For i = 1 To i2
            ' Height above the baseline = percent * 2.1 + 10, so 850 / 1000 is 85 % and maps to
            ' 188.5, drawn at y = 240 - 188.5 = 51.5. An unfilled or zero entry maps to exactly
            ' 10.
            an(i) = an(i) * 100 / j2
            an(i) = ((an(i) - ymin1) * r) + 10
        Next i

        'グラフ下 座標入力
        For i = 1 To 11
            x1 = 10 + (i - 1) * 32
            y1 = 10
            g.DrawLine(pen5, x1, ymin - y1, x1, ymin - y1 - 210)
            r = (xmax1 - xmin1) / 10 * (i - 1)
            g.DrawString(Str(r), font1, btr, x1 - 15, ymin - 10) 'x方向数値 
        Next i
        ' グラフ下 EPOCH表示
        g.DrawString("EPOCK", font1, btr, 330, ymin - 20) 'x方向数値 

        'グラフ左 座標入力
        For i = 1 To 11
            x1 = 10
            y1 = 10 + (i - 1) * 21
            g.DrawLine(pen5, x1, ymin - y1, x1 + 320, ymin - y1)
            r = (ymax1 - ymin1) / 10 * (i - 1)
            g.DrawString(Str(r), font1, btr, 0, ymin - y1 - 10) 'x方向数値 
        Next i
        '左上Y0に(%)表示
        g.DrawString("ACCURACY(%)", font1, btr, 27, ymin - 230) 'x方向数値 

        '1の字盤の上のタイトル表示
        filename1 = "NEURAL NETWORK TRIAL"
        g.DrawString(filename1, font1, btr, 110, ymin - 240) 'x方向数値 
        g.DrawString(aaa5(1), font1, btr, 100, ymin - 230) 'x方向数値 
   
        '回帰グラフ
        For i = 2 To i2
            ' A segment is skipped when either end sits at 10, which covers both zero accuracy and
            ' numbers absent from the log, so gaps break the curve instead of dropping it to the
            ' axis.
            If an(i) = 10 Or an(i - 1) = 10 Then GoTo labe1

            g.DrawLine(pen2all, n(i), ymin - an(i), n(i - 1), ymin - an(i - 1))
labe1:
        Next i
  
        
        Exit Sub
    
ERR1:
        ' After the message, End terminates the whole application.
        MsgBox("ERR(draw4)：表示不良")
        End
    
    End Sub

    ''' <summary>
    ''' Resizes filename5 to 28 x 28 for digits or 32 x 32 otherwise and saves that copy. It then
    ''' runs the networks through w11set and reports the best output, in a message box unless quiet.
    ''' </summary>
    Sub nurala(Optional ByVal quiet As Boolean = False)
        Dim shukuto As Integer
        Dim kuhanx, kuhany As Integer

        On Error GoTo ERR1
        ' The caller's kuhan1 and kuhan2 are saved and put back on the normal exit, since this
        ' procedure replaces them with the network's input size.
        kuhanx = kuhan1
        kuhany = kuhan2

        ' 28 for i6 = -1 and 32 for 0 and 1; the same i6 picks the network in w11set.
        If i6 = -1 Then
            shukuto = 28
        ElseIf i6 = 0 Then
            shukuto = 32
        ElseIf i6 = 1 Then
            shukuto = 32
        End If
        ' shuku2 draws PictureBox4.Image, so the picture is loaded there from filename5 before the
        ' call.
        ftt.PictureBox4.Image = Image.FromFile(filename5)      '修正画像

        kuhan1 = shukuto '縮小範囲Ｘ
        kuhan2 = shukuto '10 縮小範囲y

        Call shuku2()           '画像縮小取込

        pninte = pn
        pn1inte = pn1
        Dim side2img As New Bitmap(pninte, pn1inte)      '白黒正方処理画像

        For y1 = 0 To pn1 - 1
            For x1 = 0 To pn - 1
                side2img.SetPixel(x1, y1, Color.FromArgb(rimg(x1, y1), gimg(x1, y1), bimg(x1, y1)))
            Next
        Next
        'ファイル名
        filename5 = Microsoft.VisualBasic.Left(filename5, Len(filename5) - 4) & "x.bmp"
        ' The scaled picture is saved beside the original with x added to the name, so pic.jpg
        ' gives picx.bmp; filename5 keeps the new name afterwards.
        side2img.Save(filename5)
        side2img.Dispose()

        ' Each network routine adds its outputs into w11, so the ten sums are cleared before
        ' w11set.
        For k = 1 To 10
            w11(k, 1) = 0
        Next

        Call w11set()

        For k = 1 To kout
            w8(k) = w11(k, 1)
            x1m(k) = k
        Next

        ' From here x1m(1) is used as the index of the highest score.
        Call SORT2Rs(kout, w8, ws, x1m)

        ' If output 4 ranks first with 0.9 and ohan is 0, then ret = 1, the label is aaa5(14) and
        ' the reported 図番号 is 3; labels from aaa5(11) on come from list1.txt or default to 0, 1, 2
        ' and so on.
        If w8(x1m(1)) > ohan Then
            ret = 1
            aaa5(8) = aaa5(10 + x1m(1))
            aaa5(6) = "照合結果 " & aaa5(8) & "  (図番号" & x1m(1) - 1 & "　照合率" & w8(x1m(1)) & ")"
        Else
            ret = 0
            aaa5(6) = "照合結果 なし (" & w8(x1m(1)) & ")"
        End If

        If Not quiet Then MsgBox(aaa5(6))

        kuhan1 = kuhanx
        kuhan2 = kuhany
        Exit Sub

' Any error lands here; with quiet set, the caller gets ret = 0 and the text in aaa5(6) and
' execution goes on, otherwise the message is shown and execution stops.
ERR1:


        aaa5(6) = "nuralaエラー 出力層数が異なる。"
        ret = 0
        If quiet Then Exit Sub
        MsgBox(aaa5(6))
        Stop
    End Sub

    ''' <summary>
    ''' Runs 100 rounds of nural0 followed by autostudy on the data file named in filename. After
    ''' each round it skips 5 + I4 lines of the oo log, then for each of I4 entries skips 15 lines
    ''' and copies the first field of the next line into the oon log. Finally it scans the oon log
    ''' for the largest correct count and appends a summary with that line's round number and count.
    ''' </summary>
    Sub autostudy2()
        '繰返 連続自動学習
        i5x = 1
        isnap = 1 'スナップなし
        'ep0100-70x-z4自動学習 初回
        For i2x = 1 To 100
            ' filename is restored from filename11 around each call, so every round and the name
            ' handling below start from the same data file name.
            filename11 = filename
            filename = filename11
            ' j2 = 0 is set for nural0; autostudy sets j2 = 1 itself before each of its nural
            ' calls.
            j2 = 0
            nural0()
            filename = filename11
            autostudy()
            filename = filename11
            j = Len(filename)

            Do While j >= 1

                If Mid(filename, j, 1) = "." Then
                    Exit Do
                End If
                j = j - 1

            Loop
            ' Same last-dot split as in autostudy; the oo log that autostudy wrote must exist,
            ' otherwise the program ends.
            filename1 = Mid(filename, 1, j - 1) & "oo" & Microsoft.VisualBasic.Right(filename, Len(filename) - j + 1)
            If System.IO.File.Exists(filename1) = False Then
                'ファイルがない場合
                MsgBox("エラー(autostudy) " & filename1 & "が見つからない。")
                End
            End If
            aaa5(3) = Mid(filename, 1, j - 1) & "oon" & Microsoft.VisualBasic.Right(filename, Len(filename) - j + 1) '優秀だけ抜き出す
            FileOpen(4, filename1, OpenMode.Input)
            FileOpen(6, aaa5(3), OpenMode.Append)

            ' The oon file is opened for append, so the copied fields of all rounds accumulate in
            ' one file.
            i = 5 + I4
            For j = 1 To i
                aaa5(1) = LineInput(4)
            Next

            For j = 1 To I4

                For i = 1 To 15
                    aaa5(1) = LineInput(4)
                Next

                Input(4, aaa5(1)) '０を除去読みする
                WriteLine(6, aaa5(1))
            Next
            FileClose(4)
            FileClose(6)

        Next i2x
        kei2 = 0
        FileOpen(6, aaa5(3), OpenMode.Input)
        Do While Not EOF(6)
            Input(6, aaa5(1))
            ' An oon line "omomi-N.txt*round*count" gives the round in token1(1) and the correct
            ' count in token1(2); other lines, such as an earlier run's summary, are passed over.
            token1 = Split(aaa5(1), "*")
            If UBound(token1) < 2 Then Continue Do
            j20 = Val(token1(2))
            ' The largest count wins, ties keep the first line found, and i takes that line's
            ' round field.
            If kei2 < j20 Then
                kei2 = j20
                i = Val(token1(1))
            End If

        Loop
        FileClose(6)

        aaa5(6) = "終了   計算回数" & i & " 最大の正解件数" & kei2



        FileOpen(6, aaa5(3), OpenMode.Append)
        WriteLine(6, aaa5(6))
        FileClose(6)
        MsgBox(aaa5(6))

        MsgBox("終了" & aaa5(3) & "から参照下さい。")

    End Sub

    ''' <summary>
    ''' Counts how often the mode-1 networks rank the listed class first for the entries of
    ''' cifar10tr\list.txt, writing the result to aa1\tmp\out.txt and a message box. Each entry puts
    ''' the picture path in filename5 and calls w11set; j20 grows when the zero-based winner x1m(1)
    ''' - 1 equals the listed class ic2.
    ''' </summary>
    Sub nurals()
        ReDim w11(10, 1)
        ReDim w0am(0 To 200, 0 To 2592)
        ReDim w1am(10, 0 To 200)


        ReDim w0bm(0 To 200, 0 To 2592)
        ReDim w1bm(10, 0 To 200)


        ReDim w0m(0 To 200, 0 To 2592)
        ReDim w1m(10, 0 To 200)
        ReDim w2m(0 To 200, 0 To 2592)
        ReDim w3m(10, 0 To 200)

        ' The caches are new, so the flags must make the network routines load them again.
        pass = 0
        pass1 = 0
        On Error GoTo ERR1

        ' Mode 1 routes w11set to the cifardatar networks named by oc1m(0) and oc1m(1).
        i6 = 1
        FileOpen(4, aa1 & "\tmp\out.txt", OpenMode.Output)
        aaa5(5) = aa1 & "\cifar\cifar10tr\"

        FileOpen(3, aaa5(5) & "\list.txt", OpenMode.Input)
        l = 0
        j20 = 0
        Do While Not EOF(3)
            l = l + 1
            Application.DoEvents()
            ftt2.TextBox1.Text = l
            Input(3, filename5)
            Input(3, ic2)
            filename5 = Trim(filename5)
            filename5 = aaa5(5) & filename5
   

            ' Per-entry reset of the ten sums the networks add into.
            For k = 1 To 10
                w11(k, 1) = 0
            Next

            Call w11set()

            For k = 1 To kout
                w8(k) = w11(k, 1)
                x1m(k) = k
            Next

            Call SORT2Rs(kout, w8, ws, x1m)
            ' Class 3 counts as correct when output 4 ranks first.
            If x1m(1) - 1 = ic2 Then j20 = j20 + 1

        Loop

        aaa5(6) = "nurals 正常終了 回数" & l & " 正解件数" & j20
        WriteLine(4, aaa5(6))
        MsgBox(aaa5(6))
        
        FileClose(3)
        FileClose(4)
        Erase w11
        Erase w0am
        Erase w1am
        Erase w0bm
        Erase w1bm
        Erase w0m
        Erase w1m
        Erase w2m
        Erase w3m

        Exit Sub
ERR1:
        MsgBox("error: nurals ")
        Stop

    End Sub


    ''' <summary>
    ''' Picks the network files for mode i6 and runs them, leaving their summed outputs in w11(1 to
    ''' kout, 1) and in w8, with x1m(k) = k ready for ranking. Modes -1 and 0 run one fixed pair of
    ''' files from mnistdatar or caltechdatar; mode 1 runs the network derived from oc1m(0) and,
    ''' when oc1m(1) is neither empty nor a single space, a second one whose outputs are added. Any
    ''' other i6 runs no network.
    ''' </summary>
    Sub w11set()
  
        'multi nural
       
        '入力モード別セット
        '直列複合パターン
        If i6 = -1 Then
            a165 = aa1 & "\mnistdatar"
        ElseIf i6 = 0 Then
            a165 = aa1 & "\caltechdatar"
        ElseIf i6 = 1 Then
            a165 = aa1 & "\cifardatar"
        End If


        If i6 = -1 Then
  
            aaa5(0) = a165 & "\omomi-c13.txt"
            aaa5(1) = a165 & "\mnist-c13.txt"
            Call nuralba()      '固定処理
        ElseIf i6 = 0 Then
            aaa5(0) = a165 & "\omomi.txt"       '重みファイル
            aaa5(1) = a165 & "\caltech.txt"      'データファイル
            Call nuralbb()    '固定処理
        ElseIf i6 = 1 Then

            ' nuralb10 derives the weight file path from oc1m(0) and stops if that file is absent;
            ' the data file is checked here.
            Call nuralb10()
            If System.IO.File.Exists(aaa5(1)) = False Then
                'ファイルがない場合
                MsgBox("w11set: エラー　入力ファイル" & aaa5(1) & "がない。")
                Stop
            End If

            Call nuralb1()

            If oc1m(1) = "" Or oc1m(1) = " " Then
            Else
                Call nuralb11()

                If System.IO.File.Exists(aaa5(1)) = False Then
                    'ファイルがない場合
                    MsgBox("w11set: エラー　入力ファイル" & aaa5(1) & "がない。")
                    Stop
                End If
                Call nuralb2()

            End If
        End If

        For k = 1 To kout
            w8(k) = w11(k, 1)
            x1m(k) = k
        Next
    End Sub

    ''' <summary>
    ''' Turns the data file name in oc1m(0) into the paths of its data and weight files inside a165.
    ''' The weight path drops the seven characters before the first '-' and inserts omomi- instead,
    ''' keeping the text up to '.txt': with a165 = C:\w and oc1m(0) = datafil-3.txt it gives
    ''' C:\w\omomi-3.txt. The first '-' and '.txt' of the whole path are used, so the folder path
    ''' must contain neither.
    ''' </summary>
    Sub nuralb10()

        'dataファイル名を1つtestにして入力する場合、ファイル名フォルダが複雑でも関係ない
        'ただし単独出力層１に限る。
        aaa5(1) = a165 & "\" & oc1m(0)       'データファイル

        i = InStr(aaa5(1), "-")
        j = InStr(aaa5(1), ".txt")
        aaa5(0) = Mid(aaa5(1), 1, i - 8) & "omomi-" & Mid(aaa5(1), i + 1, j - 1 - i) & ".txt"
        'w101で重みファイルは最後に/重み-1#6-txt固定

        If System.IO.File.Exists(aaa5(0)) = False Then
            'ファイルがない場合

            aaa5(6) = "nurals Error : 重み(" & aaa5(0) & ")がない"       '重みファイル
            MsgBox(aaa5(6))
            Stop
        End If

    End Sub
    ''' <summary>
    ''' Same derivation for the optional second network named by oc1m(1); a blank entry leaves
    ''' aaa5(0) and aaa5(1) as they were.
    ''' </summary>
    Sub nuralb11()

        'dataファイル名を1つtestにして入力する場合、ファイル名フォルダが複雑でも関係ない
        'ただし単独出力層１に限る。
        If oc1m(1) = "" Or oc1m(1) = " " Then
        Else
            aaa5(1) = a165 & "\" & oc1m(1)       'データファイル
            i = InStr(aaa5(1), "-")
            j = InStr(aaa5(1), ".txt")
            aaa5(0) = Mid(aaa5(1), 1, i - 8) & "omomi-" & Mid(aaa5(1), i + 1, j - 1 - i) & ".txt"
            '固定処理　w101で重みファイルは最後に/重み-1#6-txt固定

        End If

    End Sub
    ''' <summary>
    ''' Runs the mode -1 network once on the current picture and adds its outputs to w11. It reads
    ''' the header of the data file in aaa5(1) and checks its limits; while passa is 0 it loads
    ''' labels from list1.txt and weights from aaa5(0) into the cache w0am, w1am. It then copies the
    ''' cache into w0 and w1, fills data and calls trial. Limits outside range or a missing weight
    ''' file end at ERR2, which shows the values and stops.
    ''' </summary>
    Sub nuralba()
        On Error GoTo ERR2
        FileOpen(5, aaa5(1), OpenMode.Input)
        Input(5, cnu)            'ニューロに戻す
        Input(5, singl)             'ニューロに戻す
        Input(5, dlenz)             'ニューロに戻す

        Input(5, dleny)             'ニューロに戻す
        Input(5, dlenx)             'ニューロに戻す

        Input(5, ipnum)             'ニューロに戻す
        Input(5, jhnum)             'ニューロに戻す
        Input(5, kout)             'ニューロに戻す
        Input(5, dset)              'ニューロに戻す、  0読込画像、-1入力層数
        Input(5, gcou1)            'ニューロに戻す

        Input(5, I4)
        Input(5, omom)              'ニューロに戻す
        Input(5, tsui)              'ニューロに戻す

        Input(5, ido1)              'ニューロに戻す
        Input(5, ido2)              'ニューロに戻す
        Input(5, j4)              'ニューロに戻す

        If dset = -1 Then
            '特別な名前
            For i = 0 To gcou1 - 1
                Input(5, y1m(i))             'ニューロに戻す

            Next
        End If

        FileClose(5)
        ' dlenz 1 or 2 switches the input to the w12 planes (l1 = 1), allowing sizes up to 40 x
        ' 40, at most 100 outputs and 1 to 36 groups; other values take the picture from rimg. The
        ' shared l1 is overwritten here.
        If dlenz = 1 Or dlenz = 2 Then '2-2入力2-2入力の場合のみ
            l1 = 1
            ReDim w12(0 To gcou1 - 1, 2, 40, 40)
            If dleny > 40 Or dlenx > 40 Or kout > 100 Then GoTo ERR2
            If gcou1 = 0 Or gcou1 > 36 Then GoTo ERR2
        Else
            l1 = 0
        End If

        ' When I4 or tsui is 0, or the sizes exceed 2592 inputs or 200 hidden units, no network
        ' runs and control falls through to ERR2.
        If I4 <> 0 And tsui <> 0 And ipnum <= 2592 And jhnum <= 200 Then
            ReDim data(0 To ipnum)

            ReDim pattern(0 To ipnum)
            ReDim w0(0 To jhnum, 0 To ipnum)
            ReDim hiddenvalue(0 To jhnum)
            ReDim w1(0 To kout, 0 To jhnum)
            ReDim pcls(0 To kout)
            ReDim out(0 To kout)


            'ファイル変数の指定
            'データファイル

            If passa = 0 Then

                ' After the first load the flag is 1, so later calls reuse the cache even if
                ' aaa5(0) names another file; nurals30 clears it when it reallocates the caches.
                passa = 1

                aaa5(7) = a165 & "\list1.txt"
                If System.IO.File.Exists(aaa5(7)) = True Then
                    FileOpen(7, aaa5(7), OpenMode.Input)
                    For k = 1 To kout
                        Input(7, aaa5(10 + k))
                    Next
                    FileClose(7)
                Else
                    ' Without list1.txt the labels default to the class numbers 0 to kout - 1.
                    For k = 1 To kout
                        aaa5(10 + k) = k - 1
                    Next

                End If

                ' パラメータファイル(w1)


                If System.IO.File.Exists(aaa5(0)) = True Then
                    FileOpen(1, aaa5(0), OpenMode.Input)
                Else
                    GoTo ERR2
                End If
                Application.DoEvents()

                ' Weights are read in the same block order that autostudy writes to omomi.txt.
                Do Until EOF(1)
                    For i = 0 To ipnum
                        For j = 0 To jhnum
                            Input(1, w0am(j, i))
                        Next
                    Next
                    For j = 0 To jhnum
                        For k = 1 To kout
                            Input(1, w1am(k, j))
                        Next
                    Next
                Loop
                FileClose(1)


            End If
            For i = 0 To ipnum
                For j = 0 To jhnum
                    w0(j, i) = w0am(j, i)
                Next
            Next
            For j = 0 To jhnum
                For k = 1 To kout
                    w1(k, j) = w1am(k, j)
                Next
            Next


            Call ghenkan1()

            'データファイル
            k = 0
            If l1 = 0 Then

                ' Row-major copy starting at data(1): a 28 x 28 picture fills data(1) to data(784)
                ' and leaves data(0) untouched, so ipnum must be at least pn * pn1.
                For j = 0 To pn1 - 1

                    For i = 0 To pn - 1
                        k = k + 1

                        data(k) = rimg(i, j)
                    Next
                Next


            ElseIf l1 = 1 Then

                ' Plane input: gcou1 groups of rgb planes, each pn by pn1, scaled from 0 to 255
                ' down to 0 to 1.
                For k2 = 0 To gcou1 - 1
                    For j1 = 0 To rgb - 1
                        For j = 0 To pn1 - 1

                            For i = 0 To pn - 1
                                k = k + 1

                                data(k) = w12(k2, j1, i, j) / 255
                            Next
                        Next
                    Next
                Next
            End If

            Call trial()
            ' Outputs are added, not assigned, so the results of several networks in one w11set
            ' call sum up.
            For k = 1 To kout
                w11(k, 1) = w11(k, 1) + out(k)
            Next
            Erase data
            Erase pattern
            Erase w0
            Erase hiddenvalue
            Erase w1
            Erase pcls
            Erase w12

            Exit Sub

        End If
ERR2:
        aaa5(6) = "nuralbaエラー 入力番号" & l & " 画像" & filename5 & "(入力層数max2592,隠れ層数,出力層数 " & ipnum & "," & jhnum & "," & kout & " または" & aaa5(0) & "がない"

        MsgBox(aaa5(6))

        Stop
    End Sub


    ''' <summary>
    ''' Same steps as nuralba for mode 0, with its own cache w0bm, w1bm and its own flag passb, so
    ''' the networks of both modes can stay cached side by side.
    ''' </summary>
    Sub nuralbb()
        On Error GoTo ERR2

        FileOpen(5, aaa5(1), OpenMode.Input)
        Input(5, cnu)            'ニューロに戻す
        Input(5, singl)             'ニューロに戻す
        Input(5, dlenz)             'ニューロに戻す

        Input(5, dleny)             'ニューロに戻す
        Input(5, dlenx)             'ニューロに戻す

        Input(5, ipnum)             'ニューロに戻す
        Input(5, jhnum)             'ニューロに戻す
        Input(5, kout)             'ニューロに戻す
        Input(5, dset)              'ニューロに戻す、  0読込画像、-1入力層数
        Input(5, gcou1)            'ニューロに戻す

        Input(5, I4)
        Input(5, omom)              'ニューロに戻す
        Input(5, tsui)              'ニューロに戻す

        Input(5, ido1)              'ニューロに戻す
        Input(5, ido2)              'ニューロに戻す
        Input(5, j4)              'ニューロに戻す

        If dset = -1 Then
            '特別な名前
            For i = 0 To gcou1 - 1
                Input(5, y1m(i))             'ニューロに戻す

            Next
        End If

        FileClose(5)
        If dlenz = 1 Or dlenz = 2 Then '2-2入力2-2入力の場合のみ
            l1 = 1
            ReDim w12(0 To gcou1 - 1, 2, 40, 40)
            If dleny > 40 Or dlenx > 40 Or kout > 100 Then GoTo ERR2
            If gcou1 = 0 Or gcou1 > 36 Then GoTo ERR2
        Else
            l1 = 0
        End If

        If I4 <> 0 And tsui <> 0 And ipnum <= 2592 And jhnum <= 200 Then
            ReDim data(0 To ipnum)

            ReDim pattern(0 To ipnum)
            ReDim w0(0 To jhnum, 0 To ipnum)
            ReDim hiddenvalue(0 To jhnum)
            ReDim w1(0 To kout, 0 To jhnum)
            ReDim pcls(0 To kout)
            ReDim out(0 To kout)
      
            'ファイル変数の指定
            'データファイル

            If passb = 0 Then


                ' Labels and the weight cache load once per nurals30 call, the first time passb is
                ' found 0.
                passb = 1

                aaa5(7) = a165 & "\list1.txt"
                If System.IO.File.Exists(aaa5(7)) = True Then
                    FileOpen(7, aaa5(7), OpenMode.Input)
                    For k = 1 To kout
                        Input(7, aaa5(10 + k))
                    Next
                    FileClose(7)
                Else
                    For k = 1 To kout
                        aaa5(10 + k) = k - 1
                    Next

                End If

                ' パラメータファイル(w1)

                If System.IO.File.Exists(aaa5(0)) = True Then
                    FileOpen(1, aaa5(0), OpenMode.Input)
                Else
                    GoTo ERR2
                End If
                Application.DoEvents()

                Do Until EOF(1)
                    For i = 0 To ipnum
                        For j = 0 To jhnum
                            Input(1, w0bm(j, i))
                        Next
                    Next
                    For j = 0 To jhnum
                        For k = 1 To kout
                            Input(1, w1bm(k, j))
                        Next
                    Next
                Loop
                FileClose(1)


            End If

            For i = 0 To ipnum
                
                For j = 0 To jhnum
                    w0(j, i) = w0bm(j, i)
                Next
            Next
            For j = 0 To jhnum

                For k = 1 To kout
                    w1(k, j) = w1bm(k, j)
                Next
            Next

            Call ghenkan1()

            'データファイル
            k = 0
            ' The input vector comes from rimg as shuku2 left it, or from the w12 planes, in the
            ' same order as in nuralba.
            If l1 = 0 Then

                For j = 0 To pn1 - 1

                    For i = 0 To pn - 1
                        k = k + 1

                        data(k) = rimg(i, j)
                    Next
                Next


            ElseIf l1 = 1 Then

                For k2 = 0 To gcou1 - 1
                    For j1 = 0 To rgb - 1
                        For j = 0 To pn1 - 1

                            For i = 0 To pn - 1
                                k = k + 1

                                data(k) = w12(k2, j1, i, j) / 255
                            Next
                        Next
                    Next
                Next
            End If

            Call trial()
            For k = 1 To kout
                w11(k, 1) = w11(k, 1) + out(k)
            Next
            Erase data
            Erase pattern
            Erase w0
            Erase hiddenvalue
            Erase w1
            Erase pcls
            Erase w12

            Exit Sub

        End If
 
' The message names nuralbb so that the failing network can be told apart.
ERR2:
        aaa5(6) = "nuralbbエラー 入力番号" & l & " 画像" & filename5 & "(入力層数max2592,隠れ層数,出力層数 " & ipnum & "," & jhnum & "," & kout & " または" & aaa5(0) & "がない"

        MsgBox(aaa5(6))

        Stop
    End Sub

    ''' <summary>
    ''' Same steps for the first mode-1 network, caching into w0m and w1m under the flag pass.
    ''' autostudy also reads weight files into w0m and w1m, so after it runs those arrays hold
    ''' autostudy's last weight file, and only pass = 0 makes this routine read its own file again.
    ''' </summary>
    Sub nuralb1()
        On Error GoTo ERR2
        FileOpen(5, aaa5(1), OpenMode.Input)
        Input(5, cnu)            'ニューロに戻す
        Input(5, singl)             'ニューロに戻す
        Input(5, dlenz)             'ニューロに戻す

        Input(5, dleny)             'ニューロに戻す
        Input(5, dlenx)             'ニューロに戻す

        Input(5, ipnum)             'ニューロに戻す
        Input(5, jhnum)             'ニューロに戻す
        Input(5, kout)             'ニューロに戻す
        Input(5, dset)              'ニューロに戻す、  0読込画像、-1入力層数
        Input(5, gcou1)            'ニューロに戻す

        Input(5, I4)
        Input(5, omom)              'ニューロに戻す
        Input(5, tsui)              'ニューロに戻す

        Input(5, ido1)              'ニューロに戻す
        Input(5, ido2)              'ニューロに戻す
        Input(5, j4)              'ニューロに戻す

        If dset = -1 Then
            '特別な名前
            For i = 0 To gcou1 - 1
                Input(5, y1m(i))             'ニューロに戻す

            Next
        End If

        FileClose(5)
        If dlenz = 1 Or dlenz = 2 Then '2-2入力2-2入力の場合のみ
            l1 = 1
            ReDim w12(0 To gcou1 - 1, 2, 40, 40)
            If dleny > 40 Or dlenx > 40 Or kout > 100 Then GoTo ERR2
            If gcou1 = 0 Or gcou1 > 36 Then GoTo ERR2
        Else
            l1 = 0
        End If

        If I4 <> 0 And tsui <> 0 And ipnum <= 2592 And jhnum <= 200 Then
            ReDim data(0 To ipnum)

            ReDim pattern(0 To ipnum)
            ReDim w0(0 To jhnum, 0 To ipnum)
            ReDim hiddenvalue(0 To jhnum)
            ReDim w1(0 To kout, 0 To jhnum)
            ReDim pcls(0 To kout)
            ReDim out(0 To kout)
      
            'ファイル変数の指定
            'データファイル

            If pass = 0 Then

                ' pass is cleared by nurals and nurals30 before they start.
                pass = 1

               
                aaa5(7) = a165 & "\list1.txt"
                If System.IO.File.Exists(aaa5(7)) = True Then
                    FileOpen(7, aaa5(7), OpenMode.Input)
                For k = 1 To kout
                    Input(7, aaa5(10 + k))
                Next
                    FileClose(7)
                Else
                    For k = 1 To kout
                        aaa5(10 + k) = k - 1
                    Next

                End If

                ' パラメータファイル(w1)

                If System.IO.File.Exists(aaa5(0)) = True Then
                    FileOpen(1, aaa5(0), OpenMode.Input)
                Else
                    GoTo ERR2
                End If
                Application.DoEvents()

                Do Until EOF(1)
                    For i = 0 To ipnum
                        For j = 0 To jhnum
                            Input(1, w0m(j, i))
                        Next
                    Next
                    For j = 0 To jhnum
                        For k = 1 To kout
                            Input(1, w1m(k, j))
                        Next
                    Next
                Loop
                FileClose(1)


            End If

            For i = 0 To ipnum
                For j = 0 To jhnum
                    w0(j, i) = w0m(j, i)
                Next
            Next
            For j = 0 To jhnum
                For k = 1 To kout
                    w1(k, j) = w1m(k, j)
                Next
            Next

            Call ghenkan1()

            'データファイル
            k = 0
            If l1 = 0 Then

                For j = 0 To pn1 - 1

                    For i = 0 To pn - 1
                        k = k + 1

                        data(k) = rimg(i, j)
                    Next
                Next


            ElseIf l1 = 1 Then

                For k2 = 0 To gcou1 - 1
                    For j1 = 0 To rgb - 1
                        For j = 0 To pn1 - 1

                            For i = 0 To pn - 1
                                k = k + 1

                                data(k) = w12(k2, j1, i, j) / 255
                            Next
                        Next
                    Next
                Next
            End If

            ' These outputs go into w11 first; nuralb2 may add the second network's outputs on
            ' top.
            Call trial()
            For k = 1 To kout
                w11(k, 1) = w11(k, 1) + out(k)
            Next
            Erase data
            Erase pattern
            Erase w0
            Erase hiddenvalue
            Erase w1
            Erase pcls
            Erase w12

            Exit Sub

        End If
ERR2:
        aaa5(6) = "nuralb1エラー 入力番号" & l & " 画像" & filename5 & "(入力層数max2592,隠れ層数,出力層数 " & ipnum & "," & jhnum & "," & kout & " または" & aaa5(0) & "がない"

        MsgBox(aaa5(6))

        Stop
    End Sub

    ''' <summary>
    ''' Second mode-1 network: same steps with cache w2m, w3m and flag pass1, run only when oc1m(1)
    ''' names a data file and after nuralb11 has set aaa5(0) and aaa5(1).
    ''' </summary>
    Sub nuralb2()
        On Error GoTo ERR2

        FileOpen(5, aaa5(1), OpenMode.Input)
        Input(5, cnu)            'ニューロに戻す
        Input(5, singl)             'ニューロに戻す
        Input(5, dlenz)             'ニューロに戻す

        Input(5, dleny)             'ニューロに戻す
        Input(5, dlenx)             'ニューロに戻す

        Input(5, ipnum)             'ニューロに戻す
        Input(5, jhnum)             'ニューロに戻す
        Input(5, kout)             'ニューロに戻す
        Input(5, dset)              'ニューロに戻す、  0読込画像、-1入力層数
        Input(5, gcou1)            'ニューロに戻す

        Input(5, I4)
        Input(5, omom)              'ニューロに戻す
        Input(5, tsui)              'ニューロに戻す

        Input(5, ido1)              'ニューロに戻す
        Input(5, ido2)              'ニューロに戻す
        Input(5, j4)              'ニューロに戻す

        If dset = -1 Then
            '特別な名前
            For i = 0 To gcou1 - 1
                Input(5, y1m(i))             'ニューロに戻す

            Next
        End If

        FileClose(5)
        If dlenz = 1 Or dlenz = 2 Then '2-2入力2-2入力の場合のみ
            l1 = 1
            ReDim w12(0 To gcou1 - 1, 2, 40, 40)
            If dleny > 40 Or dlenx > 40 Or kout > 100 Then GoTo ERR2
            If gcou1 = 0 Or gcou1 > 36 Then GoTo ERR2
        Else
            l1 = 0
        End If

        If I4 <> 0 And tsui <> 0 And ipnum <= 2592 And jhnum <= 200 Then
            ReDim data(0 To ipnum)

            ReDim pattern(0 To ipnum)
            ReDim w0(0 To jhnum, 0 To ipnum)
            ReDim hiddenvalue(0 To jhnum)
            ReDim w1(0 To kout, 0 To jhnum)
            ReDim pcls(0 To kout)
            ReDim out(0 To kout)
      
            'ファイル変数の指定
            'データファイル

            If pass1 = 0 Then


                ' pass1 is separate from pass, so each of the two mode-1 networks loads its
                ' weights once.
                pass1 = 1


                aaa5(7) = a165 & "\list1.txt"
                If System.IO.File.Exists(aaa5(7)) = True Then
                    FileOpen(7, aaa5(7), OpenMode.Input)
                    For k = 1 To kout
                        Input(7, aaa5(10 + k))
                    Next
                    FileClose(7)
                Else
                    For k = 1 To kout
                        aaa5(10 + k) = k - 1
                    Next

                End If

                ' パラメータファイル(w1)

                If System.IO.File.Exists(aaa5(0)) = True Then
                    FileOpen(1, aaa5(0), OpenMode.Input)
                Else
                    GoTo ERR2
                End If
                Application.DoEvents()

                Do Until EOF(1)
                    For i = 0 To ipnum
                        For j = 0 To jhnum
                            Input(1, w2m(j, i))
                        Next
                    Next
                    For j = 0 To jhnum
                        For k = 1 To kout
                            Input(1, w3m(k, j))
                        Next
                    Next
                Loop
                FileClose(1)


            End If

            For i = 0 To ipnum
                For j = 0 To jhnum
                    w0(j, i) = w2m(j, i)
                Next
            Next
            For j = 0 To jhnum
                For k = 1 To kout
                    w1(k, j) = w3m(k, j)
                Next
            Next

            Call ghenkan1()

            'データファイル
            k = 0
            If l1 = 0 Then

                For j = 0 To pn1 - 1

                    For i = 0 To pn - 1
                        k = k + 1

                        data(k) = rimg(i, j)
                    Next
                Next


            ElseIf l1 = 1 Then

                For k2 = 0 To gcou1 - 1
                    For j1 = 0 To rgb - 1
                        For j = 0 To pn1 - 1

                            For i = 0 To pn - 1
                                k = k + 1

                                data(k) = w12(k2, j1, i, j) / 255
                            Next
                        Next
                    Next
                Next
            End If

            Call trial()
            ' These outputs join the first network's in w11, and w11set then copies the sums into
            ' w8 for ranking.
            For k = 1 To kout
                w11(k, 1) = w11(k, 1) + out(k)
            Next
            Erase data
            Erase pattern
            Erase w0
            Erase hiddenvalue
            Erase w1
            Erase pcls
            Erase w12

            Exit Sub

        End If
        
  
' Reached on limit violations, on a missing weight file and on any read error; Stop halts
' execution after the message.
ERR2:
        aaa5(6) = "nuralb2エラー 入力番号" & l & " 画像" & filename5 & "(入力層数max2592,隠れ層数,出力層数 " & ipnum & "," & jhnum & "," & kout & " または" & aaa5(0) & "がない"

        MsgBox(aaa5(6))

        Stop
    End Sub
   
End Module
