' Defines a top-level ArcMap menu named "Patch Grid" that lists the PatchGrid commands, in
' separator-divided groups, in the order they are added. COM registration hooks place the class in
' ArcMap's command-bar component category so ArcMap can find and show the menu.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
''' <summary>
''' The ComClass attribute takes its class, interface and events GUIDs from the constants below, so
''' the attribute and the constants stay in step.
''' </summary>
<ComClass(GridMenu.ClassId, GridMenu.InterfaceId, GridMenu.EventsId), ProgId("PatchGrid.GridMenu")> _
Public NotInheritable Class GridMenu
    Inherits BaseMenu
    Implements IRootLevelMenu

#Region "COM GUIDs"
    ' Be sure to change Guid within Interface and within class for each menu.
    'Get guids from command menus use tools>create guid in visual studio
    Public Const ClassId As String = "db14fbc0-5cab-4d47-b7ef-959fd55b747a"
    Public Const InterfaceId As String = "0fb554e8-ed31-4b78-93c0-89ef4b879b28"
    Public Const EventsId As String = "77dd1a21-fcb8-43ef-89ea-401ef1c2a5ae"
#End Region

    ''' <summary>
    ''' Each item is named by its ProgID string, and the order of the AddItem calls is the order
    ''' shown in the menu.
    ''' </summary>
    Public Sub New()
        AddItem("PatchGrid.CreatePatchCommand")
        ' BeginGroup makes the next added item start a new group, drawn after a separator.
        BeginGroup()
        AddItem("PatchGrid.GridIntersectCommand")
        AddItem("PatchGrid.GridClipCommand")
        BeginGroup()
        AddItem("PatchGrid.GridSpatialStatisticsCommand")
        AddItem("PatchGrid.GridRegionalStatsCommand")
        BeginGroup()
        AddItem("PatchGrid.OpenSampleDataCommand")
        BeginGroup()
        AddItem("PatchGrid.HelpCommand")
        AddItem("PatchGrid.AboutCommand")
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Patch Grid"
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "GridMenu"
        End Get
    End Property

#Region "Category Registration"
    ''' <summary>
    ''' The COM registration step calls this to add the category entry, and UnregisterFunction
    ''' reverses it.
    ''' </summary>
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)

        ArcGISCategoryRegistration(registerType)

    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)

        ArcGISCategoryUnregistration(registerType)

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)

        ' The doubled braces print literal braces, giving a key like
        ' HKEY_CLASSES_ROOT\CLSID\{guid} for MxCommandBars.Register.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Register(regKey)

    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)

        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)

    End Sub
#End Region
End Class
