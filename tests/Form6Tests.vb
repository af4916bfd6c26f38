Public Class Form6Tests
    ''' <summary>
    ''' Clicks button on its shown form; MsgBox and the folder dialog are modal, so a timer hands
    ''' each other open form to answer meanwhile.
    ''' </summary>
    Private Shared Sub ClickAnswering(button As Button, answer As Action(Of Form))
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each o In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot button.FindForm()).ToArray()
                                   answer(o)
                               Next
                           End Sub
        t.Start()
        button.PerformClick()
        t.Dispose()
    End Sub

    <Theory>
    <InlineData("", "out", "来源文件夹为空")>
    <InlineData("in", "", "目的文件夹为空")>
    <InlineData("in", "in", "目的文件夹与来源文件夹相同，请变更")>
    Public Sub Button3RefusesAnEmptyOrSameFolder(source As String, destination As String, message As String)
        Dim root As String = IO.Path.GetTempPath()
        Using f As New Picture_Capture.Form6()
            f.Show()
            f.TextBox1.Text = If(source = "", "", root & source & IO.Path.DirectorySeparatorChar)
            f.TextBox2.Text = If(destination = "", "", root & destination & IO.Path.DirectorySeparatorChar)
            f.ListBox1.Items.Add(root & "in" & IO.Path.DirectorySeparatorChar & "a.png")
            Dim shown As New List(Of String)
            ClickAnswering(f.Button3, Sub(box)
                                          ' Mono's MessageBoxForm keeps its prompt in this field.
                                          shown.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                          box.Close()
                                      End Sub)
            Assert.Equal({message}, shown)
            Assert.Equal("批量转图", f.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ColourDepth1WritesAOneBitBmpOfTheNearestBlackOrWhite()
        Dim source As String = IO.Path.GetTempFileName()
        Dim target As String = IO.Path.GetTempFileName()
        Using b As New Bitmap(2, 2)
            b.SetPixel(0, 0, Color.FromArgb(100, 100, 40))
            b.SetPixel(1, 0, Color.FromArgb(150, 200, 40))
            b.SetPixel(0, 1, Color.FromArgb(150, 200, 40))
            b.SetPixel(1, 1, Color.FromArgb(100, 100, 40))
            b.Save(source, Imaging.ImageFormat.Png)
        End Using
        Call New Picture_Capture.Form6().色彩深度1(source, target)
        Using written As New Bitmap(target)
            Assert.Equal(Imaging.ImageFormat.Bmp.Guid, written.RawFormat.Guid)
            Assert.Equal(Imaging.PixelFormat.Format1bppIndexed, written.PixelFormat)
            Assert.Equal({Color.Black.ToArgb(), Color.White.ToArgb(), Color.White.ToArgb(), Color.Black.ToArgb()},
                         {written.GetPixel(0, 0).ToArgb(), written.GetPixel(1, 0).ToArgb(), written.GetPixel(0, 1).ToArgb(), written.GetPixel(1, 1).ToArgb()})
        End Using
    End Sub
End Class
