' Stands in for Microsoft.VisualBasic.FileSystem.MkDir, which under Mono makes one folder named by
' the whole path, backslashes included, and fails the next time. As on .NET Framework, the folder
' is made with every missing folder above it. Compiled into the program, it takes the place of the
' runtime's MkDir.
Friend Module VBRuntime

    Public Sub MkDir(ByVal Path As String)
        IO.Directory.CreateDirectory(Path)
    End Sub

End Module
