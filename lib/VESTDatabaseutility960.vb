Namespace VESTDatabaseutility960

    ''' <summary>
    ''' The plug library: the index file &lt;library&gt;/&lt;unit&gt;.txt ("MM" or "Inch"), one
    ''' CavityName=file a line, the file relative to the library folder or absolute.
    ''' </summary>
    Public Class PlugLibrary

        Private ReadOnly files As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Reads the index; throws when the library folder or its index file cannot be opened.</summary>
        Public Sub New(ByVal libraryPath As String, ByVal unit As String)
            Dim folder As String = If(libraryPath, "").Trim().Replace("\"c, Path.DirectorySeparatorChar)
            If folder = "" OrElse Not Directory.Exists(folder) Then
                Throw New DirectoryNotFoundException("The plug library folder """ & libraryPath & """ does not exist.")
            End If
            Dim index As String = Path.Combine(folder, unit & ".txt")
            If Not File.Exists(index) Then
                Throw New FileNotFoundException("The plug library has no index file """ & unit & ".txt"".", index)
            End If
            For Each line As String In File.ReadAllLines(index)
                Dim eq As Integer = line.IndexOf("="c)
                If eq <= 0 Then Continue For
                Dim name As String = line.Substring(0, eq).Trim()
                Dim target As String = line.Substring(eq + 1).Trim().Replace("\"c, Path.DirectorySeparatorChar)
                If name <> "" AndAlso target <> "" Then files(name) = Path.GetFullPath(Path.Combine(folder, target))
            Next
        End Sub

        ''' <summary>The full path of the plug file for the cavity name, or "" when there is none.</summary>
        Public Function GetFilePath(ByVal cavityName As String) As String
            Dim result As String = Nothing
            If cavityName Is Nothing OrElse Not files.TryGetValue(cavityName.Trim(), result) Then Return ""
            Return result
        End Function

    End Class

End Namespace
