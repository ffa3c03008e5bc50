' Help, sample data and the About box, which both menus offer.
Imports System.IO

''' <summary>
''' Each test repeats its check for the command of each of the two menus, so the pair of types or
''' ProgIDs it loops over is where a plug-in would be added.
''' </summary>
Public Class BothPartsTests

    <Fact>
    Public Sub HelpFileStandsBesideBothPlugIns()
        ' The help file is looked for in the folder of the assembly that holds each command type,
        ' and the command's name is passed as the message, so a failure tells which plug-in lacks
        ' it.
        For Each command As Type In {GetType(PatchAnalyst.PatchHelpCommand), GetType(PatchGrid.HelpCommand)}
            Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(command.Assembly.Location), "pa_help.chm")), command.Name)
        Next
    End Sub

    <Fact>
    Public Sub HelpSaysSoWhenItCannotStartAndTriesAgainOnTheNextClick()
        ' With no program on the path to open the help file with, each click reports it.
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        ' PATH is pointed at a fresh empty folder, so no program can be found to open the help
        ' file; the Finally block puts the old value back even when an assertion fails.
        Environment.SetEnvironmentVariable("PATH", TempFolder())
        Try
            For Each progId As String In {"PatchAnalyst.PatchHelpCommand", "PatchGrid.HelpCommand"}
                Dim command = HostWith().CreateCommand(progId)
                ' One OK per click: if the second click reused the first failure silently, one
                ' answer would stay unused and the count below would be 1.
                Using answers As New Dialogs(Dialogs.Click("OK"), Dialogs.Click("OK"))
                    command.OnClick()
                    command.OnClick()
                    Assert.Equal(2, answers.Seen.Where(Function(s) s.Contains("The help file could not be opened.")).Count())
                End Using
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    <Fact>
    Public Sub OpenSampleDataSaysSoWhenTheDataIsMissing()
        ' The config home is a new empty folder, so no sample data can be found there;
        ' InConfigHome restores the old setting afterwards.
        InConfigHome(TempFolder(), Sub()
                                       For Each progId As String In {"PatchAnalyst.OpenSampleDataCommand", "PatchGrid.OpenSampleDataCommand"}
                                           Using answers As New Dialogs(Dialogs.Click("OK"))
                                               HostWith().CreateCommand(progId).OnClick()
                                               ' Single also proves that exactly one dialog was
                                               ' answered for each command.
                                               Assert.Contains("The Sample Data does not appear to be installed on this computer", answers.Seen.Single())
                                           End Using
                                       Next
                                   End Sub)
    End Sub

    <Fact>
    Public Sub AboutBoxesNameTheirOwnPlugIn()
        ' Pairs of ProgID and the product name that both the About box's title and its label are
        ' expected to show.
        For Each plugIn As String() In {({"PatchAnalyst.AboutCommand", "Patch Analyst"}), ({"PatchGrid.AboutCommand", "Patch Grid"})}
            Dim shown As String = Nothing
            ' Fill(Of Form) accepts whatever form opens first and records its title and the
            ' lblProduct label, found at any depth, before clicking OK; if no form opens, shown
            ' stays Nothing and the assertion fails.
            Using answers As New Dialogs(Dialogs.Fill(Of Form)(Sub(f) shown = f.Text & ": " & f.Controls.Find("lblProduct", True).Single().Text, "OK"))
                HostWith().CreateCommand(plugIn(0)).OnClick()
            End Using
            Assert.Equal("About " & plugIn(1) & ": " & plugIn(1) & vbNewLine & "Version 1.0.0.0", shown)
        Next
    End Sub

End Class
