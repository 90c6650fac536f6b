''' <summary>
''' Drives frmAssemblyInterface by clicking its buttons, rows and menus on a form opened with
''' Host.OpenInterface. The form lists cavities in datagridCompList and, in datagridPartList, the
''' parts placed for the selected rows. Most tests first place the plugs with CAssemble.Assemble
''' (PlacePlugs), so the form opens over existing parts. They then delete, update or reassemble, and
''' read the outcome through AutoAssembleTests.Placed or the component list. Private controls and
''' members are reached by name with Host.Find and reflection. MessageBoxes answers Yes where the
''' form asks before changing the assembly, and texts gathered before the form opens are cleared, so
''' a closing empty check covers only the form.
''' </summary>
Public Class AssemblyInterfaceTests
    Private Shared Function Column(ByVal grid As DataGridView, ByVal index As Integer) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(index).Value)).ToArray()
    End Function

    Private Shared Sub PlacePlugs(ByVal host As Host, ByVal doc As ModelDoc2)
        Call New CAssemble(host.App, doc, "1000").Assemble()
        host.WaitForForms()
    End Sub

    <Fact>
    Public Sub OpeningListsEveryCavityWithTheStatusAndPartsPlacedBeforeAndTheStatusSortTakesEveryIcon()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes()
            PlacePlugs(host, doc)
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            Dim cavities As DataGridView = Host.Find(Of DataGridView)(form, "datagridCompList")
            ' The ids are sorted here because the grid's own order is checked separately below.
            Assert.Equal({"C1", "F1", "O1", "P1", "X1", "X2", "X3"}, Column(cavities, 0).OrderBy(Function(s) s).ToArray())
            Dim x1 As DataGridViewRow = PickerTests.Row(form, "X1")
            ' The status column holds an image whose Tag identifies the icon. X1, whose plug is in
            ' place, shows the one tagged O.
            Assert.Equal("O", CType(x1.Cells(2).Value, System.Drawing.Image).Tag)
            Dim parts As DataGridView = Host.Find(Of DataGridView)(form, "datagridPartList")
            ' There is one row per placed plug, giving the cavity id and the file name, with X1
            ' first.
            Assert.Equal({"X1 XPlug10.sldprt", "X2 XPlug8.sldprt"}, parts.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value & " " & r.Cells(1).Value)).ToArray())
            ' The part folder box shows the CADModels folder of the scratch copy.
            Assert.Equal(Path.Combine(host.Folder, "CADModels"), form.txtPartFileDirectory.Text)
            ' Placed rows open on top. Deleting X1's part shows the "update required" icon, which sorts with
            ' the OK rows; each click on the Status header turns the order of the rest.
            Assert.Equal({"X3", "P1", "O1", "F1", "C1"}, Column(cavities, 0).Skip(2).ToArray())
            x1.Selected = True
            parts.ClearSelection()
            ' Row 0 is X1's part, by the order checked above, so the delete removes XPlug10 from
            ' the list.
            parts.Rows(0).Selected = True
            Host.Find(Of Button)(form, "cmdDelete").PerformClick()
            For Each expected As String() In {New String() {"C1", "F1", "O1", "P1", "X3"}, New String() {"X3", "P1", "O1", "F1", "C1"}}
                ' A header click has no public trigger, so the protected OnColumnHeaderMouseClick
                ' is invoked by reflection with column 2 and row -1, the shape a click on the
                ' Status header takes.
                GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cavities, {New DataGridViewCellMouseEventArgs(2, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
                ' The two placed rows stay on top in either order through both sorts, while the
                ' other five flip between descending and ascending.
                Assert.Equal({"X1", "X2"}, Column(cavities, 0).Take(2).OrderBy(Function(s) s).ToArray())
                Assert.Equal(expected, Column(cavities, 0).Skip(2).ToArray())
            Next
            ' Without Show All, a selection left with only a hidden row (C1, once cartridge valves are
            ' hidden) lists no parts.
            Host.Find(Of CheckBox)(form, "ChkShowAll").Checked = False
            cavities.ClearSelection()
            PickerTests.Row(form, "C1").Selected = True
            PickerTests.Row(form, "X2").Selected = True
            ' The menu item is a private field, so it is read by reflection and clicked. Here the
            ' click is what hides C1.
            GetType(frmAssemblyInterface).GetField("_oMenuItemCV", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form).PerformClick()
            ' Deselecting X2 leaves C1, now hidden, as the only selected row.
            PickerTests.Row(form, "X2").Selected = False
            Assert.Empty(parts.Rows)
            form.cmdCancel.PerformClick()
            host.WaitForForms()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateRemovesADeletedPartAndASecondUpdateWorks()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes(DialogResult.Yes)
            PlacePlugs(host, doc)
            ' Texts from the placing run are dropped, so the final empty check sees only boxes the
            ' form shows.
            boxes.Texts.Clear()
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            Dim cavities As DataGridView = Host.Find(Of DataGridView)(form, "datagridCompList")
            Dim parts As DataGridView = Host.Find(Of DataGridView)(form, "datagridPartList")
            For Each id As String In {"X1", "X2"}
                cavities.ClearSelection()
                PickerTests.Row(form, id).Selected = True
                parts.ClearSelection()
                ' The part row is found by its cavity id in column 0 rather than by position,
                ' because the first pass changes the list.
                parts.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = id).Selected = True
                Host.Find(Of Button)(form, "cmdDelete").PerformClick()
                form.cmdAssemble.PerformClick()
                ' DoEvents lets the update finish before components are read.
                Application.DoEvents()
                ' XPlug10 belongs to X1, so it must be gone after the first pass and stay gone
                ' after the second.
                Assert.DoesNotContain(AutoAssembleTests.Placed(host, doc), Function(p) p.Contains("XPlug10"))
            Next
            Assert.Empty(AutoAssembleTests.Placed(host, doc))
            ' After both deletions and updates no tagged component is left, and the button still
            ' reads Update, so the form stays ready for another update.
            Assert.Equal("Update", form.cmdAssemble.Text)
            form.cmdCancel.PerformClick()
            host.WaitForForms()
            Assert.Equal("", boxes.All)
        End Using
    End Sub

    <Fact>
    Public Sub AutomaticModeAssemblesTheStoredSchematicAndCloses()
        Dim host As New Host()
        ' C1 also has an accessory without a CAD file, which adds nothing.
        host.EditSchematic("</Accessory>", "</Accessory><Accessory/>")
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes()
            ' showForm(True) runs the form in automatic mode: it assembles the schematic stored in
            ' the manifold and closes by itself, so WaitForForms returns without any click.
            Call New frmAssemblyInterface(host.App, doc, "1000").showForm(True)
            host.WaitForForms()
            Assert.Equal("", boxes.All)
        End Using
        Assert.Equal(0.5, CType(CType(doc.GetComponents(False), Object())(0), Component2).MaterialPropertyValues(7))
        ' Unlike the AutoAssembleTests list, this one also holds Coil.sldprt in the a04 cavity
        ' beside SolenoidValve.SLDASM, and the empty accessory adds no entry.
        Assert.Equal({"Coil.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a04",
                      "DirectionalValve.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a06",
                      "OrificeDisc.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a09",
                      "OrificePlug.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a09",
                      "SolenoidValve.SLDASM -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a04",
                      "XPlug10.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a01",
                      "XPlug8.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a02"}, AutoAssembleTests.Placed(host, doc))
    End Sub
    <Fact>
    Public Sub AssembleDeletesPartsWhoseCavityIsGoneWhenAsked()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes(DialogResult.Yes)
            PlacePlugs(host, doc)
            ' Retagging XPlug8-1 with an id the manifold lacks turns it into a part whose cavity
            ' is gone.
            host.TagWithAGoneCavity(doc, "XPlug8-1")
            boxes.Texts.Clear()
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            ' Assemble asks before deleting that part. The Yes answer lets the deletion go ahead,
            ' and the box text must mention unreferenced.
            form.cmdAssemble.PerformClick()
            form.cmdCancel.PerformClick()
            host.WaitForForms()
            Assert.Contains("unreferenced", boxes.All, StringComparison.OrdinalIgnoreCase)
        End Using
        ' Only the manifold and X1's plug remain, in that order.
        Assert.Equal({"Manifold-1", "XPlug10-1"}, CType(doc.GetComponents(False), Object()).Cast(Of Component2)().Select(Function(c) c.Name2).ToArray())
    End Sub

    <Fact>
    Public Sub ASecondUpdateReplacesTheOrificePlugOfAFootprintPort()
        ' Manifold2 is a second sample, which holds the cavity F21-P used below.
        Dim host As New Host("Manifold2")
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes(DialogResult.Yes)
            Dim form As frmAssemblyInterface = host.OpenInterface(doc)
            For Each pass As Integer In {1, 2}
                If pass = 2 Then
                    ' On the second pass the first part row, which is the plug placed in pass one,
                    ' is deleted before the same plug is chosen again.
                    Host.Find(Of DataGridView)(form, "datagridPartList").Rows(0).Selected = True
                    Host.Find(Of Button)(form, "cmdDelete").PerformClick()
                End If
                ' SelectCADModel opens the CAD model picker for F21-P, and the callback adds
                ' OrificePlug.sldprt in that dialog and confirms it.
                PickerTests.SelectCADModel(form, "F21-P", Sub(dialog)
                                                              PickerTests.AddFiles(dialog, "OrificePlug.sldprt")
                                                              Host.Find(Of Button)(dialog, "cmdOK").PerformClick()
                                                          End Sub)
                form.cmdAssemble.PerformClick()
                Application.DoEvents()
                ' Exactly one tagged component exists after each pass, so the second update
                ' replaces the plug rather than adding another.
                Assert.Equal({"OrificePlug.sldprt -> 9c4e7b10-2d3f-4a5b-8c6d-7e8f90a1b204"}, AutoAssembleTests.Placed(host, doc))
            Next
            form.cmdCancel.PerformClick()
            host.WaitForForms()
            Assert.Equal("", boxes.All)
        End Using
    End Sub
End Class
