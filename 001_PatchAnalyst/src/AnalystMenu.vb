' Defines a top-level ArcMap menu that gathers the Patch Analyst commands. The constructor adds
' each command by ProgId string, and BeginGroup calls place separators between groups. The
' registration functions list the menu under ArcMap's command bar category instead of its command
' category, so it shows up as a menu rather than a button. Caption is the text shown on the menu
' bar, and Name identifies the menu.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs

Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<ComClass(AnalystMenu.ClassId, AnalystMenu.InterfaceId, AnalystMenu.EventsId), _
ProgId("PatchAnalyst.AnalystMenu")>
Public NotInheritable Class AnalystMenu
    Inherits BaseMenu
    Implements IRootLevelMenu

#Region "COM GUIDs"
    Public Const ClassId As String = "d44561aa-8061-4136-b422-302e620cfec6"
    Public Const InterfaceId As String = "95933cda-6260-41db-abe9-5ba6b7c792b6"
    Public Const EventsId As String = "7a4691b9-029a-4fe1-aed6-12b58809f701"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' MxCommandBars is used here where the command classes use MxCommands, because this class
        ' is a menu and not a command.
        MxCommandBars.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)
    End Sub

#End Region
#End Region

    Public Sub New()
        MyBase.New()

        ' Each string must equal a ProgId attribute on a registered command class, for example
        ' "PatchAnalyst.AboutCommand"; an item whose name does not match will not appear as a
        ' working command.
        MyBase.AddItem("PatchAnalyst.DissolveCommand")
        MyBase.AddItem("PatchAnalyst.IntersectCommand")
        MyBase.AddItem("PatchAnalyst.CreateCoresCommand")
        MyBase.AddItem("PatchAnalyst.CreateHexCommand")

        ' BeginGroup makes the next added item start a new group, so a separator is drawn above
        ' it.
        MyBase.BeginGroup()
        MyBase.AddItem("PatchAnalyst.PerimeterAreaCommand")
        MyBase.AddItem("PatchAnalyst.FRIConversionCommand")

        MyBase.BeginGroup()
        MyBase.AddItem("PatchAnalyst.AttributeModellingCommand")
        MyBase.AddItem("PatchAnalyst.BatchParameterCommand")
        ' The group started here takes effect at the next AddItem, so the neighbourhood, spatial
        ' statistics and regional analysis items form one section.
        MyBase.BeginGroup()


        MyBase.AddItem("PatchAnalyst.NeighbourhoodMeanCommand")
        MyBase.AddItem("PatchAnalyst.SpatialStatsCommand")
        MyBase.AddItem("PatchAnalyst.RegionalAnalysisCommand")

        MyBase.BeginGroup()
        MyBase.AddItem("PatchAnalyst.OpenSampleDataCommand")
        ' The help and about items share the last group at the bottom of the menu.
        MyBase.BeginGroup()
        MyBase.AddItem("PatchAnalyst.PatchHelpCommand")
        MyBase.AddItem("PatchAnalyst.AboutCommand")


    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Patch Analyst"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "AnalystMenu"
        End Get
    End Property


End Class
