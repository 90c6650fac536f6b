' STAND-IN for Microsoft.WindowsAPICodePack.Shell (Windows shell thumbnails, not to be had here).
' A CAD file's preview is a renderer's work, so the thumbnail is a blank bitmap.
Namespace Microsoft.WindowsAPICodePack.Shell
    Public Class ShellFile
        Implements IDisposable

        Private ReadOnly Path As String

        Private Sub New(ByVal Path As String)
            Me.Path = Path
        End Sub

        Public Shared Function FromFilePath(ByVal Path As String) As ShellFile
            If Not File.Exists(Path) Then Throw New FileNotFoundException(Path)
            Return New ShellFile(Path)
        End Function

        Public ReadOnly Property Thumbnail As ShellThumbnail
            Get
                Return New ShellThumbnail()
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ShellThumbnail
        Public ReadOnly Property ExtraLargeBitmap As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(256, 256)
            End Get
        End Property
    End Class
End Namespace
