' The jobs of the Patch Analyst menu, each run as its menu item runs it.
Imports System.IO
Imports NetTopologySuite.IO.Esri.Dbf.Fields

Public Class PatchAnalystTests

    <Fact>
    Public Sub AreaAndPerimeterAreAddedAndFilled()
        Dim file As String = WriteShapefile(Path.Combine(TempFolder(), "patches.shp"), {New DbfNumericInt32Field("ID")},
            {Square(0, 0, 100), 1},
            {Polygon({200, 0, 200, 100, 300, 100, 300, 0, 200, 0}, {225, 25, 275, 25, 275, 75, 225, 75, 225, 25}), 2})
        Dim host As HostApplication = HostWith(file)
        Dim command = host.CreateCommand("PatchAnalyst.PerimeterAreaCommand")
        Assert.True(command.Enabled)

        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Click("Yes"))
            command.OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        Dim dbf As String = Path.ChangeExtension(file, ".dbf")
        Assert.Equal({10000.0, 7500.0}, ReadColumn(dbf, "Area").Select(Function(v) CDbl(v)))
        Assert.Equal({400.0, 600.0}, ReadColumn(dbf, "Perimeter").Select(Function(v) CDbl(v)))
    End Sub

    <Fact>
    Public Sub SpeciesCompositionStringsBecomeOneFieldPerSpecies()
        Dim file As String = WriteShapefile(Path.Combine(TempFolder(), "stands.shp"), {New DbfCharacterField("FRI", 30)},
            {Square(0, 0, 10), "SB 8BW 1PO 1"}, {Square(20, 0, 10), "BW 0"}, {Square(40, 0, 10), "PO 5SB 5"})
        Dim command = HostWith(file).CreateCommand("PatchAnalyst.FRIConversionCommand")

        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Click("Yes"), Dialogs.Type("FRI"))
            command.OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        Dim dbf As String = Path.ChangeExtension(file, ".dbf")
        Assert.Equal(New Object() {8, Nothing, 5}, ReadColumn(dbf, "SB").ToArray())
        Assert.Equal(New Object() {1, 10, Nothing}, ReadColumn(dbf, "BW").ToArray())
        Assert.Equal(New Object() {1, Nothing, 5}, ReadColumn(dbf, "PO").ToArray())
    End Sub

    <Fact>
    Public Sub NeighbourhoodMeanAveragesTheFeaturesWithinTheDistance()
        Dim file As String = WriteShapefile(Path.Combine(TempFolder(), "stands.shp"), {New DbfNumericInt32Field("VAL"), New DbfCharacterField("NAME", 10)},
            {Square(0, 0, 10), 10, "a"}, {Square(20, 0, 10), 20, "b"}, {Square(100, 0, 10), 50, "c"})
        Dim command = HostWith(file).CreateCommand("PatchAnalyst.NeighbourhoodMeanCommand")

        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Type("VAL"), Dialogs.Type("30"), Dialogs.Type("<New Field>"),
                                     Dialogs.Fill(Of AddFieldForm)(Sub(f)
                                                                      f.txtFieldName.Text = "NMEAN"
                                                                      f.cboFieldType.Text = "Double"
                                                                  End Sub, "OK"))
            command.OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        Assert.Equal({15.0, 15.0, 50.0}, ReadColumn(Path.ChangeExtension(file, ".dbf"), "NMEAN").Select(Function(v) CDbl(v)))
        Application.OpenForms.Cast(Of Form).Where(Function(f) TypeOf f Is ESRI.ArcGIS.ArcMapUI.TableWindow).ToList().ForEach(Sub(f) f.Close())
    End Sub

    <Fact>
    Public Sub NeighbourhoodMeanRefusesATextField()
        Dim file As String = WriteShapefile(Path.Combine(TempFolder(), "stands.shp"), {New DbfCharacterField("NAME", 10)}, {Square(0, 0, 10), "a"})
        Dim command = HostWith(file).CreateCommand("PatchAnalyst.NeighbourhoodMeanCommand")

        Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Type("NAME"), Dialogs.Click("OK"))
            command.OnClick()
            Assert.Contains("Field Type Error: Derivation field must be of numeric type.", answers.Seen.Last())
        End Using
    End Sub

    Private Shared Function QuerySetFile() As String
        Dim file As String = Path.Combine(TempFolder(), "habitat.txt")
        IO.File.WriteAllLines(file, {"'Moose", "$5|[CLASS] = 'forest'", ";1|[CLASS] = 'water'", "", "'Beaver", "$9|[CLASS] = 'water'", ""})
        Return file
    End Function

    Private Shared Function ClassesShapefile() As String
        Return WriteShapefile(Path.Combine(TempFolder(), "cover.shp"), {New DbfCharacterField("CLASS", 10), New DbfNumericInt32Field("SCORE")},
            {Square(0, 0, 10), "forest", 0}, {Square(20, 0, 10), "water", 0}, {Square(40, 0, 10), "rock", 0})
    End Function

    <Fact>
    Public Sub AttributeModellingWritesEachQueryValueIntoTheTargetField()
        Dim file As String = ClassesShapefile()
        Dim command = HostWith(file).CreateCommand("PatchAnalyst.AttributeModellingCommand")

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

        Assert.Equal(New Object() {5, 1, 0}, ReadColumn(Path.ChangeExtension(file, ".dbf"), "SCORE").ToArray())
    End Sub

    <Fact>
    Public Sub AttributeModellingKeepsToTheSelectionAndAddsATextField()
        Dim file As String = ClassesShapefile()
        Dim host As HostApplication = HostWith(file)
        Dim layer As ESRI.ArcGIS.Carto.IFeatureSelection = DirectCast(host.Document, MxDocument).SelectedLayer
        layer.SelectFeatures(New ESRI.ArcGIS.Geodatabase.QueryFilter With {.WhereClause = "CLASS <> 'water'"}, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, False)

        Using answers As New Dialogs(Dialogs.Click("OK"),
                                     Dialogs.Fill(Of AttributeModellingForm)(Sub(f)
                                                                                f.txtAttributeValue.Text = "high"
                                                                                f.txtQuery.Text = "[CLASS] <> 'rock'"
                                                                                f.cmdAdd.PerformClick()
                                                                                f.cmdRun.PerformClick()
                                                                                f.cmdCancel.PerformClick()
                                                                            End Sub),
                                     Dialogs.Fill(Of AddFieldForm)(Sub(f)
                                                                      f.txtFieldName.Text = "HAB"
                                                                      f.cboFieldType.Text = "Text"
                                                                  End Sub, "OK"))
            host.CreateCommand("PatchAnalyst.AttributeModellingCommand").OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        Assert.Equal(New Object() {"high", Nothing, Nothing}, ReadColumn(Path.ChangeExtension(file, ".dbf"), "HAB").ToArray())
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

        Assert.Equal(original, IO.File.ReadAllText(queries))
        Assert.Equal({"'Moose", "$5|[CLASS] = 'forest'", ";1|[CLASS] = 'water'", ""}, IO.File.ReadAllLines(exported))
    End Sub

End Class
