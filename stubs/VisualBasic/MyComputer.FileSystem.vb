' Stand-in for one member of Visual Basic's runtime under Mono: My.Computer.FileSystem.
' Mono's Microsoft.VisualBasic FileSystemProxy.DeleteFile(file, UIOption, RecycleOption) calls
' DeleteDirectory and throws DirectoryNotFoundException for a file that exists, while the shared
' Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile works. This file hands My.Computer.FileSystem
' to that shared class, so the programs' calls stay as they are. Every member the programs call
' through My.Computer.FileSystem is a shared member of it. Linked into UTL3PM03 and UTL3PM01.
Namespace My

    Partial Friend Class MyComputer

        Public Shadows ReadOnly Property FileSystem As Microsoft.VisualBasic.FileIO.FileSystem
            Get
                Return New Microsoft.VisualBasic.FileIO.FileSystem()
            End Get
        End Property

    End Class

End Namespace
