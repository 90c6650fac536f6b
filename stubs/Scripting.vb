' STAND-IN for the Scripting runtime's FileSystemObject (a COM library, not to be had here).
' It does the real work on the file system through System.IO. CreateObject("Scripting.FileSystemObject")
' finds it by its ProgId.
Namespace Scripting
    Public Enum FileAttribute
        Normal = 0
        Hidden = 2
        System = 4
        Directory = 16
    End Enum

    <System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return System.IO.Directory.Exists(FolderSpec)
        End Function

        Public Function GetFolder(ByVal FolderPath As String) As Folder
            If Not FolderExists(FolderPath) Then Throw New DirectoryNotFoundException(FolderPath)
            Return New Folder(New DirectoryInfo(FolderPath))
        End Function
    End Class

    Public Class Folder
        Private ReadOnly Info As DirectoryInfo

        Public Sub New(ByVal Info As DirectoryInfo)
            Me.Info = Info
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Info.Name
            End Get
        End Property

        ''' <summary>The folder's attribute bits, as the Scripting runtime reports them (Directory = 16).</summary>
        Public ReadOnly Property Attributes As FileAttribute
            Get
                Return CType(Info.Attributes And (FileAttributes.Directory Or FileAttributes.ReadOnly Or FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Archive), FileAttribute)
            End Get
        End Property

        Public ReadOnly Property SubFolders As Folders
            Get
                Return New Folders(Info.GetDirectories().OrderBy(Function(d) d.Name).Select(Function(d) New Folder(d)).ToList())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Folders here supports only Count and For Each, while the Scripting runtime's Folders
    ''' collection also has Item and Add.
    ''' </summary>
    Public Class Folders
        Implements IEnumerable

        Private ReadOnly Items As List(Of Folder)

        Public Sub New(ByVal Items As List(Of Folder))
            Me.Items = Items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class
End Namespace
