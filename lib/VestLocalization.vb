Imports System.Resources

Namespace VestLocalization

    ''' <summary>
    ''' Localized text by key, read from the embedded English string table (Strings.resx).
    ''' </summary>
    Public Class ResManager

        Private ReadOnly manager As ResourceManager

        ''' <summary>Never throws: a missing table only makes every key come back as itself.</summary>
        Public Sub New()
            Try
                manager = New ResourceManager("Strings", GetType(ResManager).Assembly)
            Catch
                manager = Nothing
            End Try
        End Sub

        ''' <summary>The text for the key, or the key itself when there is none.</summary>
        Public Function GetString(ByVal key As String) As String
            Return If(Lookup(key), key)
        End Function

        ''' <summary>
        ''' Sets the Text of each control (and of its children) from the entry named after the control;
        ''' text, the form's caption, from the entry named after the form. Text without an entry stays.
        ''' </summary>
        Public Sub UpdateFromResourceFile(ByVal controls As Control.ControlCollection, ByRef text As String)
            If controls Is Nothing Then Exit Sub
            If controls.Owner IsNot Nothing Then
                Dim caption As String = Lookup(controls.Owner.Name)
                If caption IsNot Nothing Then text = caption
            End If
            UpdateTexts(controls)
        End Sub

        Private Sub UpdateTexts(ByVal controls As Control.ControlCollection)
            For Each c As Control In controls
                Dim value As String = Lookup(c.Name)
                If value IsNot Nothing Then c.Text = value
                UpdateTexts(c.Controls)
            Next
        End Sub

        ''' <summary>Sets each control's tooltip from the entry Name &amp; "_ToolTip", where there is one.</summary>
        Public Sub UpdateToolTipFromResourseFile(ByVal controls As Control.ControlCollection, ByVal toolTip As ToolTip)
            If controls Is Nothing OrElse toolTip Is Nothing Then Exit Sub
            For Each c As Control In controls
                If Not String.IsNullOrEmpty(c.Name) Then
                    Dim value As String = Lookup(c.Name & "_ToolTip")
                    If value IsNot Nothing Then toolTip.SetToolTip(c, value)
                End If
                UpdateToolTipFromResourseFile(c.Controls, toolTip)
            Next
        End Sub

        Private Function Lookup(ByVal key As String) As String
            If manager Is Nothing OrElse String.IsNullOrEmpty(key) Then Return Nothing
            Try
                Return manager.GetString(key)
            Catch
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
