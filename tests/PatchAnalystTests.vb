' The jobs of the Patch Analyst menu, each run as its menu item runs it.
Imports System.IO
Imports NetTopologySuite.IO.Esri.Dbf.Fields

''' <summary>
''' Each test writes its data into a fresh folder from TempFolder, so names such as patches.shp
''' repeat without clashing. Every answer list opens with an OK click for the first form a command
''' shows, and Unanswered at 0 proves that every expected dialog appeared, in that order.
''' </summary>
Public Class PatchAnalystTests

    <Fact>
    Public Sub AreaAndPerimeterAreAddedAndFilled()
        ' The first patch is a 100 m square: 10,000 m² and 400 m of perimeter. The second is a 100
        ' m square with a 50 m square hole, so its area is 10,000 - 2,500 = 7,500 m², and its
        ' perimeter counts the hole's edge as well: 400 + 200 = 600 m.
        Dim file As String = WriteShapefile(Path.Combine(TempFolder(), "patches.shp"), {New DbfNumericInt32Field("ID")},
            {Square(0, 0, 100), 1},
            {Polygon({200, 0, 200, 100, 300, 100, 300, 0, 200, 0}, {225, 25, 275, 25, 275, 75, 225, 75, 225, 25}), 2})
        Dim host As HostApplication = HostWith(file)
        Dim command = host.CreateCommand("PatchAnalyst.PerimeterAreaCommand")
        ' HostWith has already selected the layer in the table of contents before this check.
        Assert.True(command.Enabled)

        ' After the opening OK the job asks a single yes-or-no question, and it does so before
        ' OnClick returns.
        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Click("Yes"))
            command.OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        Dim dbf As String = Path.ChangeExtension(file, ".dbf")
        ' Values are read back from the .dbf beside the shapefile, so the test checks what the job
        ' wrote to disk.
        Assert.Equal({10000.0, 7500.0}, ReadColumn(dbf, "Area").Select(Function(v) CDbl(v)))
        Assert.Equal({400.0, 600.0}, ReadColumn(dbf, "Perimeter").Select(Function(v) CDbl(v)))
    End Sub

    <Fact>
    Public Sub SpeciesCompositionStringsBecomeOneFieldPerSpecies()
        ' A stand with no string is passed over; one whose string lacks the space stops the run with a message.
        Dim file As String = WriteShapefile(Path.Combine(TempFolder(), "stands.shp"), {New DbfCharacterField("FRI", 30)},
            {Square(0, 0, 10), "SB 8BW 1PO 1"}, {Square(20, 0, 10), "BW 0"}, {Square(40, 0, 10), Nothing}, {Square(60, 0, 10), "PO 5SB 5"}, {Square(80, 0, 10), "SB8"})
        Dim command = HostWith(file).CreateCommand("PatchAnalyst.FRIConversionCommand")

        ' The typed answer names the field that holds the strings. The final OK acknowledges the
        ' error raised by the fifth stand, which is why that message is the last one seen.
        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Click("Yes"), Dialogs.Type("FRI"), Dialogs.Click("OK"))
            command.OnClick()
            Assert.Equal(0, answers.Unanswered)
            Assert.Contains("Error interpreting the FRI string", answers.Seen.Last())
        End Using

        Dim dbf As String = Path.ChangeExtension(file, ".dbf")
        ' A species a string lacks reads 0: a dBASE number holds no null.
        Assert.Equal(New Object() {8, 0, 0, 5, 0}, ReadColumn(dbf, "SB").ToArray())
        ' The second stand's "BW 0" gives 10, so a 0 after a code counts as 10. The third stand,
        ' which has no string, and the fifth, where the run stops, read 0 in every column.
        Assert.Equal(New Object() {1, 10, 0, 0, 0}, ReadColumn(dbf, "BW").ToArray())
        Assert.Equal(New Object() {1, 0, 0, 5, 0}, ReadColumn(dbf, "PO").ToArray())
    End Sub

    <Fact>
    Public Sub NeighbourhoodMeanAveragesTheFeaturesWithinTheDistance()
        ' Three 10 m squares hold VAL 10, 20 and 50. The centres of a and b are 20 m apart, while
        ' c lies at least 70 m from both, so a 30 m distance pairs a with b and leaves c on its
        ' own.
        Dim file As String = WriteShapefile(Path.Combine(TempFolder(), "stands.shp"), {New DbfNumericInt32Field("VAL"), New DbfCharacterField("NAME", 10)},
            {Square(0, 0, 10), 10, "a"}, {Square(20, 0, 10), 20, "b"}, {Square(100, 0, 10), 50, "c"})
        Dim command = HostWith(file).CreateCommand("PatchAnalyst.NeighbourhoodMeanCommand")

        ' The answers give the field to average, the distance, and "<New Field>" in place of an
        ' existing field; that choice opens AddFieldForm, where the output field is named NMEAN
        ' and typed Double.
        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Type("VAL"), Dialogs.Type("30"), Dialogs.Type("<New Field>"),
                                     Dialogs.Fill(Of AddFieldForm)(Sub(f)
                                                                      f.txtFieldName.Text = "NMEAN"
                                                                      f.cboFieldType.Text = "Double"
                                                                  End Sub, "OK"))
            command.OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        ' a and b each average over both: (10 + 20) / 2 = 15. c averages over itself only, giving
        ' its own 50.
        Assert.Equal({15.0, 15.0, 50.0}, ReadColumn(Path.ChangeExtension(file, ".dbf"), "NMEAN").Select(Function(v) CDbl(v)))
        ' The job leaves an attribute table window open. Closing it keeps a later test's Dialogs
        ' from taking it for the topmost visible form.
        CloseTableWindows()
    End Sub

    <Fact>
    Public Sub NeighbourhoodMeanRefusesATextField()
        ' The layer's only field is text, so the job is offered no numeric field.
        Dim file As String = WriteShapefile(Path.Combine(TempFolder(), "stands.shp"), {New DbfCharacterField("NAME", 10)}, {Square(0, 0, 10), "a"})
        Dim command = HostWith(file).CreateCommand("PatchAnalyst.NeighbourhoodMeanCommand")

        ' Typing NAME picks the text field. The closing OK acknowledges the type error, which is
        ' therefore the last message seen.
        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Type("NAME"), Dialogs.Click("OK"))
            command.OnClick()
            Assert.Contains("Field Type Error: Derivation field must be of numeric type.", answers.Seen.Last())
        End Using
    End Sub

    Private Shared Function QuerySetFile() As String
        Dim file As String = Path.Combine(TempFolder(), "habitat.txt")
        ' There are two query sets, each opened by a line starting with an apostrophe and ended by
        ' a blank line. Each query line is a value, a bar and a query. The next test shows that
        ' both of Moose's lines are applied, whatever their first character.
        IO.File.WriteAllLines(file, {"'Moose", "$5|[CLASS] = 'forest'", ";1|[CLASS] = 'water'", "", "'Beaver", "$9|[CLASS] = 'water'", ""})
        Return file
    End Function

    Private Shared Function ClassesShapefile() As String
        ' There is one feature per class and every SCORE starts at 0, so a SCORE still 0
        ' afterwards shows that no query matched that feature.
        Return WriteShapefile(Path.Combine(TempFolder(), "cover.shp"), {New DbfCharacterField("CLASS", 10), New DbfNumericInt32Field("SCORE")},
            {Square(0, 0, 10), "forest", 0}, {Square(20, 0, 10), "water", 0}, {Square(40, 0, 10), "rock", 0})
    End Function

    <Fact>
    Public Sub AttributeModellingWritesEachQueryValueIntoTheTargetField()
        Dim file As String = ClassesShapefile()
        Dim command = HostWith(file).CreateCommand("PatchAnalyst.AttributeModellingCommand")

        ' The Open dialog appears while the form's action is still inside cmdImport.PerformClick.
        ' A fresh timer tick answers it, which is why its answer comes after the form's answer in
        ' the list. cmdCancel ends the form, so that OnClick can return.
        Using answers As New Dialogs(Dialogs.Click("OK"),
                                     Dialogs.Fill(Of AttributeModellingForm)(Sub(f)
                                                                                f.cmdImport.PerformClick()
                                                                                f.cboCritterBox.Text = "Moose"
                                                                                f.cmdLoad.PerformClick()
                                                                                f.cboTargetField.Text = "SCORE"
                                                                                f.cmdRun.PerformClick()
                                                                                f.cmdCancel.PerformClick()
                                                                            End Sub),
                                     Dialogs.Type(QuerySetFile(), "Open"))
            command.OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        ' forest gets Moose's 5 and water gets Moose's 1, while rock matches neither query and
        ' keeps 0. Beaver's 9 for water goes unused, since only Moose was loaded.
        Assert.Equal(New Object() {5, 1, 0}, ReadColumn(Path.ChangeExtension(file, ".dbf"), "SCORE").ToArray())
    End Sub

    <Fact>
    Public Sub AttributeModellingKeepsToTheSelectionAndAddsATextField()
        Dim file As String = ClassesShapefile()
        Dim exported As String = Path.Combine(TempFolder(), "deer.txt")
        Dim host As HostApplication = HostWith(file)
        ' HostWith selected the layer, so SelectedLayer is that layer. Selecting every CLASS other
        ' than water leaves forest and rock selected.
        Dim layer As ESRI.ArcGIS.Carto.IFeatureSelection = DirectCast(host.Document, MxDocument).SelectedLayer
        layer.SelectFeatures(New ESRI.ArcGIS.Geodatabase.QueryFilter With {.WhereClause = "CLASS <> 'water'"}, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)

        ' The set built by hand is saved and exported with nothing imported before; a blank width is refused.
        Using answers As New Dialogs(Dialogs.Click("OK"),
                                     Dialogs.Fill(Of AttributeModellingForm)(Sub(f)
                                                                                ' The query would match forest and water (SCORE 0,
                                                                                ' not rock), but water is outside the selection, so
                                                                                ' only forest gets "high".
                                                                                f.txtAttributeValue.Text = "high"
                                                                                f.txtQuery.Text = "[SCORE] = 0 AND ([CLASS] <> 'rock')"
                                                                                f.cmdAdd.PerformClick()
                                                                                ' Run is met by AddFieldForm twice. The first
                                                                                ' attempt leaves the width blank and is refused with
                                                                                ' a message; the second gives a width of 20.
                                                                                f.cmdRun.PerformClick()
                                                                                ' Save asks for the set's name through an input box,
                                                                                ' answered "Deer". Export then offers the sets in
                                                                                ' MultiSelectForm before the Save file dialog.
                                                                                f.cmdSave.PerformClick()
                                                                                f.cmdExport.PerformClick()
                                                                                f.cmdCancel.PerformClick()
                                                                            End Sub),
                                     Dialogs.Fill(Of AddFieldForm)(Sub(f)
                                                                      f.txtFieldName.Text = "HAB"
                                                                      f.cboFieldType.Text = "Text"
                                                                      f.txtWidth.Text = ""
                                                                  End Sub, "OK"),
                                     Dialogs.Click("OK"),
                                     Dialogs.Fill(Of AddFieldForm)(Sub(f) f.txtWidth.Text = "20", "OK"),
                                     Dialogs.Type("Deer"),
                                     Dialogs.Fill(Of MultiSelectForm)(Sub(f) f.lstDataSet.SelectedItem = "Deer", "OK"),
                                     Dialogs.Type(exported, "Save"))
            host.CreateCommand("PatchAnalyst.AttributeModellingCommand").OnClick()
            Assert.Equal(0, answers.Unanswered)
            ' Seen(3) is the fourth dialog. It follows the opening form, the modelling form and
            ' the first AddFieldForm, and it is the refusal of the blank width.
            Assert.Contains("Numbers are the only valid input for width and decimal places", answers.Seen(3))
        End Using

        ' Rows the job did not write read Nothing in the new text field, whereas a numeric field
        ' reads 0.
        Assert.Equal(New Object() {"high", Nothing, Nothing}, ReadColumn(Path.ChangeExtension(file, ".dbf"), "HAB").ToArray())
        Using reader As New NetTopologySuite.IO.Esri.Dbf.DbfReader(Path.ChangeExtension(file, ".dbf"))
            ' The width of 20 comes from the second AddFieldForm answer, given after the blank one
            ' was refused.
            Assert.Equal(20, reader.Fields("HAB").Length)
        End Using
        ' Only the spaces right before the parenthesis are dropped.
        Assert.Equal({"'Deer", "$high|  [SCORE] = 0 AND([CLASS] <> 'rock')"}, IO.File.ReadAllLines(exported))
    End Sub

    <Fact>
    Public Sub AttributeModellingExportWritesOnlyChosenSetsAndNothingOnCancel()
        Dim queries As String = QuerySetFile()
        Dim original As String = IO.File.ReadAllText(queries)
        Dim exported As String = Path.Combine(TempFolder(), "moose.txt")
        Dim host As HostApplication = HostWith(ClassesShapefile())

        Using answers As New Dialogs(Dialogs.Click("OK"),
                                     Dialogs.Fill(Of AttributeModellingForm)(Sub(f)
                                                                                f.cmdImport.PerformClick()
                                                                                ' There are three exports. The first is cancelled at
                                                                                ' the set list, the second is cancelled at the Save
                                                                                ' dialog after choosing Moose, and only the third
                                                                                ' writes the file.
                                                                                f.cmdExport.PerformClick()
                                                                                f.cmdExport.PerformClick()
                                                                                f.cmdExport.PerformClick()
                                                                                f.cmdCancel.PerformClick()
                                                                            End Sub),
                                     Dialogs.Type(queries, "Open"),
                                     Dialogs.Click("Cancel"),
                                     Dialogs.Fill(Of MultiSelectForm)(Sub(f) f.lstDataSet.SelectedItem = "Moose", "OK"),
                                     Dialogs.Click("Cancel"),
                                     Dialogs.Fill(Of MultiSelectForm)(Sub(f) f.lstDataSet.SelectedItem = "Moose", "OK"),
                                     Dialogs.Type(exported, "Save"))
            host.CreateCommand("PatchAnalyst.AttributeModellingCommand").OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        ' Import only reads the query file, and no export wrote to it, so its text is unchanged.
        Assert.Equal(original, IO.File.ReadAllText(queries))
        ' Only the chosen Moose set is written, with its two queries and its closing blank line;
        ' Beaver's lines are left out.
        Assert.Equal({"'Moose", "$5|[CLASS] = 'forest'", ";1|[CLASS] = 'water'", ""}, IO.File.ReadAllLines(exported))
    End Sub

    ''' <summary>
    ''' The dumbbell is two 100 m squares joined by a 50 m by 10 m handle: 10,000 + 10,000 + 500 =
    ''' 20,500 m². A 10 m inward buffer leaves each square an 80 m core of 6,400 m². It erases the
    ''' 15 m square, whose side is shorter than the 20 m the buffer removes.
    ''' </summary>
    Private Shared Function PatchesForCores() As String
        ' A square, a dumbbell whose 10 m wide handle vanishes under a 10 m buffer, and a patch too small to keep a core.
        Return WriteShapefile(Path.Combine(TempFolder(), "patches.shp"), {New DbfNumericInt32Field("ID")},
            {Square(0, 0, 100), 1},
            {Polygon({200, 0, 200, 100, 300, 100, 300, 55, 350, 55, 350, 100, 450, 100, 450, 0, 350, 0, 350, 45, 300, 45, 300, 0, 200, 0}), 2},
            {Square(500, 0, 15), 3})
    End Function

    ''' <summary>
    ''' Both cores tests share these values. The batch test changes the buffer text on top of them,
    ''' and the two ticked boxes show up as the last two fields of the batch line.
    ''' </summary>
    Private Shared Sub FillCores(ByVal form As CreateCoresForm, ByVal output As String)
        form.lstLayers.SelectedIndex = 0
        form.txtFilenameOut.Text = output
        form.cboIdField.SelectedItem = "ID"
        form.txtBufferSize.Text = "10"
        form.chkDetach.Checked = True
        form.chkAddLayer.Checked = True
    End Sub

    <Fact>
    Public Sub CoresShrinkEachPatchAndSplitWhereTheCoreSplits()
        Dim host As HostApplication = HostWith(PatchesForCores())
        Dim output As String = Path.Combine(TempFolder(), "cores.shp")

        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Fill(Of CreateCoresForm)(Sub(f) FillCores(f, output), "OK"))
            host.CreateCommand("PatchAnalyst.CreateCoresCommand").OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        Dim dbf As String = Path.ChangeExtension(output, ".dbf")
        ' Patch 1 keeps one core, patch 2 yields one row for each half, and patch 3 has no row,
        ' since its core vanishes.
        Assert.Equal(New Object() {1, 2, 2}, ReadColumn(dbf, "ID").ToArray())
        ' Patch_Area repeats the whole patch's area on every row of that patch, so both dumbbell
        ' rows read 20,500.
        Assert.Equal({10000.0, 20500.0, 20500.0}, ReadColumn(dbf, "Patch_Area").Select(Function(v) CDbl(v)))
        Dim cores As Double() = ReadColumn(dbf, "Core_Area").Select(Function(v) CDbl(v)).ToArray()
        Dim parts As Double() = ReadColumn(dbf, "Area").Select(Function(v) CDbl(v)).ToArray()
        ' The precision of 3 compares to three decimal places, leaving room for rounding in the
        ' buffered outline.
        Assert.Equal(6400.0, cores(0), 3)
        Assert.Equal(6400.0, parts(0), 3)
        ' Each half of the dumbbell keeps an 80 m square core, and a sliver where the handle met it.
        Assert.InRange(parts(1), 6400.0, 6405.0)
        Assert.Equal(parts(1), parts(2), 3)
        ' Core_Area is the patch's total core, the sum of its parts, while Area is each part's own
        ' area.
        Assert.Equal(parts(1) + parts(2), cores(1), 3)
        ' The new layer, named after the output file, sits at index 0 of the map.
        Assert.Equal("cores", DirectCast(host.Document, MxDocument).FocusMap.Layer(0).Name)
    End Sub

    <Fact>
    Public Sub CoresBatchAppendsTheRunToTheBatchFileTheIniNames()
        ' The folder serves as the config home and also holds the batch file and the output path.
        Dim folder As String = TempFolder()
        Dim batch As String = Path.Combine(folder, "batch.txt")
        InConfigHome(folder, Sub()
                                 Directory.CreateDirectory(Path.Combine(folder, "PatchAnalyst"))
                                 ' The ini file goes in a PatchAnalyst folder under the config
                                 ' home. It first names the batch file under [Other], so the first
                                 ' Batch click finds no batch file set.
                                 Dim ini As String = Path.Combine(folder, "PatchAnalyst", "PatchAnalyst.ini")
                                 File.WriteAllLines(ini, {"[Other]", "Location=" & batch})
                                 Dim output As String = Path.Combine(folder, "cores.shp")

                                 ' Batch, like OK, waits for a buffer size that is a number, and says so when the ini names no batch file.
                                 Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Fill(Of CreateCoresForm)(Sub(f)
                                                                                                                        FillCores(f, output)
                                                                                                                        f.txtBufferSize.Text = "1.0.0"
                                                                                                                        Assert.False(f.cmdBatch.Enabled Or f.cmdOK.Enabled)
                                                                                                                        f.txtBufferSize.Text = "10"
                                                                                                                        ' This click meets the "No batch file is set"
                                                                                                                        ' message, which the last OK answers on a fresh
                                                                                                                        ' tick. The ini is then rewritten under
                                                                                                                        ' [PatchBatch], so the Batch press that Fill makes
                                                                                                                        ' afterwards appends the line.
                                                                                                                        f.cmdBatch.PerformClick()
                                                                                                                        File.WriteAllLines(ini, {"[PatchBatch]", "Location=" & batch})
                                                                                                                    End Sub, "Batch"), Dialogs.Click("OK"))
                                     HostWith(PatchesForCores()).CreateCommand("PatchAnalyst.CreateCoresCommand").OnClick()
                                     Assert.Equal(0, answers.Unanswered)
                                     ' Seen(2) is that message, after the opening form and the
                                     ' cores form.
                                     Assert.Contains("No batch file is set", answers.Seen(2))
                                 End Using

                                 ' The line holds the output folder, the output name without
                                 ' extension, the layer name, the ID field, the buffer, and the
                                 ' two ticked boxes.
                                 Assert.Equal({"CreateCores " & folder & ", cores, patches, ID, 10, True, True"}, File.ReadAllLines(batch))
                                 ' Batch only records the run; no cores are written.
                                 Assert.False(File.Exists(output))
                             End Sub)
    End Sub

    <Fact>
    Public Sub HexagonsOfTheGivenAreaCoverTheLayersExtent()
        ' The polygons, 400 by 300 m and 500 by 500 m, give a combined extent from 0 to 1,000 m
        ' across and 0 to 600 m up.
        Dim input As String = WriteShapefile(Path.Combine(TempFolder(), "patches.shp"), {New DbfNumericInt32Field("ID")},
                                              {Polygon({0, 0, 0, 300, 400, 300, 400, 0, 0, 0}), 1}, {Polygon({500, 100, 500, 600, 1000, 600, 1000, 100, 500, 100}), 2})
        Dim host As HostApplication = HostWith(input)
        ' The layer is renamed in the table of contents, and the output goes to another folder.
        DirectCast(host.Document, MxDocument).FocusMap.Layer(0).Name = "Stands"
        Dim output As String = Path.Combine(TempFolder(), "hexes.shp")

        ' The answers give 5 ha per hexagon, an offset of 0.5 and the output path. 5 ha is 50,000
        ' m², the area each hexagon is checked for below.
        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Type("5"), Dialogs.Type("0.5"), Dialogs.Type(output, "Save"))
            host.CreateCommand("PatchAnalyst.CreateHexCommand").OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        Dim hexes = NetTopologySuite.IO.Esri.Shapefile.ReadAllGeometries(output)
        Dim extent As NetTopologySuite.Geometries.Geometry = Polygon({0, 0, 0, 600, 1000, 600, 1000, 0, 0, 0})
        ' 23 hexagons of the lattice overlap the 1000 x 600 m extent; a 24th only touches it.
        Assert.Equal(23, hexes.Length)
        Assert.All(hexes, Sub(h)
                              Assert.Equal(50000.0, h.Area, 3)
                              ' The test asks for more than 1 m² inside rather than more than 0,
                              ' so a hexagon that only touches the edge, with an overlap the size
                              ' of a rounding error, would fail it.
                              Assert.True(h.Intersection(extent).Area > 1)
                          End Sub)
        ' The hexagons tile the plane without overlap, so they cover the extent when their parts inside it add up to it.
        Assert.Equal(extent.Area, hexes.Sum(Function(h) h.Intersection(extent).Area), 3)
        ' The new layer is named after the output file, not after the renamed input layer, and
        ' sits at the top of the map.
        Assert.Equal("hexes", DirectCast(host.Document, MxDocument).FocusMap.Layer(0).Name)
    End Sub

    <Fact>
    Public Sub HexagonsLargerThanTheExtentAreRefusedWithTheGeneratorsStatus()
        ' 10 ha is 100,000 m², ten times the 10,000 m² extent of the 100 m square. The generator
        ' therefore reports status 1 and writes nothing, and the final OK acknowledges that
        ' message.
        Dim input As String = WriteShapefile(Path.Combine(TempFolder(), "patches.shp"), {New DbfNumericInt32Field("ID")}, {Square(0, 0, 100), 1})
        Dim output As String = Path.Combine(TempFolder(), "hexes.shp")

        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Type("10"), Dialogs.Type("0"), Dialogs.Type(output, "Save"), Dialogs.Click("OK"))
            HostWith(input).CreateCommand("PatchAnalyst.CreateHexCommand").OnClick()
            Assert.Contains("Hexagon area larger than coverage bounding box", answers.Seen.Last())
        End Using
        Assert.False(File.Exists(output))
    End Sub

    ''' <summary>Runs the command from its menu item and reads the parameter values its tool's dialog shows, then closes the dialog.</summary>
    Private Shared Function ToolDialogValues(ByVal progId As String, ByVal tool As String) As String()
        ' No Dialogs is used here. OnClick returns with the tool dialog still open, so the dialog
        ' is found afterwards among the open forms by its title.
        HostWith(PatchesForCores()).CreateCommand(progId).OnClick()
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = tool)
        ' The dialog's first control lists each parameter as "name: value".
        Dim values = DirectCast(dialog.Controls(0), ListBox).Items.Cast(Of String)().ToArray()
        ' Closing the dialog keeps it from staying visible into later tests, where Dialogs would
        ' take it for the topmost form.
        dialog.Close()
        Return values
    End Function

    <Fact>
    Public Sub DissolveOpensTheToolWithSinglePartOutputPreset()
        ' Only multi_part arrives preset, to SINGLE_PART; every other parameter is left empty.
        Assert.Equal({"in_features: ", "out_feature_class: ", "dissolve_field: ", "statistics_fields: ", "multi_part: SINGLE_PART", "unsplit_lines: "},
                     ToolDialogValues("PatchAnalyst.DissolveCommand", "dissolve_management"))
    End Sub

    <Fact>
    Public Sub IntersectOpensTheToolForTheUserToFill()
        Assert.Equal({"in_features: ", "out_feature_class: ", "join_attributes: ", "cluster_tolerance: ", "output_type: "},
                     ToolDialogValues("PatchAnalyst.IntersectCommand", "intersect_analysis"))
    End Sub

    Private Shared Function TwoClasses(ParamArray more As Object()()) As String
        ' Two 100 m squares of class A lie in regions 1 and 2, and a 200 m square of class B lies
        ' in region 1: 10,000, 10,000 and 40,000 m². Any rows passed in are appended after these
        ' three.
        Return WriteShapefile(Path.Combine(TempFolder(), "cover.shp"), {New DbfCharacterField("CLASS", 10), New DbfNumericInt32Field("REGION")},
            {({Square(0, 0, 100), "A", 1}), ({Square(300, 0, 100), "A", 2}), ({Square(600, 0, 200), "B", 1})}.Concat(more).ToArray())
    End Function

    Private Shared Function Column(ByVal dbf As String, ByVal field As String) As Double()
        ' Numeric columns are converted to Double, so they compare with Double arrays whatever
        ' numeric type the .dbf holds.
        Return ReadColumn(dbf, field).Select(Function(v) CDbl(v)).ToArray()
    End Function

    ''' <summary>Runs Spatial Statistics from its menu item on the host's layer by CLASS, with the statistics checked and the level chosen; returns the table.</summary>
    Private Shared Function RunSpatialStatistics(ByVal host As HostApplication, ByVal landscape As Boolean, ByVal statistics As Func(Of SpatialStatisticsForm, CheckBox())) As String
        ' The table goes in a new folder, so each call writes a fresh table.
        Dim table As String = Path.Combine(TempFolder(), "stats.dbf")
        Using answers As New Dialogs(Dialogs.Click("OK"),
                                     Dialogs.Fill(Of SpatialStatisticsForm)(Sub(f)
                                                                               f.lstLayers.SelectedIndex = 0
                                                                               f.cboClass.SelectedItem = "CLASS"
                                                                               f.optLandscape.Checked = landscape
                                                                               f.txtTableName.Text = table
                                                                               ' The caller picks the check boxes from the form it
                                                                               ' is given, because they exist only once the form is
                                                                               ' open.
                                                                               For Each box In statistics(f)
                                                                                   box.Checked = True
                                                                               Next
                                                                           End Sub, "OK"))
            host.CreateCommand("PatchAnalyst.SpatialStatsCommand").OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using
        CloseTableWindows()
        Return table
    End Function

    <Fact>
    Public Sub SpatialStatisticsWritesOneRowPerClass()
        ' A patch with no class counts toward the landscape only.
        Dim host As HostApplication = HostWith(TwoClasses({Square(900, 0, 100), Nothing, 1}))
        Dim table As String = RunSpatialStatistics(host, False, Function(f) {f.chkCA, f.chkTLA, f.chkNumP, f.chkMPS, f.chkTE, f.chkED, f.chkMSI})

        Assert.Equal(New Object() {"A", "B"}, ReadColumn(table, "Class").ToArray())
        ' A has two 10,000 m² squares and B one 40,000 m² square. TLA also counts the unclassed
        ' 10,000 m² square: 20,000 + 40,000 + 10,000 = 70,000.
        Assert.Equal({20000.0, 40000.0}, Column(table, "CA"))
        Assert.Equal({70000.0, 70000.0}, Column(table, "TLA"))
        Assert.Equal({2.0, 1.0}, Column(table, "NumP"))
        Assert.Equal({10000.0, 40000.0}, Column(table, "MPS"))
        ' TE sums a class's perimeters: 400 + 400 for A, and 800 for B's 200 m square. ED divides
        ' TE by the landscape area, 800 / 70,000.
        Assert.Equal({800.0, 800.0}, Column(table, "TE"))
        Assert.Equal(800 / 70000, Column(table, "ED")(0), 6)
        ' A square's shape index is its perimeter over that of a circle of its area: 2 / sqrt(pi).
        Assert.All(Column(table, "MSI"), Sub(v) Assert.Equal(2 / Math.Sqrt(Math.PI), v, 5))
        ' The table is added to the map as a standalone table named after its file.
        Assert.Equal("stats", DirectCast(DirectCast(host.Document, MxDocument).FocusMap, ESRI.ArcGIS.Carto.Map).StandaloneTable(0).Name)
    End Sub

    <Fact>
    Public Sub SpatialStatisticsAtLandscapeLevelWriteOneRowAndEdgeDensityOnItsOwn()
        Dim layer As String = WriteShapefile(Path.Combine(TempFolder(), "cover.shp"), {New DbfCharacterField("CLASS", 10)},
            {Square(0, 0, 100), "A"}, {Square(200, 0, 200), "A"}, {Polygon({500, 0, 500, 300, 600, 300, 600, 0, 500, 0}), "B"},
            {Square(700, 0, 50), "C"}, {Square(800, 0, 100), "C"}, {Square(1000, 0, 150), "C"})
        Dim table As String = RunSpatialStatistics(HostWith(layer), True, Function(f) {f.chkCA, f.chkNumP, f.chkMPS, f.chkED})

        ' Six patches of three classes, 115,000 m2 in all, with 3,200 m of perimeter.
        Assert.Equal(New Object() {"All"}, ReadColumn(table, "Class").ToArray())
        Assert.Equal({6.0}, Column(table, "NumP"))
        Assert.Equal({115000.0}, Column(table, "CA"))
        ' MPS is the total area over the patch count, 115,000 / 6 ≈ 19,167 m². ED is the total
        ' perimeter over the total area, 3,200 / 115,000 ≈ 0.0278, with no split by class.
        Assert.Equal(115000 / 6, Column(table, "MPS")(0), 2)
        Assert.Equal(3200 / 115000, Column(table, "ED")(0), 6)
    End Sub

    ''' <summary>Runs Analysis by Regions from its menu item on the layer by CLASS and REGION into the table, answering the messages on the way; returns what they said.</summary>
    Private Shared Function RunRegions(ByVal layer As String, ByVal table As String, ParamArray messages As Func(Of Form, Boolean)()) As List(Of String)
        Using answers As New Dialogs({Dialogs.Click("OK"),
                                      Dialogs.Fill(Of RegionalAnalysisForm)(Sub(f)
                                                                               f.lstLayers.SelectedIndex = 0
                                                                               f.cboClass.SelectedItem = "CLASS"
                                                                               f.cboRegion.SelectedItem = "REGION"
                                                                               f.txtTableName.Text = table
                                                                               ' The form's OK is clicked inside the action, so the
                                                                               ' run happens while the form is still open; Fill
                                                                               ' then presses Close.
                                                                               f.cmdOK.PerformClick()
                                                                           End Sub, "Close")}.Concat(messages).ToArray())
            HostWith(layer).CreateCommand("PatchAnalyst.RegionalAnalysisCommand").OnClick()
            Assert.Equal(0, answers.Unanswered)
            CloseTableWindows()
            ' Skipping two drops the opening form and the regional form, leaving only the messages
            ' raised by the run.
            Return answers.Seen.Skip(2).ToList()
        End Using
    End Function

    <Fact>
    Public Sub AnalysisByRegionsWritesOneRowPerRegionAndClass()
        Dim table As String = Path.Combine(TempFolder(), "regions.dbf")
        Assert.Empty(RunRegions(TwoClasses(), table))

        ' Rows come region by region: region 1 holds an A square and the B square, and region 2
        ' holds one A square. TLA is each region's total: 10,000 + 40,000 = 50,000 for region 1,
        ' and 10,000 for region 2.
        Assert.Equal({1.0, 1.0, 2.0}, Column(table, "REGION"))
        Assert.Equal(New Object() {"A", "B", "A"}, ReadColumn(table, "Class").ToArray())
        Assert.Equal({10000.0, 40000.0, 10000.0}, Column(table, "CA"))
        Assert.Equal({50000.0, 50000.0, 10000.0}, Column(table, "TLA"))
        Assert.Equal({1.0, 1.0, 1.0}, Column(table, "NumP"))
    End Sub

    <Fact>
    Public Sub AnalysisByRegionsStopsWithNoRegionAndAtARegionItCannotRun()
        ' A layer with no features leaves no region to run, even when the user goes on.
        Dim empty As String = WriteShapefile(Path.Combine(TempFolder(), "cover.shp"), {New DbfCharacterField("CLASS", 10), New DbfNumericInt32Field("REGION")})
        Dim table As String = Path.Combine(TempFolder(), "regions.dbf")
        ' Answering Yes to go on still leaves no table.
        Assert.StartsWith("Regions Count", RunRegions(empty, table, Dialogs.Click("Yes")).Single())
        Assert.False(File.Exists(table))

        ' A table in a folder that does not exist stops the run at the first region, and says why.
        Assert.Contains("Error encountered with REGION = 1", RunRegions(TwoClasses(), Path.Combine(TempFolder(), "gone", "regions.dbf"), Dialogs.Click("OK")).Single())
    End Sub

    <Fact>
    Public Sub BatchRunsEachLineAsItsFormWould()
        Dim folder As String = TempFolder()
        Dim patches As String = TwoClasses()
        Dim batch As String = Path.Combine(folder, "batch.txt")
        ' The first line makes cores from the cover layer with CLASS as identifier and a 10 m
        ' buffer. The second and fourth lines are identical and write the same table, and the
        ' third names a layer, nosuch, that is not on the map.
        File.WriteAllLines(batch, {"CreateCores " & folder & ", cores, cover, CLASS, 10, False, False",
                                   "RunSpatialStats ArcMap, cover, CLASS, False, False, " & Path.Combine(folder, "stats.dbf") & ", True, [CA,NumP], False, False",
                                   "RunSpatialStats ArcMap, nosuch, CLASS, False, False, " & Path.Combine(folder, "nosuch.dbf") & ", False, [CA], True, False",
                                   "RunSpatialStats ArcMap, cover, CLASS, False, False, " & Path.Combine(folder, "stats.dbf") & ", True, [CA,NumP], False, False"})

        InConfigHome(folder, Sub()
                                 ' Then a line too short to run is reported, and the batch file can be run again.
                                 Dim badBatch As String = Path.Combine(folder, "bad.txt")
                                 File.WriteAllLines(badBatch, {"CreateCores " & folder})
                                 ' The action runs the good file once and the bad file twice, then
                                 ' closes the form itself, so Fill is given no button to press.
                                 ' The four OKs that follow answer the two messages for the nosuch
                                 ' line and one message for each run of the bad file.
                                 Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Fill(Of BatchForm)(Sub(f)
                                                                                             f.txtBatchFileName.Text = batch
                                                                                             f.cmdRun.PerformClick()
                                                                                             f.txtBatchFileName.Text = badBatch
                                                                                             f.cmdRun.PerformClick()
                                                                                             f.cmdRun.PerformClick()
                                                                                             f.Close()
                                                                                         End Sub), Dialogs.Click("OK"), Dialogs.Click("OK"), Dialogs.Click("OK"), Dialogs.Click("OK"))
                                     HostWith(patches).CreateCommand("PatchAnalyst.BatchParameterCommand").OnClick()
                                     Assert.Equal(0, answers.Unanswered)
                                     ' The line naming a layer not on the map (at Landscape level) is reported and skipped.
                                     Assert.Equal({"Invalid Layer Selection", "Missing Data"}, answers.Seen.Skip(2).Take(2).Select(Function(s) s.Split(":"c)(0)))
                                     ' The bad file's only line stops after the folder. Each of
                                     ' its two runs reports the same error, which shows the form
                                     ' still works after a failed run.
                                     Assert.Equal(2, answers.Seen.Skip(4).Count(Function(s) s.Contains("Index was outside the bounds of the array")))
                                 End Using
                             End Sub)

        ' Each 100 m A square keeps an 80 × 80 = 6,400 m² core, and the 200 m B square keeps 180 ×
        ' 180 = 32,400 m².
        Assert.Equal(New Object() {"A", "A", "B"}, ReadColumn(Path.Combine(folder, "cores.dbf"), "CLASS").ToArray())
        Assert.Equal({6400.0, 6400.0, 32400.0}, Column(Path.Combine(folder, "cores.dbf"), "Area"))
        ' Both lines append: the first creates the table, as there is none yet.
        Assert.Equal({20000.0, 40000.0, 20000.0, 40000.0}, Column(Path.Combine(folder, "stats.dbf"), "CA"))
        Assert.Equal({2.0, 1.0, 2.0, 1.0}, Column(Path.Combine(folder, "stats.dbf"), "NumP"))
        ' The skipped line leaves no table behind.
        Assert.False(File.Exists(Path.Combine(folder, "nosuch.dbf")))
    End Sub

End Class
