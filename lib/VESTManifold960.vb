' Parses the schematic XML string into read-only objects. ReadFromXMLString builds one Cavity for
' each direct Cavity child of the root, and each Cavity reads its IDs and footprint flag from that
' element's attributes. Linked CAD files come from LinkedCADFile children. Accessories come from
' Accessory children, and each accessory reads linked files of its own in the same way. Every
' value is an attribute, and a missing one reads as an empty string.
Imports System.Xml.Linq

Namespace VESTManifold960

    ''' <summary>
    ''' The schematic stored in the manifold part (attribute "VESTSchematicData", parameter
    ''' "ManifoldData"): &lt;Manifold&gt; with &lt;Cavity&gt; elements, their &lt;LinkedCADFile&gt;s
    ''' and &lt;Accessory&gt; elements holding linked CAD files of their own.
    ''' </summary>
    Public Class Manifold

        Private ReadOnly cavities As New List(Of Cavity)

        ''' <summary>Reads the schematic XML; False when it does not parse.</summary>
        Public Function ReadFromXMLString(ByVal xml As String) As Boolean
            ' Cleared first, so a string that fails to parse leaves the manifold with no cavities
            ' rather than those of an earlier read.
            cavities.Clear()
            Dim root As XElement
            Try
                root = XElement.Parse(xml)
            Catch
                Return False
            End Try
            ' Only direct children named Cavity are taken; a Cavity element nested deeper is not
            ' read.
            For Each element As XElement In root.Elements("Cavity")
                cavities.Add(New Cavity(element))
            Next
            Return True
        End Function

        Public ReadOnly Property NumberOfCavities As Integer
            Get
                Return cavities.Count
            End Get
        End Property

        ''' <summary>The cavity at the 1-based index.</summary>
        Public Function GetCavity(ByVal index As Integer) As Cavity
            ' Index 1 is the first cavity; 0 or a value above NumberOfCavities makes the list
            ' throw ArgumentOutOfRangeException.
            Return cavities(index - 1)
        End Function

    End Class

    ''' <summary>One cavity of the schematic.</summary>
    Public Class Cavity

        Public ReadOnly Property CavityID As String
        Public ReadOnly Property ComponentID As String
        Public ReadOnly Property FootPrintID As String
        Public ReadOnly Property IsFootPrint As Boolean
        Public ReadOnly Property ComponentProperties As Properties

        Friend Sub New(ByVal element As XElement)
            CavityID = Value(element, "CavityID")
            ComponentID = Value(element, "ComponentID")
            FootPrintID = Value(element, "FootPrintID")
            Dim footPrint As String = Value(element, "IsFootPrint").Trim()
            ' After trimming, only "1" or "true" in any case counts as a footprint; "0", "yes" or
            ' a missing attribute give False.
            IsFootPrint = footPrint = "1" OrElse String.Equals(footPrint, "True", StringComparison.OrdinalIgnoreCase)
            ComponentProperties = New Properties(element)
        End Sub

        ''' <summary>
        ''' Reads an attribute of the element, not a child element. A missing attribute gives ""
        ''' rather than Nothing, so callers can Trim or compare the result without a null check.
        ''' </summary>
        Friend Shared Function Value(ByVal element As XElement, ByVal name As String) As String
            Dim a As XAttribute = element.Attribute(name)
            If a Is Nothing Then Return ""
            Return a.Value
        End Function

        ''' <summary>
        ''' Builds a 1-based Visual Basic Collection from the direct LinkedCADFile children, in
        ''' document order; an element with none gives an empty collection.
        ''' </summary>
        Friend Shared Function LinkedFiles(ByVal element As XElement) As Collection
            Dim result As New Collection
            For Each e As XElement In element.Elements("LinkedCADFile")
                result.Add(New LinkedCADFile(Value(e, "FileName"), Value(e, "FolderPath")))
            Next
            Return result
        End Function

        ''' <summary>The cavity's linked CAD files and accessories (1-based collections).</summary>
        Public Class Properties
            Public ReadOnly Property LinkedCADFiles As Collection
            ''' <summary>
            ''' Created by its initializer before the constructor body runs, so the loop below can
            ''' add to it.
            ''' </summary>
            Public ReadOnly Property Accessories As New Collection

            Friend Sub New(ByVal element As XElement)
                LinkedCADFiles = LinkedFiles(element)
                For Each e As XElement In element.Elements("Accessory")
                    ' Each accessory reads its linked files from its own LinkedCADFile children
                    ' through ModelData.
                    Accessories.Add(New Accessory(New ModelData(e)))
                Next
            End Sub
        End Class

        ''' <summary>One accessory of the cavity.</summary>
        Public Class Accessory
            Public ReadOnly Property ModelData As ModelData

            Friend Sub New(ByVal data As ModelData)
                ModelData = data
            End Sub
        End Class

        ''' <summary>The CAD model data of an accessory.</summary>
        Public Class ModelData
            Public ReadOnly Property LinkedCADFiles As Collection

            Friend Sub New(ByVal element As XElement)
                LinkedCADFiles = LinkedFiles(element)
            End Sub
        End Class

        ''' <summary>A linked CAD file: its name and folder.</summary>
        Public Class LinkedCADFile
            Public ReadOnly Property FileName As String
            Public ReadOnly Property FolderPath As String

            Friend Sub New(ByVal fileName As String, ByVal folderPath As String)
                Me.FileName = fileName
                Me.FolderPath = folderPath
            End Sub
        End Class

    End Class

End Namespace
