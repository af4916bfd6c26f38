Imports System.Runtime.InteropServices
Public Class Form6
    ''' <summary>
    ''' Blue lands in the low byte, red in the next and green above it; every call passes equal r, g
    ''' and b, e.g. MAKERGB(255,255,255) = &amp;HFFFFFF.
    ''' </summary>
    Private Shared Function MAKERGB(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As UInt32
        Return CType((b And 255), UInt32) Or (CType((r And 255), UInt32) << 8) Or (CType((g And 255), UInt32) << 16)
    End Function
    ''' <summary>
    ''' Draws b straight onto the screen DC at (x, y), outside any window.
    ''' </summary>
    Private Shared Sub SplashImage(ByVal b As Bitmap, ByVal x As Integer, ByVal y As Integer)
        Dim hBmp As IntPtr = b.GetHbitmap
        Dim hDCsrc As IntPtr
        Dim hDCdst As IntPtr = GetDC(IntPtr.Zero)
        hDCsrc = CreateCompatibleDC(hDCdst)
        SelectObject(hDCsrc, hBmp)

        'Splash bitmap
        BitBlt(hDCdst, x, y, b.Width, b.Height, hDCsrc, 0, 0, SRCCOPY)

        'Free up resources
        DeleteDC(hDCsrc)
        ReleaseDC(IntPtr.Zero, hDCdst)

        'Note: if you don't call this the GDI bitmap handle leaks
        DeleteObject(hBmp)
    End Sub

    <StructLayout(LayoutKind.Sequential)> Public Structure BITMAPINFO
        Public biSize As UInt32
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As Int16
        Public biBitCount As Int16
        Public biCompression As UInt32
        Public biSizeImage As UInt32
        Public biXPelsPerMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As UInt32
        Public biClrImportant As UInt32

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=256)> Public cols() As UInt32
    End Structure

    Private Shared SRCCOPY As Integer = &HCC0020 ' (DWORD) dest = source 
    Private Shared Function CopyToBpp(ByVal b As Bitmap, ByVal bpp As Integer) As Bitmap
        ' Only 1 and 8 have colour tables filled below.
        If bpp <> 1 AndAlso bpp <> 8 Then
            Throw New System.ArgumentException("1 or 8", "bpp")
        End If

        ' Plan: built into Windows GDI is the ability to convert
        ' bitmaps from one format to another. Our plan:
        ' (1) Convert our Bitmap into a GDI hbitmap (ie. copy managed->unmanaged)
        ' (2) Create a GDI monochrome hbitmap
        ' (3) Use GDI "BitBlt" function to convert from hbitmap into monochrome hbitmap
        ' (4) Convert the monochrome hbitmap into a Bitmap (ie. copy unmanaged->managed)

        Dim w As Integer = b.Width
        Dim h As Integer = b.Height

        Dim hbm As IntPtr = b.GetHbitmap() ' this is step (1)
        '
        ' Step (2): create the monochrome bitmap.
        ' "BITMAPINFO" is an interop-structure.
        '
        Dim bmi As New BITMAPINFO

        ' Size of the header fields only, without the colour table: nine 4-byte fields plus two
        ' 2-byte fields make 40.
        bmi.biSize = 40
        bmi.biWidth = w
        bmi.biHeight = h
        bmi.biPlanes = 1
        bmi.biBitCount = CShort(bpp)
        bmi.biCompression = BI_RGB
        ' Rounds the width up to whole bytes at one bit per pixel; w=10, h=3 gives 17 And Not 7 =
        ' 16, then 16*3/8 = 6.
        bmi.biSizeImage = CType((((w + 7) And Not 7L) * h / 8), UInt32)
        bmi.biXPelsPerMeter = 1000000 ' not really important
        bmi.biYPelsPerMeter = 1000000 ' not really important
        ' 1 << 1 = 2 colours for bpp 1, 1 << 8 = 256 for bpp 8.
        Dim ncols As UInt32 = CType((1 << bpp), UInt32)
        bmi.biClrUsed = ncols
        bmi.biClrImportant = ncols
        bmi.cols = New UInt32(255) {} ' The structure always has fixed size 256, even if we end up using fewer colours
        If bpp = 1 Then
            bmi.cols(0) = MAKERGB(0, 0, 0)
            bmi.cols(1) = MAKERGB(255, 255, 255)
        Else
            For i As Integer = 0 To CType(ncols - 1, Integer)
                bmi.cols(i) = MAKERGB(i, i, i)
            Next
        End If
        Dim bits As IntPtr
        ' DIB_RGB_COLORS means cols holds RGB values, not palette indices; the pixel memory behind
        ' bits belongs to hbm_mono and is freed with it.
        Dim hbm_mono As IntPtr = CreateDIBSection(IntPtr.Zero, bmi, DIB_RGB_COLORS, bits, IntPtr.Zero, 0)

        ' You always need both a DC and a bitmap in order to do any drawing.
        ' In the case of "hbm" I already have a bitmap because I got it through GetHBitmap.
        Dim dcdesktop As IntPtr = GetDC(IntPtr.Zero) ' To create compatible DCs we have to get compatibility with the desktop context.
        Dim hDCsrc As IntPtr = CreateCompatibleDC(dcdesktop) ' Source hDC  ' (this is step (3))
        SelectObject(hDCsrc, hbm)
        Dim hDCdst As IntPtr = CreateCompatibleDC(dcdesktop)  ' Destination hDC 
        SelectObject(hDCdst, hbm_mono)

        ' Step (3): convert from the colour bitmap into the monochrome bitmap
        BitBlt(hDCdst, 0, 0, w, h, hDCsrc, 0, 0, SRCCOPY)

        ' Step (4): convert from GDI hbitmap into a managed System.Drawing.Bitmap
        Dim bm2 As Bitmap = Bitmap.FromHbitmap(hbm_mono)

        ' Release
        DeleteDC(hDCsrc)
        DeleteDC(hDCdst)
        ReleaseDC(IntPtr.Zero, dcdesktop)

        ' Both DCs are deleted first so neither bitmap is still selected into a DC; GDI will not
        ' delete a bitmap that is selected.
        DeleteObject(hbm)
        ' FromHbitmap copies the pixels, so bm2 stays valid after hbm_mono is deleted.
        DeleteObject(hbm_mono)

        ' Done
        Return bm2
    End Function
    Private Shared DIB_RGB_COLORS As UInt32 = &H0
    Private Shared BI_RGB As UInt32 = 0
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Boolean
    Public Declare Function GetDC Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr
    Public Declare Function CreateCompatibleDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As IntPtr
    Public Declare Function ReleaseDC Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As Integer
    Public Declare Function DeleteDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As Integer
    Public Declare Function SelectObject Lib "gdi32.dll" (ByVal hdc As IntPtr, ByVal hgdiobj As IntPtr) As IntPtr
    Public Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDst As IntPtr, ByVal xDst As Integer, ByVal yDst As Integer, ByVal w As Integer, ByVal h As Integer, ByVal hdcSrc As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal rop As Integer) As Integer
    <System.Runtime.InteropServices.DllImport("gdi32.dll")> Private Shared Function CreateDIBSection(ByVal hdc As IntPtr, ByRef bmi As BITMAPINFO, ByVal Usage As UInt32, ByRef bits As IntPtr, ByVal hSection As IntPtr, ByVal dwOffset As UInt32) As IntPtr
    End Function


    Public Sub 色彩深度1(ByVal nFile As String, ByVal newFile As String)
        Dim b As New Bitmap(nFile)
        Dim b2 As Bitmap = Form6.CopyToBpp(b, 1)
        ' Writes BMP data whatever extension newFile carries.
        b2.Save(newFile, Imaging.ImageFormat.Bmp)
        b.Dispose()
        b2.Dispose()
    End Sub
    Dim now_directory
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Appending and then collapsing a doubled end leaves one trailing backslash; a drive
                ' root C:\ becomes C:\\ and then C:\ again, and a share's leading \\ stays.
                now_directory = FolderBrowserDialog1.SelectedPath & IO.Path.DirectorySeparatorChar
                If now_directory.EndsWith("\\") Then now_directory = now_directory.Remove(now_directory.Length - 1)
            Else
            End If
            ' On cancel the previous folder is listed again; if none was ever chosen,
            ' DirectoryInfo throws on Nothing and the empty Catch swallows it.
            TextBox1.Text = now_directory

            Dim myDir As New System.IO.DirectoryInfo(now_directory)
            ListBox1.Items.Clear()
            Dim myFile As System.IO.FileInfo
            For Each myFile In myDir.GetFiles
                ' Lower-casing lets .JPG and .PNG match; other extensions such as .jpeg are left
                ' out.
                If LCase(IO.Path.GetExtension(myFile.FullName)) = ".jpg" Or LCase(IO.Path.GetExtension(myFile.FullName)) = ".png" Then
                    ListBox1.Items.Add(myFile.FullName)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub



    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                TextBox2.Text = FolderBrowserDialog1.SelectedPath & IO.Path.DirectorySeparatorChar
                If TextBox2.Text.EndsWith("\\") Then TextBox2.Text = TextBox2.Text.Remove(TextBox2.Text.Length - 1)
            Else
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If TextBox1.Text = "" Then
            MsgBox("来源文件夹为空")
            Exit Sub
        ElseIf TextBox2.Text = "" Then
            MsgBox("目的文件夹为空")
            Exit Sub
        ElseIf TextBox1.Text = TextBox2.Text Then
            MsgBox("目的文件夹与来源文件夹相同，请变更")
            Exit Sub
        End If

        Dim i As Integer = 0
        For i = 0 To ListBox1.Items.Count - 1
            ' + binds tighter than &, so the third file of ten shows "3/10".
            Me.Text = i + 1 & "/" & ListBox1.Items.Count
            Dim temp_file As String = ListBox1.Items(i)
            ' Only the base name is kept, so a.jpg and a.png both map to a.png, and the later one
            ' in the list replaces the earlier.
            Dim newFile As String = TextBox2.Text & IO.Path.GetFileNameWithoutExtension(temp_file) & ".png"
            Dim temp_bmp As String = Application.StartupPath & "\temp1.bmp"
            ' Fixed file in the program folder; a leftover from an earlier run is removed before
            ' reuse.
            If My.Computer.FileSystem.FileExists(temp_bmp) = True Then My.Computer.FileSystem.DeleteFile(temp_bmp, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Dim b As New Bitmap(temp_file)
            Dim b2 As Bitmap = Form6.CopyToBpp(b, 1)
            b2.Save(temp_bmp, Imaging.ImageFormat.Bmp)
            Dim b3 As New Bitmap(temp_bmp)
            b3.Save(newFile, Imaging.ImageFormat.Png)
            ' A Bitmap opened from a file keeps that file locked until disposed, so b3 must be
            ' disposed before temp1.bmp is deleted.
            b3.Dispose()
            b.Dispose()
            b2.Dispose()
            My.Computer.FileSystem.DeleteFile(temp_bmp, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Next
        Me.Text = "ok"
    End Sub
End Class
