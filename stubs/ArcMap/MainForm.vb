' ArcMap.exe's main window: a File menu, one menu per root-level menu of the plug-ins, and a table
' of contents listing the focus map's layers and standalone tables.
Imports System.IO
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Carto

Public Class MainForm
    Inherits Form
    Public ReadOnly Host As New HostApplication
    Private ReadOnly m_document As MxDocument = Host.Document
    Private ReadOnly m_contents As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Private m_filling As Boolean

    Public Sub New(ByVal files As String())
        Text = "ArcMap"
        Size = New Drawing.Size(640, 480)
        Host.Window = Me
        Dim menus As New MenuStrip
        Dim fileMenu As New ToolStripMenuItem("&File")
        fileMenu.DropDownItems.Add("&Add Data...", Nothing, AddressOf AddDataClicked)
        fileMenu.DropDownItems.Add("E&xit", Nothing, Sub() Close())
        menus.Items.Add(fileMenu)
        ' Each plug-in root-level menu goes straight onto the menu bar here, while ArcMap only
        ' lists such a menu in the Customize dialog's Menus category until it is placed on a
        ' toolbar.
        For Each menu As BaseMenu In Host.LoadMenus()
            menus.Items.Add(BuildMenu(menu))
        Next
        Controls.Add(m_contents)
        Controls.Add(menus)
        MainMenuStrip = menus
        AddHandler m_document.ContentsChanged, AddressOf FillContents
        AddHandler DirectCast(m_document.FocusMap, Map).ItemAdded, Sub(item) FillContents()
        AddHandler m_contents.SelectedIndexChanged, AddressOf ContentsSelected
        For Each file As String In files
            Host.AddData(Path.GetFullPath(file))
        Next
    End Sub

    Private Function BuildMenu(ByVal menu As BaseMenu) As ToolStripMenuItem
        Dim root As New ToolStripMenuItem(menu.Caption) With {.Name = menu.Name}
        Dim group As Boolean = False
        For Each progId As String In menu.Items
            If progId Is Nothing Then
                group = root.DropDownItems.Count > 0
                Continue For
            End If
            Dim command As BaseCommand = Host.CreateCommand(progId)
            If command Is Nothing Then Continue For
            If group Then root.DropDownItems.Add(New ToolStripSeparator)
            group = False
            Dim item As New ToolStripMenuItem(command.Caption) With {.Tag = command}
            AddHandler item.Click, Sub() command.OnClick()
            root.DropDownItems.Add(item)
        Next
        AddHandler root.DropDownOpening, Sub()
                                             For Each item As ToolStripItem In root.DropDownItems
                                                 If TypeOf item.Tag Is BaseCommand Then item.Enabled = DirectCast(item.Tag, BaseCommand).Enabled
                                             Next
                                         End Sub
        Return root
    End Function

    Private Sub AddDataClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Only shapefiles and ESRI ASCII grids are offered, while ArcMap's Add Data dialog accepts
        ' many more data formats.
        Using dialog As New OpenFileDialog With {.Filter = "Shapefiles and ASCII grids (*.shp;*.asc)|*.shp;*.asc", .Multiselect = True}
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            For Each file As String In dialog.FileNames
                Host.AddData(file)
            Next
        End Using
    End Sub

    ''' <summary>Lists the layers and standalone tables, keeping the document's selected entry selected.</summary>
    Private Sub FillContents()
        m_filling = True
        m_contents.Items.Clear()
        Dim map As Map = m_document.FocusMap
        For i As Integer = 0 To map.LayerCount - 1
            m_contents.Items.Add(New ContentsEntry(map.Layer(i), map.Layer(i).Name))
        Next
        For i As Integer = 0 To map.StandaloneTableCount - 1
            m_contents.Items.Add(New ContentsEntry(map.StandaloneTable(i), map.StandaloneTable(i).Name))
        Next
        For i As Integer = 0 To m_contents.Items.Count - 1
            If DirectCast(m_contents.Items(i), ContentsEntry).Item Is m_document.SelectedItem Then m_contents.SelectedIndex = i
        Next
        m_filling = False
    End Sub

    Private Sub ContentsSelected(ByVal sender As Object, ByVal e As EventArgs)
        If m_filling OrElse m_contents.SelectedItem Is Nothing Then Return
        m_document.SelectedItem = DirectCast(m_contents.SelectedItem, ContentsEntry).Item
    End Sub

    Private Class ContentsEntry
        Public ReadOnly Item As Object
        Private ReadOnly m_name As String
        Sub New(ByVal item As Object, ByVal name As String)
            Me.Item = item
            m_name = name
        End Sub
        Public Overrides Function ToString() As String
            Return m_name
        End Function
    End Class
End Class

Public Module Program
    <STAThread()>
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        AddHandler Application.ThreadException, Sub(sender, e) MessageBox.Show(e.Exception.Message, "ArcMap", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Application.Run(New MainForm(args))
    End Sub
End Module
