''' <summary>
''' Drives Form6 through its buttons and checks its text boxes, list box, title and the picture
''' files it writes. ClickAnswering clicks a button while a timer answers whatever modal form the
''' click opens, so each form must be shown before its buttons are clicked. ClickChoosing builds on
''' it by presetting the folder dialog's path and accepting it. SavePicture and AssertOneBit write
''' and read two-pixel-wide pictures, so each pixel's expected black or white can be checked by
''' position.
''' </summary>
Public Class Form6Tests
    ''' <summary>
    ''' Clicks button on its shown form; MsgBox and the folder dialog are modal, so a timer hands
    ''' each other open form to answer meanwhile.
    ''' </summary>
    Private Shared Sub ClickAnswering(button As Button, answer As Action(Of Form))
        ' Tick is a Windows Forms timer event that runs on the UI thread, so it fires while the
        ' modal dialog's own message loop pumps during PerformClick.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' ToArray takes a snapshot because answer may close forms, which
                               ' changes OpenForms during the loop; the clicked form itself is
                               ' never answered.
                               For Each o In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot button.FindForm()).ToArray()
                                   answer(o)
                               Next
                           End Sub
        t.Start()
        button.PerformClick()
        ' PerformClick returns only after the modal form closes, so the timer is no longer needed.
        t.Dispose()
    End Sub

    ''' <summary>A new empty folder under the temp folder.</summary>
    Private Shared Function NewFolder() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>A new folder whose name holds a doubled backslash, as a network share's path begins.</summary>
    Private Shared Function NewShareLikeFolder() As String
        ' Backslashes are plain name characters only where they are not directory separators;
        ' where they are, Path.Combine returns the rooted second argument on its own.
        Return IO.Directory.CreateDirectory(IO.Path.Combine(NewFolder(), "\\server\share")).FullName
    End Function

    ''' <summary>Clicks a folder button of the shown form, choosing folder in its dialog.</summary>
    Private Shared Sub ClickChoosing(f As Picture_Capture.Form6, button As Button, folder As String)
        f.FolderBrowserDialog1.SelectedPath = folder
        ClickAnswering(button, Sub(dialog) dialog.AcceptButton.PerformClick())
    End Sub

    ' Nearer black, and nearer white.
    Private Shared ReadOnly Dark As Color = Color.FromArgb(100, 100, 40)
    ''' <summary>
    ''' Blue is 40 in both colours; the tests expect Dark to become black and Light to become white.
    ''' </summary>
    Private Shared ReadOnly Light As Color = Color.FromArgb(150, 200, 40)

    ''' <summary>Saves a picture two pixels wide whose pixels, row by row, are pixels.</summary>
    Private Shared Sub SavePicture(path As String, format As Imaging.ImageFormat, ParamArray pixels As Color())
        ' The pixel count must be even: three pixels give height 1, and pixel 2 would land in row
        ' 1, outside the bitmap.
        Using b As New Bitmap(2, pixels.Length \ 2)
            For i As Integer = 0 To pixels.Length - 1
                ' Pixel i goes to column i Mod 2, row i \ 2, so pixel 3 lands at (1, 1).
                b.SetPixel(i Mod 2, i \ 2, pixels(i))
            Next
            b.Save(path, format)
        End Using
    End Sub

    ''' <summary>Checks that path holds a one-bit picture in format whose pixels, row by row, are expected.</summary>
    Private Shared Sub AssertOneBit(path As String, format As Imaging.ImageFormat, ParamArray expected As Color())
        Using written As New Bitmap(path)
            ' The formats are compared by Guid, since a loaded bitmap's RawFormat is a different
            ' ImageFormat object.
            Assert.Equal(format.Guid, written.RawFormat.Guid)
            Assert.Equal(Imaging.PixelFormat.Format1bppIndexed, written.PixelFormat)
            ' ARGB integers are compared because Color equality also compares names, and GetPixel
            ' never returns named colours such as Color.Black.
            Assert.Equal(expected.Select(Function(c) c.ToArgb()), Enumerable.Range(0, expected.Length).Select(Function(i) written.GetPixel(i Mod 2, i \ 2).ToArgb()))
        End Using
    End Sub

    <Fact>
    Public Sub SourceFolderListsItsJpgAndPngPicturesOnly()
        Dim folder As String = NewShareLikeFolder()
        For Each name In {"a.jpg", "B.PNG", "c.txt"}
            IO.File.WriteAllText(IO.Path.Combine(folder, name), "")
        Next
        Using f As New Picture_Capture.Form6()
            f.Show()
            ClickChoosing(f, f.Button1, folder)
            Assert.Equal(folder & IO.Path.DirectorySeparatorChar, f.TextBox1.Text)
            ' Sorting makes the listing order irrelevant; upper-case B.PNG must be listed and
            ' c.txt left out.
            Assert.Equal({IO.Path.Combine(folder, "a.jpg"), IO.Path.Combine(folder, "B.PNG")}, f.ListBox1.Items.Cast(Of String)().OrderBy(Function(x) x))
        End Using
    End Sub

    <Fact>
    Public Sub DestinationFolderShowsTheChosenFolder()
        Dim folder As String = NewShareLikeFolder()
        Using f As New Picture_Capture.Form6()
            f.Show()
            ClickChoosing(f, f.Button2, folder)
            Assert.Equal(folder & IO.Path.DirectorySeparatorChar, f.TextBox2.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Button3WritesEachListedPictureAsAOneBitPng()
        Dim source As String = NewFolder()
        Dim destination As String = NewFolder()
        SavePicture(IO.Path.Combine(source, "a.jpg"), Imaging.ImageFormat.Jpeg, Dark, Dark)
        SavePicture(IO.Path.Combine(source, "b.png"), Imaging.ImageFormat.Png, Dark, Light)
        Using f As New Picture_Capture.Form6()
            f.ListBox1.Items.AddRange({IO.Path.Combine(source, "a.jpg"), IO.Path.Combine(source, "b.png")})
            ' Presetting the boxes directly skips both folder dialogs.
            f.TextBox1.Text = source & IO.Path.DirectorySeparatorChar
            f.TextBox2.Text = destination & IO.Path.DirectorySeparatorChar
            f.Show()
            f.Button3.PerformClick()
            Assert.Equal("ok", f.Text)
        End Using
        ' No temp1.bmp may remain in the startup folder afterwards.
        Assert.False(IO.File.Exists(Application.StartupPath & "\temp1.bmp"))
        ' Exactly two files: a.jpg must come out renamed as a.png, not beside it.
        Assert.Equal(2, IO.Directory.GetFiles(destination).Length)
        AssertOneBit(IO.Path.Combine(destination, "a.png"), Imaging.ImageFormat.Png, Color.Black, Color.Black)
        AssertOneBit(IO.Path.Combine(destination, "b.png"), Imaging.ImageFormat.Png, Color.Black, Color.White)
    End Sub

    <Theory>
    <InlineData("", "out", "来源文件夹为空")>
    <InlineData("in", "", "目的文件夹为空")>
    <InlineData("in", "in", "目的文件夹与来源文件夹相同，请变更")>
    Public Sub Button3RefusesAnEmptyOrSameFolder(source As String, destination As String, message As String)
        Dim root As String = IO.Path.GetTempPath()
        Using f As New Picture_Capture.Form6()
            f.Show()
            ' Non-empty names become temp path, name and separator, so "in" and "in" give
            ' identical texts.
            f.TextBox1.Text = If(source = "", "", root & source & IO.Path.DirectorySeparatorChar)
            f.TextBox2.Text = If(destination = "", "", root & destination & IO.Path.DirectorySeparatorChar)
            ' One listed picture, so the refusal comes from the folder checks alone.
            f.ListBox1.Items.Add(root & "in" & IO.Path.DirectorySeparatorChar & "a.png")
            Dim shown As New List(Of String)
            ClickAnswering(f.Button3, Sub(box)
                                          ' Mono's MessageBoxForm keeps its prompt in this field.
                                          shown.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                          box.Close()
                                      End Sub)
            ' Exactly one message must appear, and it must be the case's expected text.
            Assert.Equal({message}, shown)
            ' The title keeps its starting text because nothing was converted.
            Assert.Equal("批量转图", f.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ColourDepth1WritesAOneBitBmpOfTheNearestBlackOrWhite()
        ' GetTempFileName creates empty files; SavePicture overwrites source with PNG data despite
        ' its .tmp name.
        Dim source As String = IO.Path.GetTempFileName()
        Dim target As String = IO.Path.GetTempFileName()
        SavePicture(source, Imaging.ImageFormat.Png, Dark, Light, Light, Dark)
        ' The method runs on a form that is never shown.
        Call New Picture_Capture.Form6().色彩深度1(source, target)
        ' The pixels are Dark, Light, Light, Dark, two per row, so black and white must appear in
        ' that order.
        AssertOneBit(target, Imaging.ImageFormat.Bmp, Color.Black, Color.White, Color.White, Color.Black)
    End Sub
End Class
