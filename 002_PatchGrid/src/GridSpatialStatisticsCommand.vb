Imports System
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework

Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile

''' <summary>
''' Opens one modeless GridSpatialStatsForm at a time. It is enabled only while the focus map holds
''' a layer that CommonGridProcesses.IsUsableIntegerGrid accepts.
''' </summary>
<ComClass(GridSpatialStatisticsCommand.ClassId, GridSpatialStatisticsCommand.InterfaceId, GridSpatialStatisticsCommand.EventsId), _
ProgId("PatchGrid.GridSpatialStatisticsCommand")> _
Public NotInheritable Class GridSpatialStatisticsCommand
    Inherits BaseCommand

    ''' <summary>
    ''' COM class, interface and event ids used by ComClass. Keep them fixed once registered.
    ''' </summary>
    Public Const ClassId As String = "4566d97a-a845-490d-a83f-2dcb8d8643e5"
    Public Const InterfaceId As String = "0cd71c8a-1f1b-440d-a23f-3a4626cbc4b2"
    Public Const EventsId As String = "99132c32-15be-4431-8987-da4c2c347310"

    Private m_application As IApplication
    ''' <summary>
    ''' WithEvents lets m_statsForm_HandleDestroyed clear m_isRunning when the form goes away.
    ''' </summary>
    Private WithEvents m_statsForm As GridSpatialStatsForm
    ''' <summary>
    ''' Boolean to indicate if an instance of the form is currently open.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_isRunning As Boolean

    <ComVisibleAttribute(False), ComRegisterFunctionAttribute()> _
    Public Overloads Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComVisibleAttribute(False), ComUnregisterFunctionAttribute()> _
    Public Overloads Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    ''' <param name="registerType"></param>
    ''' <remarks></remarks>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    ''' <param name="registerType"></param>
    ''' <remarks></remarks>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' The focus map is read on every access, so it follows whichever data frame is active. It
    ''' needs m_application, so it cannot be read before OnCreate receives a hook.
    ''' </summary>
    Public ReadOnly Property Map() As ESRI.ArcGIS.Carto.IMap
        Get
            Dim doc As IMxDocument
            doc = CType(m_application.Document, IMxDocument)
            Return doc.FocusMap
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        m_category = "" 'localizable text 
        m_caption = "Spatial Statistics (FragStats Interface)"  'localizable text
        m_message = ""  'localizable text
        m_toolTip = ""  'localizable text
        m_name = "patchGrid_SpatialStatistics"  'unique id, non-localizable (e.g. "MyCategory_MyCommand")

    End Sub

    ''' <summary>
    ''' Only an ArcMap hook enables the command. A Nothing hook leaves both m_application and
    ''' m_enabled unset.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = hook

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
        m_isRunning = False
    End Sub

    Public Overrides Sub OnClick()
        'Return if there are no layers
        If Map.LayerCount = 0 Then
            MsgBox("There are no layers loaded.  Cannot continue.")
            Exit Sub
        End If

        'Return if the application is null
        If m_application Is Nothing Then
            MsgBox("Error with ArcMap hook", MsgBoxStyle.Exclamation, "Cannot Continue")
            Exit Sub
        End If

        'Show the form if it isn't already showing
        If m_isRunning = False Then

            m_statsForm = New GridSpatialStatsForm
            m_statsForm.ArcMapHook = m_application
            ' Show rather than ShowDialog keeps ArcMap usable while the form is open, and OnClick
            ' returns at once.
            m_statsForm.Show()
            m_isRunning = True
        End If

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get

            'We need to be able to get the selected cell values
            'Which requires setting an evironment for a tool
            'which won't happen if you don't have a focused data frame
            'initialized
            Dim layers As ESRI.ArcGIS.Carto.IEnumLayer
            ' Nothing as the UID takes every layer type, and True descends into group layers, so
            ' grids nested in groups also count.
            layers = Map.Layers(Nothing, True)

            ' LayerCount counts top-level layers only. An empty map skips the scan and returns
            ' False.
            If Map.LayerCount > 0 Then
                Dim layer As ESRI.ArcGIS.Carto.ILayer
                layer = layers.Next

                Do Until layer Is Nothing
                    ' The first usable integer grid ends the scan. Later layers are not checked.
                    If CommonGridProcesses.IsUsableIntegerGrid(layer) = True Then
                        Return True
                    End If
                    layer = layers.Next
                Loop
            End If


            Return False
        End Get
    End Property

    ''' <summary>
    ''' Fires when the form's window is destroyed on close, so the next click builds a fresh form.
    ''' </summary>
    Private Sub m_statsForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_statsForm.HandleDestroyed
        m_isRunning = False
    End Sub

End Class
