' Stand-in for ArcMap's application and document objects: what a plug-in's OnCreate hook and
' IApplication.Document hand it. The main window (MainForm) shows the same objects.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ArcObjectsStandIn

Public Class HostApplication
    Implements IApplication, IMxApplication
    Public Shared ReadOnly PlugIns As String() = {"PatchAnalyst", "PatchGrid"}
    Private ReadOnly m_document As New MxDocument
    Public Property Window As Form

    Public ReadOnly Property Document() As Object Implements IApplication.Document
        Get
            Return m_document
        End Get
    End Property
    Public ReadOnly Property hWnd() As Integer Implements IApplication.hWnd
        Get
            Return If(Window Is Nothing, 0, Window.Handle.ToInt32())
        End Get
    End Property
    Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements IApplication.FindExtensionByCLSID
        If CStr(extensionCLSID.Value) = "esriGeoprocessingUI.ArcToolboxExtension" Then Return New ArcToolboxExtension
        Return Nothing
    End Function

    ''' <summary>Adds a shapefile or an ESRI ASCII grid to the focus map as a layer named after the file.</summary>
    Public Function AddData(ByVal file As String) As ILayer
        Dim layer As ILayer
        Select Case Path.GetExtension(file).ToLowerInvariant()
            Case ".shp"
                layer = New FeatureLayer With {.FeatureClass = StandInTable.Open(file), .Name = Path.GetFileNameWithoutExtension(file)}
            Case ".asc"
                Dim raster As New RasterLayer
                raster.CreateFromDataset(StandInRaster.Open(file))
                layer = raster
            Case Else
                Throw New ArgumentException("Only shapefiles (.shp) and ESRI ASCII grids (.asc) can be added: " & file)
        End Select
        m_document.FocusMap.AddLayer(layer)
        Return layer
    End Function

    ''' <summary>Every root-level menu class of the plug-in assemblies (found beside this program).</summary>
    Public Function LoadMenus() As List(Of BaseMenu)
        Dim menus As New List(Of BaseMenu)
        For Each assembly As Assembly In PlugInAssemblies()
            For Each menuType As Type In assembly.GetExportedTypes()
                If GetType(IRootLevelMenu).IsAssignableFrom(menuType) AndAlso GetType(BaseMenu).IsAssignableFrom(menuType) Then menus.Add(Activator.CreateInstance(menuType))
            Next
        Next
        Return menus
    End Function

    ''' <summary>Creates a command by its ProgId, as the host does for a menu item, and hands it this application; Nothing if no class has that ProgId.</summary>
    Public Function CreateCommand(ByVal progId As String) As BaseCommand
        For Each assembly As Assembly In PlugInAssemblies()
            For Each commandType As Type In assembly.GetExportedTypes()
                Dim attribute As ProgIdAttribute = commandType.GetCustomAttribute(Of ProgIdAttribute)()
                If attribute IsNot Nothing AndAlso attribute.Value = progId Then
                    Dim command As BaseCommand = Activator.CreateInstance(commandType)
                    command.OnCreate(Me)
                    Return command
                End If
            Next
        Next
        Return Nothing
    End Function

    Private Shared Function PlugInAssemblies() As IEnumerable(Of Assembly)
        Return PlugIns.Select(Function(name) Assembly.Load(name))
    End Function
End Class

''' <summary>The map document: its focus map and the entry selected in the table of contents.</summary>
Public Class MxDocument
    Implements IMxDocument, IBasicDocument, IContentsView
    Private ReadOnly m_map As New Map
    Private m_selectedItem As Object
    Public Event ContentsChanged()

    Public ReadOnly Property FocusMap() As IMap Implements IMxDocument.FocusMap
        Get
            Return m_map
        End Get
    End Property
    Public ReadOnly Property ActiveView() As IActiveView Implements IMxDocument.ActiveView
        Get
            Return m_map
        End Get
    End Property
    Public ReadOnly Property CurrentContentsView() As IContentsView Implements IMxDocument.CurrentContentsView
        Get
            Return Me
        End Get
    End Property
    Public Sub UpdateContents() Implements IMxDocument.UpdateContents
        RaiseEvent ContentsChanged()
    End Sub
    Public Property SelectedItem() As Object Implements IContentsView.SelectedItem, IBasicDocument.SelectedItem
        Get
            Return m_selectedItem
        End Get
        Set(ByVal value As Object)
            m_selectedItem = value
            RaiseEvent ContentsChanged()
        End Set
    End Property
    Public ReadOnly Property SelectedLayer() As ILayer Implements IBasicDocument.SelectedLayer
        Get
            Return TryCast(m_selectedItem, ILayer)
        End Get
    End Property
End Class
