' Stand-in for one member of Mono's Visual Basic run-time, compiled in on non-Windows builds only:
' Mono's My.Computer.FileSystem.DeleteFile(file, UIOption, RecycleOption) deletes a directory of
' that name instead of the file. Here My.Computer.FileSystem is a small class holding just the
' members Form6 calls, handing on to Microsoft.VisualBasic.FileIO.FileSystem, which works.
Namespace My
    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New MyFileSystem

        Friend Class MyFileSystem
            Public Function FileExists(file As String) As Boolean
                Return FileIO.FileSystem.FileExists(file)
            End Function

            Public Sub DeleteFile(file As String, showUI As FileIO.UIOption, recycle As FileIO.RecycleOption)
                FileIO.FileSystem.DeleteFile(file, showUI, recycle)
            End Sub
        End Class
    End Class
End Namespace
