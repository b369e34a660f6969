'--------------------------------------------------------------------------------
'   Stand-in for Mono only (compiled on Linux): Mono's
'   My.Computer.FileSystem.CopyFile(file, file, UIOption, UICancelOption) copies a
'   directory and throws. This shadows My.Computer.FileSystem with the two members
'   the program calls and hands them on to Microsoft.VisualBasic.FileIO.FileSystem.
'--------------------------------------------------------------------------------
Imports Microsoft.VisualBasic.FileIO

Namespace My

    Partial Friend Class MyComputer

        Public Shadows ReadOnly Property FileSystem() As MonoFileSystem
            Get
                Return New MonoFileSystem
            End Get
        End Property

    End Class

    Friend Class MonoFileSystem

        Public Sub CopyFile(ByVal sourceFileName As String, ByVal destinationFileName As String, ByVal showUI As UIOption, ByVal onUserCancel As UICancelOption)
            Microsoft.VisualBasic.FileIO.FileSystem.CopyFile(sourceFileName, destinationFileName, showUI, onUserCancel)
        End Sub

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption, ByVal onUserCancel As UICancelOption)
            Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(file, showUI, recycle, onUserCancel)
        End Sub

    End Class

End Namespace
