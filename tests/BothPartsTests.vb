' Help and sample data, which both menus offer.
Imports System.IO

Public Class BothPartsTests

    <Fact>
    Public Sub HelpFileStandsBesideBothPlugIns()
        For Each command As Type In {GetType(PatchAnalyst.PatchHelpCommand), GetType(PatchGrid.HelpCommand)}
            Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(command.Assembly.Location), "pa_help.chm")), command.Name)
        Next
    End Sub

    <Fact>
    Public Sub OpenSampleDataSaysSoWhenTheDataIsMissing()
        InConfigHome(TempFolder(), Sub()
                                       For Each progId As String In {"PatchAnalyst.OpenSampleDataCommand", "PatchGrid.OpenSampleDataCommand"}
                                           Using answers As New Dialogs(Dialogs.Click("OK"))
                                               HostWith().CreateCommand(progId).OnClick()
                                               Assert.Contains("The Sample Data does not appear to be installed on this computer", answers.Seen.Single())
                                           End Using
                                       Next
                                   End Sub)
    End Sub

End Class
