' Adds an ArcMap command that opens the ArcToolbox Intersect tool instead of doing any overlay
' itself. OnCreate keeps the application handle. OnClick uses that handle to find the ArcToolbox
' extension and invoke the tool by name. Enabled allows the command only when the focus map holds
' at least two layers.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto

Imports ESRI.ArcGIS.ArcMapUI

Imports ESRI.ArcGIS.GeoprocessingUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem

''' <summary>
''' Exposed to COM under the GUIDs below so ArcMap can create the command by ProgId.
''' </summary>
<ComClass(IntersectCommand.ClassId, IntersectCommand.InterfaceId, IntersectCommand.EventsId), _
 ProgId("PatchAnalyst.IntersectCommand")> _
Public NotInheritable Class IntersectCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "2f5bf3c7-4ed2-4936-b206-c14dcf10c37b"
    Public Const InterfaceId As String = "03a06468-8ff4-4cee-a5d6-7b7b957530bb"
    Public Const EventsId As String = "241ffc34-c214-4df6-93b6-68e81d398394"
#End Region

    ' A reference to the application object
    Private m_application As IApplication

#Region "COMRegistration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As System.Type)
        ' The doubled braces are literal braces, so the key reads HKEY_CLASSES_ROOT\CLSID\{guid}
        ' for this type.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As System.Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.m_category = ""  'localizable text 
        MyBase.m_caption = "Intersect Polygons" 'localizable text
        MyBase.m_message = "" ' localizable text
        MyBase.m_toolTip = "" 'localizable text 
        MyBase.m_name = "patchAnalyst_intersectPolygons"   'unique id, non-localizable 
    End Sub

    ''' <summary>
    ''' Without a hook, m_application stays Nothing, and OnClick and Enabled would fail when they
    ''' read it.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' The UID is given a ProgID string rather than a CLSID. If the extension is not found, the
        ' extension.ArcToolbox call below fails.
        Dim extUID As UID = New UIDClass
        Dim theTool As IGPTool
        extUID.Value = "esriGeoprocessingUI.ArcToolboxExtension"
        Dim extension As IArcToolboxExtension = m_application.FindExtensionByCLSID(extUID)
        Dim toolbox As IArcToolbox = extension.ArcToolbox
        ' The tool is looked up by its toolbox name, not by its display name.
        theTool = toolbox.GetToolbyNameString("intersect_analysis")
        ' No parameter values are passed, so the tool opens without pre-filled inputs.
        extension.ArcToolbox.InvokeTool(0, theTool, Nothing, False)

    End Sub

    ''' <summary>
    ''' Counts every layer in the focus map, not only selected or polygon layers, so any two layers
    ''' enable the command.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim focusMap As IMap = TryCast(m_application.Document, IMxDocument).FocusMap
            Return (focusMap.LayerCount > 1)
        End Get
    End Property
End Class
