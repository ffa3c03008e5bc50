' The jobs of the Patch Grid menu, each run as its menu item runs it (Create Patch from behind the
' Spatial Analyst licence check, through RunClumper).
Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports NetTopologySuite.IO.Esri.Dbf.Fields

''' <summary>
''' Tests drive each Patch Grid command through its menu item or its form and check what it writes
''' to disk or adds to the map. Each test first writes a small ESRI ASCII grid, and where needed a
''' shapefile, into a fresh temporary folder and opens them in a host application. The command is
''' then started, and a Dialogs object queued beforehand answers the windows it opens, in order. A
''' command's output grid is a folder holding grid.asc and vat.dbf, so the tests read its cell rows
''' and value attribute table from there, and read each written dBASE table column by column.
''' </summary>
Public Class PatchGridTests

    ''' <summary>An ESRI ASCII grid of 10 m cells with its lower left corner at 0,0; -9999 is NoData.</summary>
    Private Shared Function WriteGrid(ByVal file As String, ParamArray rows As String()) As String
        ' The column count comes from splitting the first row on spaces, so every row must hold
        ' the same number of space-separated values.
        IO.File.WriteAllText(file, "ncols " & rows(0).Split(" "c).Length & vbLf & "nrows " & rows.Length & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf &
                                   "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf & String.Join(vbLf, rows) & vbLf)
        Return file
    End Function

    ''' <summary>The cell values of a saved grid, a row a string.</summary>
    Private Shared Function GridRows(ByVal folder As String) As String()
        ' The six header lines written by WriteGrid come before the cell rows, which is why they
        ' are skipped.
        Return File.ReadAllLines(Path.Combine(folder, "grid.asc")).Skip(6).ToArray()
    End Function

    ''' <summary>Runs the command from its menu item, answering the dialogs it opens in order, and closes the table windows it left.</summary>
    Private Shared Sub RunAnswered(ByVal host As HostApplication, ByVal progId As String, ParamArray answers As Func(Of Form, Boolean)())
        ' The answers are queued before the click, so dialogs the command opens while it runs find
        ' them waiting.
        Using dialogs As New Dialogs(answers)
            host.CreateCommand(progId).OnClick()
            ' Waiting before the count is checked lets dialogs that open after OnClick returns
            ' still be answered.
            dialogs.WaitForAnswers()
            Assert.Equal(0, dialogs.Unanswered)
        End Using
        ' This runs after the Dialogs object is disposed, so table windows the command left open
        ' do not carry over into later tests.
        CloseTableWindows()
    End Sub

    <Fact>
    Public Sub ClipKeepsTheCellsInsideThePolygons()
        Dim folder As String = TempFolder()
        ' The grid is four 10 m rows whose top half holds classes 1 and 2 and whose bottom half
        ' holds class 3.
        Dim grid As String = WriteGrid(Path.Combine(folder, "land.asc"), "1 1 2 2", "1 1 2 2", "3 3 3 3", "3 3 3 3")
        Dim polygons As String = WriteShapefile(Path.Combine(folder, "clip.shp"), {New DbfNumericInt32Field("ID")}, {Square(10, 10, 20), 1})
        Dim host As HostApplication = HostWith(grid, polygons)

        ' The three answers go, in order, to the grid choice, the clip layer choice and the save
        ' dialog.
        Using answers As New Dialogs(Dialogs.Type("land"), Dialogs.Type("clip"), Dialogs.Type(Path.Combine(folder, "clipped"), "Save"))
            host.CreateCommand("PatchGrid.GridClipCommand").OnClick()
            Assert.Equal(0, answers.Unanswered)
        End Using

        ' The clipped grid is added at the top of the map's layer list, so layer 0 is the new
        ' output.
        Dim output As String = DirectCast(DirectCast(host.Document, MxDocument).FocusMap.Layer(0), IRasterLayer).FilePath
        Assert.StartsWith(Path.Combine(folder, "clipped"), output)
        ' The square covers only the inner 2 x 2 cells, giving 1 and 2 from the top half and 3 3
        ' from the bottom; every outer cell becomes NoData.
        Assert.Equal({"-9999 -9999 -9999 -9999", "-9999 1 2 -9999", "-9999 3 3 -9999", "-9999 -9999 -9999 -9999"}, GridRows(output))
        Assert.Equal(New Object() {1, 2, 3}, ReadColumn(Path.Combine(output, "vat.dbf"), "Value").ToArray())
        ' Count is the number of cells kept for each value: one 1, one 2 and two 3s.
        Assert.Equal(New Object() {1, 1, 2}, ReadColumn(Path.Combine(output, "vat.dbf"), "Count").ToArray())
    End Sub

    <Fact>
    Public Sub LicensedCommandsStopAtTheSpatialAnalystLicenceCheck()
        Dim grid As String = WriteGrid(Path.Combine(TempFolder(), "land.asc"), "1 2", "2 1")
        For Each progId As String In {"PatchGrid.CreatePatchCommand", "PatchGrid.GridIntersectCommand", "PatchGrid.GridRegionalStatsCommand"}
            ' Three OK answers are queued for each command, and the loop only checks that the
            ' licence error is among the texts seen.
            Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Click("OK"), Dialogs.Click("OK"))
                HostWith(grid).CreateCommand(progId).OnClick()
                Assert.Contains(answers.Seen, Function(text) text.Contains("Check Spatial Analyst License Error"))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' RunClumper is called directly, which skips the licence check that clicking the menu item
    ''' would run.
    ''' </summary>
    Private Shared Function Clump(ByVal eight As Boolean, ParamArray rows As String()) As String
        Dim folder As String = TempFolder()
        Dim host As HostApplication = HostWith(WriteGrid(Path.Combine(folder, "land.asc"), rows))
        Dim command As PatchGrid.CreatePatchCommand = host.CreateCommand("PatchGrid.CreatePatchCommand")
        command.RunClumper(DirectCast(host.Document, MxDocument).FocusMap.Layer(0), "Value", eight, folder)
        Dim patches As IRasterLayer = DirectCast(host.Document, MxDocument).FocusMap.Layer(0)
        ' The patch grid replaces the source grid as layer 0, and its name follows the form "land
        ' by OldValue".
        Assert.Equal("land by OldValue", patches.Name)
        Return Path.Combine(patches.FilePath, "vat.dbf")
    End Function

    <Fact>
    Public Sub CreatePatchGroupsCellsIntoPatchesWithinClasses()
        ' With four neighbours the left 2 x 2 ones form patch 1, the seven 2s (the middle column
        ' plus the bottom row) form patch 2, and the right 2 x 2 ones form patch 3.
        Dim vat As String = Clump(False, "1 1 2 1 1", "1 1 2 1 1", "2 2 2 2 2")

        Assert.Equal(New Object() {1, 2, 3}, ReadColumn(vat, "Value").ToArray())
        Assert.Equal(New Object() {1, 2, 1}, ReadColumn(vat, "OldValue").ToArray())
        ' Area is the cell count times 100 square metres: 4, 7 and 4 cells.
        Assert.Equal({400.0, 700.0, 400.0}, ReadColumn(vat, "Area").Select(Function(v) CDbl(v)))
        ' A 2 x 2 block has an 80 m border. The 2s are a 5 x 1 bar with 120 m, plus a 1 x 2 stem
        ' with 60 m, less the 10 m edge they share, counted on both sides: 160 m.
        Assert.Equal({80.0, 160.0, 80.0}, ReadColumn(vat, "Perimeter").Select(Function(v) CDbl(v)))

        ' A run that fails, here for a save folder that does not exist, says so.
        Dim host As HostApplication = HostWith(WriteGrid(Path.Combine(TempFolder(), "land.asc"), "1 2"))
        Using answers As New Dialogs(Dialogs.Click("OK"))
            DirectCast(host.CreateCommand("PatchGrid.CreatePatchCommand"), PatchGrid.CreatePatchCommand).RunClumper(DirectCast(host.Document, MxDocument).FocusMap.Layer(0), "Value", False, Path.Combine(TempFolder(), "gone"))
            ' A failed run shows exactly one message, and it is that message.
            Assert.Contains("Error encountered running clumper", answers.Seen.Single())
        End Using
    End Sub

    <Fact>
    Public Sub CreatePatchWithEightNeighboursJoinsBlocksTouchingAtACorner()
        ' Diagonal 2 x 2 blocks of the same class meet only at the grid's centre corner.
        Dim rows As String() = {"1 1 2 2", "1 1 2 2", "2 2 1 1", "2 2 1 1"}
        ' With four neighbours the corner contact does not join blocks, so each of the four blocks
        ' becomes its own patch.
        Assert.Equal(4, ReadColumn(Clump(False, rows), "Value").Count)
        Dim vat As String = Clump(True, rows)
        Assert.Equal(New Object() {1, 2}, ReadColumn(vat, "OldValue").ToArray())
        ' With eight neighbours each class joins into one patch of eight cells, 800 square metres.
        Assert.Equal({800.0, 800.0}, ReadColumn(vat, "Area").Select(Function(v) CDbl(v)))
    End Sub

    <Fact>
    Public Sub FragstatsStatisticsGoIntoOneRowPerClassAndOneForTheLandscape()
        Dim folder As String = TempFolder()
        Dim host As HostApplication = HostWith(WriteGrid(Path.Combine(folder, "land.asc"), "1 1 2 2", "1 1 2 2", "1 1 2 2", "1 1 2 2"))
        Dim table As String = Path.Combine(folder, "frag.dbf")

        RunAnswered(host, "PatchGrid.GridSpatialStatisticsCommand",
                    Dialogs.Fill(Of PatchGrid.GridSpatialStatsForm)(Sub(f)
                                                                        f.lstLayers.SelectedItem = "land"
                                                                        f.cboClass.SelectedItem = "Value"
                                                                        f.chkLandscape.Checked = True
                                                                        f.chkClass.Checked = True
                                                                        ' Select Basic followed by Select None clears every
                                                                        ' metric box, so only the boxes ticked next are
                                                                        ' computed.
                                                                        f.cmdSelectBasic.PerformClick()
                                                                        f.cmdSelectNone.PerformClick()
                                                                        For Each box In {f.chkClassArea, f.chkNumOfPatches, f.chkTotalEdge, f.chkMeanShapeIndex, f.chkShannonsDiversity, f.chkAdditionalClass}
                                                                            box.Checked = True
                                                                        Next
                                                                        f.txtOutputTableName.Text = table
                                                                        ' OK starts the run, and Cancel then closes the
                                                                        ' form; the Click("OK") answer that follows closes
                                                                        ' the message the run shows.
                                                                        f.cmdOK.PerformClick()
                                                                        f.cmdCancel.PerformClick()
                                                                    End Sub),
                    Dialogs.Click("OK"))

        ' Two 2 x 4 blocks of 10 m cells: 0.08 ha each; the edge between them is 40 m and the
        ' landscape's border 160 m, all counted; a block's shape index is 0.25 * 120 / sqrt(800).
        ' A metric a row has no value for reads 0: a dBASE number holds no null.
        Assert.Equal(New Object() {"All", "1", "2"}, ReadColumn(table, "Class").ToArray())
        ' The landscape row has no class area, and per the note above it reads 0.
        Assert.Equal(0.0, CDbl(ReadColumn(table, "CA")(0)))
        Assert.All(ReadColumn(table, "CA").Skip(1), Sub(v) Assert.Equal(0.08, CDbl(v), 4))
        Assert.Equal({2.0, 1.0, 1.0}, ReadColumn(table, "NUMP").Select(Function(v) CDbl(v)))
        Assert.Equal({200.0, 120.0, 120.0}, ReadColumn(table, "TE").Select(Function(v) CDbl(v)))
        ' Both patches score 1.06, and the landscape row, which also reads 1.06, agrees with them.
        Assert.All(ReadColumn(table, "MSI"), Sub(v) Assert.Equal(1.06, CDbl(v), 2))
        ' Two classes of equal share give -2 x 0.5 x ln 0.5, which is ln 2, about 0.69.
        Assert.Equal(Math.Log(2), CDbl(ReadColumn(table, "SDI")(0)), 2)
        Assert.Equal(0.0, CDbl(ReadColumn(table, "ZLAND")(0)))
        ' Each class covers half of the landscape, so its percentage of landscape is 50.
        Assert.All(ReadColumn(table, "ZLAND").Skip(1), Sub(v) Assert.Equal(50.0, CDbl(v), 4))
    End Sub

    <Fact>
    Public Sub FragstatsRunUsesTheAnalysisParametersSet()
        Dim folder As String = TempFolder()
        Dim host As HostApplication = HostWith(WriteGrid(Path.Combine(folder, "land.asc"), "1 1 1 1 1 1", "1 1 1 1 1 1", "1 1 1 1 1 1", "1 1 1 1 1 1", "1 1 1 1 1 1", "1 1 1 1 1 1"))
        Dim table As String = Path.Combine(folder, "frag.dbf")

        RunAnswered(host, "PatchGrid.GridSpatialStatisticsCommand",
                    Dialogs.Fill(Of PatchGrid.GridSpatialStatsForm)(Sub(f)
                                                                        f.lstLayers.SelectedItem = "land"
                                                                        f.cboClass.SelectedItem = "Value"
                                                                        f.chkLandscape.Checked = True
                                                                        f.cmdParams.PerformClick()
                                                                        ' The first click opens the parameters form, filled
                                                                        ' and closed with OK. The second opens it again,
                                                                        ' fills in 30 and cancels, so the buffer box must
                                                                        ' still show the 20 that was accepted.
                                                                        f.cmdParams.PerformClick()
                                                                        Assert.Equal("20", f.txtBufferDistance.Text)
                                                                        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(p) TypeOf p Is PatchGrid.AnalysisParametersForm)
                                                                        f.txtOutputTableName.Text = table
                                                                        f.cmdOK.PerformClick()
                                                                        f.cmdCancel.PerformClick()
                                                                    End Sub),
                    Dialogs.Fill(Of PatchGrid.AnalysisParametersForm)(Sub(p)
                                                                          p.txtBoundaryInfl.Text = "0"
                                                                          p.txtBufferDistance.Text = "20"
                                                                      End Sub, "OK"),
                    Dialogs.Fill(Of PatchGrid.AnalysisParametersForm)(Sub(p) p.txtBufferDistance.Text = "30", "Cancel"),
                    Dialogs.Click("OK"))

        ' One 6 x 6 patch of 10 m cells: with boundary influence 0 its border is no edge, and an
        ' edge depth of 20 m leaves the inner 2 x 2 cells as core.
        Assert.Equal(0.0, CDbl(ReadColumn(table, "TE")(0)))
        ' The core of four cells of 100 square metres each is 400 square metres, 0.04 ha.
        Assert.Equal(0.04, CDbl(ReadColumn(table, "TCA")(0)), 4)
    End Sub

    <Fact>
    Public Sub RegionalStatisticsRunFragstatsForEachRegionAndJoinTheResultsToTheRegions()
        Dim folder As String = TempFolder()
        Dim grid As String = WriteGrid(Path.Combine(folder, "land.asc"), "1 1 2 2", "1 1 2 2", "3 3 3 3", "3 3 3 3")
        ' The two polygons split the grid down x = 20 into a west region 1 and an east region 2.
        Dim regions As String = WriteShapefile(Path.Combine(folder, "regions.shp"), {New DbfNumericInt32Field("REGION")},
                                               {Polygon({0, 0, 0, 40, 20, 40, 20, 0, 0, 0}), 1}, {Polygon({20, 0, 20, 40, 40, 40, 40, 0, 20, 0}), 2})
        Dim host As HostApplication = HostWith(grid, regions)
        Dim table As String = Path.Combine(folder, "regional.dbf")

        ' The form as GridRegionalStatsCommand opens it behind the licence check.
        Using answers As New Dialogs(), form As New PatchGrid.RegionalStatisticsForm With {.ArcMapHook = host}
            form.Show()
            form.cboClassLayer.Text = "land"
            form.cboClass.Text = "Value"
            form.cboRegionLayer.Text = "regions"
            form.cboRegion.Text = "REGION"
            form.chkLandscape.Checked = True
            form.chkClass.Checked = True
            form.chkCaptureResponseLayer.Checked = True
            form.cboResponseLayer.Text = "land"
            form.txtTableName.Text = table
            form.cmdOk.PerformClick()
            ' No dialog at all means the run finished without errors or prompts.
            Assert.Empty(answers.Seen)
        End Using
        ' Windows for the tables the run opened are closed here, after the Dialogs object is
        ' disposed.
        CloseTableWindows()

        ' Each region holds two 2 x 2 blocks of classes: half of its 0.08 ha each, 80 m of edge each.
        Assert.Equal(New Object() {1, 1, 1, 2, 2, 2}, ReadColumn(table, "REGION").ToArray())
        ' Each region gets an "All" landscape row followed by one row for each class found in it,
        ' sorted by region.
        Assert.Equal(New Object() {"All", "1", "3", "All", "2", "3"}, ReadColumn(table, "Class").ToArray())
        Assert.Equal({0.0, 0.04, 0.04, 0.0, 0.04, 0.04}, ReadColumn(table, "CA").Select(Function(v) Math.Round(CDbl(v), 4)))
        Assert.Equal({0.0, 45.0, 45.0, 0.0, 45.0, 45.0}, ReadColumn(table, "ClassHist").Select(Function(v) CDbl(v)))
        Assert.Equal(New Object() {0, 2}, ReadColumn(Path.Combine(folder, "SStatsByRgns--HistogramTable.dbf"), "Class-3").ToArray())
        ' Class 1 lies only in region 1, where its 2 x 2 block has an 80 m border; region 2 has
        ' none of it.
        Assert.Equal(New Object() {80.0, 0.0}, ReadColumn(Path.Combine(folder, "SStatsByRgns--TotalEdgeCrosstab.dbf"), "Class-1").ToArray())
        ' Class areas under a hectare keep their fractions.
        Assert.Equal(New Object() {0.04, 0.0}, ReadColumn(Path.Combine(folder, "SStatsByRgns--ClassAreaCrosstab.dbf"), "Class-1").ToArray())
        Dim join As String = Path.Combine(folder, "Join.dbf")
        Assert.Equal(New Object() {1, 2}, ReadColumn(join, "REGION").ToArray())
        ' MEAN is the response grid's mean over each region: region 1 holds four 1s and four 3s,
        ' giving 2, and region 2 holds four 2s and four 3s, giving 2.5.
        Assert.Equal({2.0, 2.5}, ReadColumn(join, "MEAN").Select(Function(v) CDbl(v)))
        ' The joined regions layer is placed at the top of the map.
        Assert.Equal("Regions analysis of land (Value) by regions", DirectCast(host.Document, MxDocument).FocusMap.Layer(0).Name)
    End Sub

End Class
