' Adds an ArcMap command that opens the regional statistics form and hands it the ArcMap
' application, so the form carries out the analysis. OnClick checks the Spatial Analyst license,
' confirms that the map has layers and that a hook was stored, and then shows the form. Enabled
' requires at least one feature layer and one raster that CommonGridProcesses.IsUsableIntegerGrid
' accepts, together with the base command's enabled state set in OnCreate.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

<ComClass(GridRegionalStatsCommand.ClassId, GridRegionalStatsCommand.InterfaceId, GridRegionalStatsCommand.EventsId)> _
<ProgId("PatchGrid.GridRegionalStatsCommand")> _
Public NotInheritable Class GridRegionalStatsCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "ada30cc6-b1f2-44c8-9494-903dd9f90d22"
    Public Const InterfaceId As String = "2d481c3a-28cb-4499-8304-f24ef906c568"
    Public Const EventsId As String = "1791b572-1f10-4601-b2cc-85e9e774b38a"
#End Region

#Region "COM Registration Function(s)"
    <ComVisible(False)> _
    <ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComVisible(False)> _
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region
#End Region

#Region "private variables"

    Private m_application As ESRI.ArcGIS.Framework.IApplication

#End Region

    ''' <summary>
    ''' Reads the focus map from the stored application on every access, so OnCreate must have
    ''' received a hook first.
    ''' </summary>
    Public ReadOnly Property Map() As IMap
        Get
            Dim pDoc As IMxDocument
            pDoc = m_application.Document
            Map = pDoc.FocusMap
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.m_category = "" 'localizable text
        Me.m_caption = "Spatial Statistics (by Regions)" 'localizable text
        Me.m_message = "" 'localizable text
        Me.m_toolTip = "" 'localizable text
        Me.m_name = "patchGrid_RegionalStatistics"
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        'Get the IApplication interface (root object) from Hook.
        m_application = hook
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub
    Public Overrides Sub OnClick()
        ' Without a Spatial Analyst license the form is never created.
        If Not CommonGridProcesses.CheckSpatialAnalystLicense() Then Exit Sub

        If Me.Map.LayerCount = 0 Then
            MsgBox("There are no layers loaded.  Cannot continue.")
            Exit Sub
        End If

        If m_application Is Nothing Then
            MsgBox("Error with ArcMap hook", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "Cannot Continue")
            Exit Sub
        End If


        Dim regionalstats As RegionalStatisticsForm = New RegionalStatisticsForm
        ' The hook is set before Show so the form has the application when it opens.
        regionalstats.ArcMapHook = m_application
        regionalstats.Show()
    End Sub
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim pEnumLayer As IEnumLayer
            pEnumLayer = Me.Map.Layers(Nothing, True)
            Dim pLayer As ILayer

            Dim havePolys As Boolean = False
            Dim haveGrids As Boolean = False
            pLayer = pEnumLayer.Next
            Do While Not pLayer Is Nothing
                ' Any feature layer counts here, whatever its shape type. Because of the ElseIf, a
                ' feature layer is never tested as a grid.
                If TypeOf pLayer Is IFeatureLayer Then
                    havePolys = True
                ElseIf Not haveGrids Then
                    ' Once one usable integer grid is found, no later layer is tested again.
                    If CommonGridProcesses.IsUsableIntegerGrid(pLayer) Then
                        haveGrids = True
                    End If
                End If
                ' The scan stops as soon as both kinds of layer have been seen.
                If havePolys And haveGrids Then
                    Exit Do
                End If
                pLayer = pEnumLayer.Next
            Loop
            ' MyBase.Enabled brings in the m_enabled value from OnCreate, so outside ArcMap the
            ' command stays disabled even when suitable layers exist.
            Return havePolys And haveGrids And MyBase.Enabled
        End Get
    End Property
End Class
