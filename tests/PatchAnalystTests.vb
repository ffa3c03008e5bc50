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

End Class
