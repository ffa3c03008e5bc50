Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.GeoprocessingUI
Imports System.Runtime.InteropServices

''' <summary>
''' 
''' This class makes use of the dissolve tool in ArcToolbox to dissolve layer polygons.  Only the ESRI Geoprocessing
''' object model is used here.
''' 
''' </summary>
<ComClass(DissolveCommand.ClassId, DissolveCommand.InterfaceId, DissolveCommand.EventsId)> _
<ProgId("PatchAnalyst.DissolveCommand")> _
Public NotInheritable Class DissolveCommand
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' These constants must equal the Guid attribute on the class so the registration entries
    ''' match.
    ''' </summary>
    Public Const ClassId As String = "68572575-e7f4-44c9-b0b2-1880864b1721"
    Public Const InterfaceId As String = "e8235730-158f-4bd0-ae2e-8f44149f0f2d"
    Public Const EventsId As String = "9d82a4bb-361f-4620-a544-edd4d6a15a25"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    Public Sub New()
        MyBase.New()

        m_category = ""  'localizable text
        m_caption = "Dissolve Polygons"  'localizable text 
        m_message = ""  'localizable text 
        m_toolTip = ""  'localizable text 

        m_name = "PatchAnalyst_dissolvePoly" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    End Sub
    Private m_application As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' The map is read from the current document on every use of Map, so it follows a change of
    ''' focus map.
    ''' </summary>
    Private WithEvents m_map As ESRI.ArcGIS.Carto.Map

    Public ReadOnly Property Map() As IMap
        Get
            Dim pDoc As IMxDocument = m_application.Document
            m_map = CType(pDoc.FocusMap, ESRI.ArcGIS.Carto.Map)
            Return m_map
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Return
        End If

        m_application = hook
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub

    Public Overrides Sub OnClick()

        'Access the ArcToolbox via the ArcToolbox extension's ArcToolbox object, not the m_application ArcToolbox instance (which is different).

        'Get a reference to the ArcToolbox extension using the extension's CLSID.
        Dim tbxExt As IArcToolboxExtension
        Dim extUID As New UID
        ' The extension is located by its ProgID string.
        extUID.Value = "esriGeoprocessingUI.ArcToolboxExtension"
        'Get the extension using its UID.
        Try
            tbxExt = m_application.FindExtensionByCLSID(extUID)
        Catch ex As System.Exception
            MsgBox("Error encountered trying to obtain Arc Toolbox extension")
            Return
        End Try

        Dim tlbx As IArcToolbox = tbxExt.ArcToolbox

        ' The tool is looked up by its toolbox name, and its parameter array is edited in place
        ' before the tool is invoked.
        Dim dissolveTool As IGPTool = tlbx.GetToolbyNameString("dissolve_management")
        Dim dissolveParameters As IArray = dissolveTool.ParameterInfo

        Dim DissolveOption As IGPParameter
        ' Index 4 is the fifth parameter, the dissolve option. The preset depends on the tool
        ' keeping this parameter order.
        DissolveOption = dissolveParameters.Element(4)
        Dim DissolveOptionEdit As IGPParameterEdit
        DissolveOptionEdit = DissolveOption
        Dim DissolveOptionType As IGPDataType = DissolveOption.DataType
        ' The value is built from the parameter's own data type, so it matches what the tool
        ' expects.
        DissolveOptionEdit.Value = DissolveOptionType.CreateValue("SINGLE_PART")
        ' This opens the tool with the edited array, and the user supplies the remaining
        ' parameters.
        tbxExt.ArcToolbox.InvokeTool(0, dissolveTool, dissolveParameters, False)


    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' The command is enabled whenever the map holds any layer. No selection is needed,
            ' because the tool asks for its input itself.
            Return Map.LayerCount > 0
        End Get

    End Property


End Class
